    /*
     * Wraps any SqlException raised while a temporary database is set up in a
     * TemporaryDatabaseException with a fixed message. The SqlException is kept as the inner
     * exception, and the connection properties and error array are not used.
     */
    using System;
    using System.Data.SqlClient;
    using ZalriLio.Shared.ComparisonInterfaces.TemporaryDatabase;
    using ZalriLio.Shared.SQL;

    namespace ZalriLio.Migrations.Core.Database.Exceptions
{
    class TempDbExceptionReportingStrategy : IExceptionReportingStrategy
    {
        public Exception ConstructExceptionFor(SqlException sqlException, SqlConnectionProperties connectionProperties,
            SqlError[] sqlErrors = null)
        {
            return new TemporaryDatabaseException("An error occurred while creating a temporary database.", sqlException);
        }
    }
}
