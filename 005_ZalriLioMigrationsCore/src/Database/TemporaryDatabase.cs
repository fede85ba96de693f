/*
 * Creates a throwaway database when constructed and drops it on Dispose. The constructor derives a
 * unique database name and builds an executor for it on the caller's server with the caller's
 * credentials. It then runs CREATE DATABASE, gives ownership to sa, and turns on change tracking
 * on major version 10 and above. If a later step fails, the new database is dropped and the
 * SqlException goes through the chosen reporting strategy. Callers reach the database through the
 * executor, its connection string or properties, or a TDatabase built from them.
 */
using ZalriLio.Migrations.Core.Database.Exceptions;
using ZalriLio.Shared.ComparisonInterfaces;
using ZalriLio.Shared.ComparisonInterfaces.TemporaryDatabase;
using ZalriLio.Shared.SQL;
using System;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Linq;

namespace ZalriLio.Migrations.Core.Database
{
	public class TemporaryDatabase<TDatabase> : ITemporaryDatabase<TDatabase>
	{
		/// <summary>
		/// The {0} placeholder receives the database name through string.Format. The sa login name
		/// is quoted with QUOTENAME and run through sp_executesql.
		/// </summary>
		private const string c_SetSysAdminAsOwnerForDatabase = @"
DECLARE @saUsername sysname;

SELECT @saUsername = sl.name
FROM sys.syslogins AS sl
WHERE sl.SID = 0x01; -- SID of sa, in case someone changed its name

DECLARE @giveSaOwnership NVARCHAR(256);
SET @giveSaOwnership = N'ALTER AUTHORIZATION ON DATABASE::[{0}] TO ' + QUOTENAME(CAST(@saUsername AS NVARCHAR));

EXECUTE sp_executesql @stmt = @giveSaOwnership;";

		private readonly DatabaseExecutor m_DatabaseExecutor;
		private readonly string m_Collation;
		private readonly IExceptionReportingStrategy m_ExceptionReportingStrategy;

		/// <summary>
		/// The database is created inside the constructor. If creation fails, the constructor
		/// throws and no instance exists to dispose.
		/// </summary>
		public TemporaryDatabase(SqlConnectionProperties readonlyConnectionProperties, string collation, IExceptionReportingStrategy exceptionReportingStrategy = null)
		{
			m_DatabaseExecutor = CreateDatabaseExecutor(readonlyConnectionProperties);
			m_Collation = collation;
            m_ExceptionReportingStrategy = exceptionReportingStrategy ?? new DefaultExceptionReportingStrategy();
			CreateDatabase();
		}

        private static DatabaseExecutor CreateDatabaseExecutor(SqlConnectionProperties readonlyConnectionProperties)
        {
            SqlConnectionProperties properties;
            // The name is "rg", then the temp file's name without extension, then the month
            // abbreviation and two-digit day in US English. Path.GetTempFileName also creates an
            // empty file on disk on each call.
            var name = "rg" + Path.GetFileNameWithoutExtension(Path.GetTempFileName()) + DateTime.Now.ToString("MMMdd", new CultureInfo("en-US"));

            // With integrated security, only the server and the new database name are passed.
            // Otherwise the caller's user name and password are carried over.
            if (readonlyConnectionProperties.IntegratedSecurity)
                properties = new SqlConnectionProperties(readonlyConnectionProperties.ServerName, name);
            else
            {
                properties = new SqlConnectionProperties(readonlyConnectionProperties.ServerName,
                    name,
                    readonlyConnectionProperties.UserName,
                    readonlyConnectionProperties.Password);
            }
            return new DatabaseExecutor(properties);
        }

		public IDatabaseExecutor DatabaseExecutor
		{
			get
			{
				return m_DatabaseExecutor;
			}
		}

        public SqlConnectionStringBuilder ConnectionString
        {
            get { return new SqlConnectionStringBuilder(m_DatabaseExecutor.DatabaseConnectionString); }
        }

		private void CreateDatabase()
		{
			var name = DatabaseExecutor.DatabaseName;
			// Example: on a remote server with no collation, both fragments are empty, giving
			// "CREATE DATABASE [name]   WITH TRUSTWORTHY ON".
			var sql = string.Format("CREATE DATABASE [{0}] {1} {2} WITH TRUSTWORTHY ON", name, OnSqlFragment, CollationSqlFragment);

			// created records whether CREATE DATABASE succeeded, so the cleanup only drops a
			// database this call made.
			var created = false;
			try
			{
				m_DatabaseExecutor.ExecuteInstanceNonQuery(sql);
				created = true;
				// Ownership and change tracking run after creation. If either fails, the catch
				// block drops the new database.
				m_DatabaseExecutor.ExecuteInstanceNonQuery(SysAdminAsOwnerSql(name));
				m_DatabaseExecutor.ExecuteInstanceNonQuery(ChangeTrackingOnSql2008AndLater(name));
			}
			catch (SqlException ex)
			{
				if (created)
				{
					try
					{
						DropDatabaseIfExists();
					}
					catch (SqlException)
					{
						// The original error below is the one reported.
					}
				}
				// The strategy may return the SqlException itself or wrap it; either way the
				// result is thrown. It receives the new database's connection properties.
				throw m_ExceptionReportingStrategy.ConstructExceptionFor(ex, GetConnectionProperties());
			}
		}

