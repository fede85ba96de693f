/*
 * Creates temporary databases on one named LocalDB instance. On each request it gets or creates
 * that instance, starts it, and connects to it through its named pipe. Creation failures are
 * reported through LocalDbExceptionReportingStrategy.
 */
using System.Data.SqlLocalDb;
using ZalriLio.Shared.ComparisonInterfaces.TemporaryDatabase;
using ZalriLio.Shared.SQL;

namespace ZalriLio.Migrations.Core.Database
{
    public class LocalDbFactory<TDatabase> : ITemporaryDatabaseFactory<TDatabase>
    {
        public LocalDbFactory()
        {
            ExceptionReportingStrategy = new LocalDbExceptionReportingStrategy();
        }

        /// <summary>
        /// Every temporary database from this factory is created on this one shared instance.
        /// </summary>
        const string instanceName = "ZalriLioTemp";

        public ITemporaryDatabase<TDatabase> GetNewTempDb(string collation)
        {
            var instance = StartInstance();

            // The instance's named pipe is used as the server name, so the new database is reached
            // through the instance that was just started.
            return new TemporaryDatabase<TDatabase>(new SqlConnectionProperties { ServerName = instance.NamedPipe },
                collation,
                ExceptionReportingStrategy);
        }

        public IExceptionReportingStrategy ExceptionReportingStrategy { get; private set; }

        /// <summary>
        /// Start is called on every request, including when GetOrCreateInstance returns an instance
        /// that already existed.
        /// </summary>
        ISqlLocalDbInstance StartInstance()
        {
            var instance = CreateInstance();
            instance.Start();
            return instance;
        }

        ISqlLocalDbInstance CreateInstance()
        {
            var provider = new SqlLocalDbProvider();
            return provider.GetOrCreateInstance(instanceName);
        }
    }
}
