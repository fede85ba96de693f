/*
 * Creates temporary databases on the server named by the connection properties given at
 * construction. Each one reports creation failures through TempDbExceptionReportingStrategy, so
 * SQL errors surface as TemporaryDatabaseException.
 */
using ZalriLio.Migrations.Core.Database.Exceptions;
using ZalriLio.Shared.ComparisonInterfaces.TemporaryDatabase;
using ZalriLio.Shared.SQL;

namespace ZalriLio.Migrations.Core.Database
{
	public class DbFactory<TDatabase> : ITemporaryDatabaseFactory<TDatabase>
	{
		/// <summary>
		/// Each call creates a new database on the server at once, because the TemporaryDatabase
		/// constructor runs CREATE DATABASE.
		/// </summary>
		public ITemporaryDatabase<TDatabase> GetNewTempDb(string collation)
		{
			return new TemporaryDatabase<TDatabase>(m_DbConnectionProperties, collation, ExceptionReportingStrategy);
		}

		private readonly SqlConnectionProperties m_DbConnectionProperties;

		public IExceptionReportingStrategy ExceptionReportingStrategy { get; private set; }

		public DbFactory(SqlConnectionProperties dbConnectionProperties)
		{
            ExceptionReportingStrategy = new TempDbExceptionReportingStrategy();
			m_DbConnectionProperties = dbConnectionProperties;
		}
	}
}
