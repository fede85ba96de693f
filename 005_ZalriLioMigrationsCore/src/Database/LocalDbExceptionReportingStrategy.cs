/*
 * Reporting strategy for temporary databases on LocalDB. Every SqlException from database creation
 * becomes a TemporaryDatabaseException whose message tells the user to check that LocalDB is
 * installed. The SqlException is kept as the inner exception.
 */
using System;
using System.Data.SqlClient;
using ZalriLio.Shared.ComparisonInterfaces.TemporaryDatabase;
using ZalriLio.Shared.SQL;

namespace ZalriLio.Migrations.Core.Database
{
    class LocalDbExceptionReportingStrategy : IExceptionReportingStrategy
    {
        public Exception ConstructExceptionFor(SqlException sqlException, SqlConnectionProperties connectionProperties, SqlError[] sqlErrors = null)
        {
            return new TemporaryDatabaseException(LocalDbFailedToConnectMessageText, sqlException);
        }

        /// <summary>
        /// The message is HTML markup in a verbatim string, so each doubled quote character becomes
        /// a single quote in the text.
        /// </summary>
        const string LocalDbFailedToConnectMessageText =
            @"&lt;html&gt;&lt;body&gt;&lt;p&gt;Couldn't create a temporary database on LocalDB. Make sure LocalDB is installed. For more information, see &lt;a href=""http://www.zalrilio.com/localdb""&gt;Downloading and installing LocalDB&lt;/a&gt;.&lt;/p&gt;&lt;/body&gt;&lt;/html&gt";
    }
}
