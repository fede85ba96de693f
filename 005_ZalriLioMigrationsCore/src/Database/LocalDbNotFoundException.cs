using System;

namespace ZalriLio.Migrations.Core.Database
{
    /// <summary>
    /// Carries a fixed message asking the user to install LocalDB.
    /// </summary>
    public class LocalDbNotFoundException : Exception
    {
        public LocalDbNotFoundException() : base("Could not find SQL LocalDB. Make sure that LocalDB / SQL Server 2012 is installed.") { }
    }
}
