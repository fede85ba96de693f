/*
 * Chooses the backup capabilities for a data source: a live database source gets capabilities
 * built from its connection properties, and anything else gets the fixed defaults.
 */
using System.Data.SqlClient;
using ZalriLio.Shared.SQL;
using ZalriLio.SQLCompare.Engine.Deployment;

namespace ZalriLio.SQLCompare.Engine.Registration.ServerFactory
{
    public class ServerFactory : IServerFactory
    {
        public IServerBackupCapabilities CreateServerBackupCapabilities(IDataSource dataSource)
        {
            if (dataSource is LiveDatabaseSource)
            {
                var liveDatabaseSource = dataSource as LiveDatabaseSource;

                return new ServerCapabilitiesForLiveDatabase(liveDatabaseSource.ToConnectionProperties());
            }
            // A null data source also ends up here, since the is test is false for null.
            return new DefaultServerCapabilities();
        }
    }
}
