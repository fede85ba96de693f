// Stand-in for System.Data.SqlLocalDb, the wrapper of SQL Server LocalDB, which is a Windows-only
// server: every LocalDB instance is played by the SQL Server stand-in whose address is in the
// environment variable SQLLOCALDB_SERVER (e.g. 127.0.0.1,14331), started with logins.txt of this
// folder, whose empty login stands for the instance's owner (LocalDB needs no credentials from
// its owner). Without the variable, LocalDB counts as not installed.
using System;

namespace System.Data.SqlLocalDb
{
    public interface ISqlLocalDbInstance
    {
        string Name { get; }
        /// <summary>The address to connect to while the instance runs.</summary>
        string NamedPipe { get; }
        void Start();
    }

    public class SqlLocalDbProvider
    {
        public ISqlLocalDbInstance GetOrCreateInstance(string instanceName)
        {
            string server = Environment.GetEnvironmentVariable("SQLLOCALDB_SERVER");
            if (string.IsNullOrEmpty(server)) throw new InvalidOperationException("SQL Server LocalDB is not installed.");
            return new Instance(instanceName, server);
        }

        private class Instance : ISqlLocalDbInstance
        {
            private readonly string server;

            public Instance(string name, string server)
            {
                Name = name;
                this.server = server;
            }

            public string Name { get; }
            public string NamedPipe { get; private set; } = "";

            public void Start()
            {
                NamedPipe = server;
            }
        }
    }
}
