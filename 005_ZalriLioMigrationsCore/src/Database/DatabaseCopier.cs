/*
 * Builds a temporary database that mirrors an existing one. GetTempCopy asks the injected factory
 * for an empty database with the requested collation. It can then copy database-level options from
 * the source onto that database. Last, it has the comparer deploy the source schema into it. The
 * options are copied before deployment, so the schema lands in a database already set up like the
 * source.
 */
using System.Linq;
using ZalriLio.Migrations.Core.Database.Properties;
using ZalriLio.Shared.ComparisonInterfaces;
using ZalriLio.Shared.ComparisonInterfaces.TemporaryDatabase;
using ZalriLio.Shared.SQL.Server;
using System.Data.SqlClient;
using System.Collections.Generic;

namespace ZalriLio.Migrations.Core.Database
{
	public class DatabaseCopier<TDatabase>
	{
		private readonly ITemporaryDatabaseFactory<TDatabase> m_TempDbFactory;
		private readonly ICompare<TDatabase> m_Compare;
		/// <summary>
		/// When true, GetTempCopy reads the source database's on/off options and applies them to
		/// the new database before the schema is deployed.
		/// </summary>
		private readonly bool m_CloneProperties;

		public DatabaseCopier(ITemporaryDatabaseFactory<TDatabase> tempDbFactory, ICompare<TDatabase> compare, bool cloneProperties)
		{
			m_TempDbFactory = tempDbFactory;
			m_Compare = compare;
			m_CloneProperties = cloneProperties;
		}

		/// <summary>
		/// The new database is created by the factory call. It is returned to the caller, who
		/// decides when to dispose of it.
		/// </summary>
		public ITemporaryDatabase<TDatabase> GetTempCopy(IDatabaseSchemaProvider<TDatabase> before, string collation, SQLVersion serverMajorVersion)
		{
			var tempDb = m_TempDbFactory.GetNewTempDb(collation);
			if (m_CloneProperties)
				CloneDatabaseLevelProperties(before, tempDb, serverMajorVersion);
			m_Compare.Deploy(tempDb, before);
			return tempDb;
		}

		private static void CloneDatabaseLevelProperties(IDatabaseSchemaProvider<TDatabase> before, ITemporaryDatabase<TDatabase> tempDb, SQLVersion serverMajorVersion)
		{
			var properties = new DatabaseLevelProperties(serverMajorVersion);
			// Both connections live only for this method. Each one is opened inside
			// DatabaseLevelProperties, which opens a connection only when it is not already open;
			// the using blocks close them.
			using (var sourceConn = new SqlConnection(before.GetConnectionProperties().ConnectionString))
			using (var cloneConn = new SqlConnection(tempDb.DatabaseExecutor.DatabaseConnectionString))
			{
				var templateValues = properties.GetPropertyValues(sourceConn).ToList();
				SetCloneValues(properties, cloneConn, templateValues);
			}
		}

		private static void SetCloneValues(DatabaseLevelProperties properties, SqlConnection cloneConn, IList<DatabaseLevelPropertyValue> templateValues)
		{
			properties.SetPropertyValuesOnDatabase(cloneConn, templateValues);
		}
	}
}