		/// <summary>
		/// Only a data source named exactly "(local)" gets an explicit data file location; any
		/// other server uses its default file location.
		/// </summary>
		private string OnSqlFragment
		{
			get
			{
				if (!IsLocal(m_DatabaseExecutor.InstanceConnectionString))
					return "";

				var tempFolder = GetTempFolder();

				var folder = Path.Combine(Path.Combine(tempFolder, "ZalriLio"), "TempDb");
				// CreateDirectory creates missing parent folders and does nothing if the folder
				// already exists.
				Directory.CreateDirectory(folder);
				var path = Path.Combine(folder, this.DatabaseExecutor.DatabaseName + ".mdf");
				// The file lands at <temp>\ZalriLio\TempDb\<name>.mdf.
				return string.Format("ON (name = {0}, filename='{1}')", this.DatabaseExecutor.DatabaseName, path);
			}
		}

		private bool IsLocal(string instanceConnectionString)
		{
			// The DataSource text is compared exactly, so names such as "." or "localhost" do not
			// count as local here.
			return new SqlConnectionStringBuilder(instanceConnectionString).DataSource == "(local)";
		}

		private string GetTempFolder()
		{
			// The variables are tried in this order, and the first one that is set and names an
			// existing directory is used. If none qualifies, First throws
			// InvalidOperationException.
			var tempPaths = new[] { "RGTEMP", "TEMP", "USERPROFILE" };
		    var tempFolder =
		        tempPaths.Select(Environment.GetEnvironmentVariable)
		                 .First(p => !string.IsNullOrEmpty(p) && Directory.Exists(p));
		    return tempFolder;
		}

	    private static string SysAdminAsOwnerSql(string databaseName)
		{
			return string.Format(
				c_SetSysAdminAsOwnerForDatabase, databaseName);
		}

		private static string ChangeTrackingOnSql2008AndLater(string databaseName)
		{
			// The major version is the text of ProductVersion before its first dot, cast to INT.
			// The ALTER runs only when that number is 10 or more.
			Func<string> determineMajorVersion = () => "DECLARE @version_major INT SET @version_major = CAST(LEFT(CAST(SERVERPROPERTY('ProductVersion') AS NVARCHAR(MAX)), CHARINDEX('.',CAST(SERVERPROPERTY('ProductVersion') AS NVARCHAR(MAX))) - 1) AS INT)";
			return string.Format(
				@"{0} IF @version_major >=10 EXEC('ALTER DATABASE {1} SET CHANGE_TRACKING = ON (AUTO_CLEANUP = OFF)')"
				, determineMajorVersion(), databaseName);
		}

		private string CollationSqlFragment
		{
			get
			{
				// A null or empty collation leaves out the COLLATE clause, so the server default
				// applies.
				return (!string.IsNullOrEmpty(m_Collation))
						? string.Format("COLLATE {0}", m_Collation)
						: string.Empty;
			}
		}

		private void DropDatabaseIfExists()
		{
			// The existence check makes this a no-op when the database was never created or has
			// already been dropped.
			var sql = string.Format("IF (EXISTS (SELECT name FROM sys.databases WHERE (name = '{0}'))) DROP DATABASE [{0}]", this.DatabaseExecutor.DatabaseName);
			m_DatabaseExecutor.ExecuteInstanceNonQuery(sql);
		}

		/// <summary>
		/// Because the drop checks for existence first, calling Dispose again after the database is
		/// gone runs no DROP.
		/// </summary>
		public void Dispose()
		{
			DropDatabaseIfExists();
		}

		/// <summary>
		/// Passes the new database's connection properties to the caller's factory.
		/// </summary>
		public TDatabase GetRegisteredDatabase(IDatabaseFactory<TDatabase> databaseFactory)
		{
			return databaseFactory.From(GetConnectionProperties());
		}

		public SqlConnectionProperties GetConnectionProperties()
		{
			// Built from the executor's database connection string on each call, so it names the
			// temporary database and not just the server.
			return SqlConnectionProperties.FromSqlConnectionStringBuilder(ConnectionString);
		}
	}
}
