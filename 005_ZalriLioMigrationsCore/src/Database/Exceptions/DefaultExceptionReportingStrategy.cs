/*
 * Fallback strategy that TemporaryDatabase uses when none is supplied. It returns the original
 * SqlException unchanged and ignores the connection properties and error list.
 */
using System;
using System.Data.SqlClient;
using ZalriLio.Shared.ComparisonInterfaces.TemporaryDatabase;
using ZalriLio.Shared.SQL;

namespace ZalriLio.Migrations.Core.Database.Exceptions
{
    class DefaultExceptionReportingStrategy : IExceptionReportingStrategy
    {
        public Exception ConstructExceptionFor(SqlException sqlException, SqlConnectionProperties connectionProperties, SqlError[] sqlErrors = null)
        {
            return sqlException;
        }
    }
}
