// Stand-in for the engine's shared SQL types that 005 (migrations) rests on: connection
// properties, server versions, the executor of a temporary database, the comparison interfaces
// and the key/value store kept as an inline table-valued function.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using ZalriLio.Shared.ComparisonInterfaces.TemporaryDatabase;
using ZalriLio.Shared.SQL;

namespace ZalriLio.Shared.SQL
{
    /// <summary>
    /// One SQL Server connection: a SQL login, integrated security, or (with no login at all, as a
    /// LocalDB instance is reached) no credentials.
    /// </summary>
    public class SqlConnectionProperties
    {
        public SqlConnectionProperties()
        {
        }

        public SqlConnectionProperties(string serverName, string databaseName)
        {
            ServerName = serverName;
            DatabaseName = databaseName;
            IntegratedSecurity = true;
        }

        public SqlConnectionProperties(string serverName, string databaseName, string userName, string password)
        {
            ServerName = serverName;
            DatabaseName = databaseName;
            UserName = userName;
            Password = password;
        }

        public string ServerName { get; set; }
        public string DatabaseName { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public bool IntegratedSecurity { get; set; }

        public string ConnectionString
        {
            get
            {
                var builder = new SqlConnectionStringBuilder { DataSource = ServerName, IntegratedSecurity = IntegratedSecurity };
                if (!string.IsNullOrEmpty(DatabaseName)) builder.InitialCatalog = DatabaseName;
                if (!IntegratedSecurity && UserName != null)
                {
                    builder.UserID = UserName;
                    builder.Password = Password ?? "";
                }
                return builder.ConnectionString;
            }
        }

        public static SqlConnectionProperties FromSqlConnectionStringBuilder(SqlConnectionStringBuilder builder)
        {
            return new SqlConnectionProperties
            {
                ServerName = builder.DataSource,
                DatabaseName = builder.InitialCatalog,
                IntegratedSecurity = builder.IntegratedSecurity,
                UserName = builder.IntegratedSecurity || builder.UserID == "" ? null : builder.UserID,
                Password = builder.IntegratedSecurity || builder.UserID == "" ? null : builder.Password
            };
        }
    }
}

namespace ZalriLio.Shared.SQL.Server
{
    /// <summary>SQL Server versions, in release order.</summary>
    public enum SQLVersion
    {
        SQL_2000,
        SQL_2005,
        SQL_2008,
        SQL_2008_R2,
        SQL_2012,
        SQL_2014,
        SQL_2016,
        SQL_2017,
        SQL_2019,
        SQL_2022
    }
}

namespace ZalriLio.Shared.ComparisonInterfaces.TemporaryDatabase
{
    /// <summary>Runs SQL batches (one at a time, no GO splitting) on a database.</summary>
    public interface IDatabaseExecutor
    {
        string DatabaseName { get; }
        string DatabaseConnectionString { get; }
        void ExecuteNonQuery(string sql);
        bool ExecuteHasRows(string sql);
        /// <summary>The first two columns of the result, as key and value.</summary>
        IDictionary<string, string> ExecuteDictionaryReader(string sql);
    }

    /// <summary>
    /// Runs each batch on a connection of its own, never pooled, so no connection stays open on a
    /// database that is about to be dropped. Instance batches run on master.
    /// </summary>
    public class DatabaseExecutor : IDatabaseExecutor
    {
        public DatabaseExecutor(SqlConnectionProperties properties)
        {
            DatabaseName = properties.DatabaseName;
            DatabaseConnectionString = new SqlConnectionStringBuilder(properties.ConnectionString) { Pooling = false }.ConnectionString;
            InstanceConnectionString = new SqlConnectionStringBuilder(DatabaseConnectionString) { InitialCatalog = "master" }.ConnectionString;
        }

        public string DatabaseName { get; }
        public string DatabaseConnectionString { get; }
        public string InstanceConnectionString { get; }

        private static T Run<T>(string connectionString, string sql, Func<SqlCommand, T> use)
        {
            using (var connection = new SqlConnection(connectionString))
            {
                connection.Open();
                using (var command = new SqlCommand(sql, connection) { CommandTimeout = 0 })
                    return use(command);
            }
        }

        public void ExecuteInstanceNonQuery(string sql) => Run(InstanceConnectionString, sql, c => c.ExecuteNonQuery());

        public void ExecuteNonQuery(string sql) => Run(DatabaseConnectionString, sql, c => c.ExecuteNonQuery());

        public bool ExecuteHasRows(string sql) => Run(DatabaseConnectionString, sql, c =>
        {
            using (SqlDataReader reader = c.ExecuteReader()) return reader.HasRows;
        });

        public IDictionary<string, string> ExecuteDictionaryReader(string sql) => Run(DatabaseConnectionString, sql, c =>
        {
            var values = new Dictionary<string, string>();
            using (SqlDataReader reader = c.ExecuteReader())
                while (reader.Read()) values[reader.GetString(0)] = reader.IsDBNull(1) ? null : reader.GetString(1);
            return values;
        });
    }

    public interface IExceptionReportingStrategy
    {
        Exception ConstructExceptionFor(SqlException sqlException, SqlConnectionProperties connectionProperties, SqlError[] sqlErrors = null);
    }

    public interface ITemporaryDatabase<TDatabase> : IDisposable
    {
        IDatabaseExecutor DatabaseExecutor { get; }
        SqlConnectionStringBuilder ConnectionString { get; }
        SqlConnectionProperties GetConnectionProperties();
        TDatabase GetRegisteredDatabase(ComparisonInterfaces.IDatabaseFactory<TDatabase> databaseFactory);
    }

    public interface ITemporaryDatabaseFactory<TDatabase>
    {
        ITemporaryDatabase<TDatabase> GetNewTempDb(string collation);
        IExceptionReportingStrategy ExceptionReportingStrategy { get; }
    }
}

namespace ZalriLio.Shared.ComparisonInterfaces
{
    /// <summary>Gives the connection of a database whose schema is to be read.</summary>
    public interface IDatabaseSchemaProvider<TDatabase>
    {
        SqlConnectionProperties GetConnectionProperties();
    }

    /// <summary>Registers (reads) the database model of a connection.</summary>
    public interface IDatabaseFactory<TDatabase>
    {
        TDatabase From(SqlConnectionProperties connectionProperties);
    }

    /// <summary>Deploys a source's schema into a target database.</summary>
    public interface ICompare<TDatabase>
    {
        void Deploy(ITemporaryDatabase<TDatabase> target, IDatabaseSchemaProvider<TDatabase> source);
    }
}

namespace ZalriLio.Shared.Utils
{
    /// <summary>
    /// Key/value pairs kept in a database as the inline table-valued function
    /// [ZalriLio].[MigrationHistory](), one row (Key, Value) a pair:
    ///   CREATE FUNCTION [ZalriLio].[MigrationHistory]() RETURNS TABLE AS RETURN
    ///   SELECT N'key' AS [Key], N'value' AS [Value] UNION ALL SELECT ...
    /// The [ZalriLio] schema must exist before it is created.
    /// </summary>
    public class ExtendedPropertiesTvf
    {
        private const string FunctionName = "[ZalriLio].[MigrationHistory]";
        private readonly Dictionary<string, string> values;

        public ExtendedPropertiesTvf(Dictionary<string, string> values)
        {
            this.values = new Dictionary<string, string>(values);
        }

        /// <summary>Reads the pairs back from the function's script.</summary>
        public ExtendedPropertiesTvf(string functionFileText)
        {
            values = new Dictionary<string, string>();
            foreach (Match m in Regex.Matches(functionFileText, @"N'((?:[^']|'')*)'\s+AS\s+\[Key\]\s*,\s*N'((?:[^']|'')*)'\s+AS\s+\[Value\]"))
                values[m.Groups[1].Value.Replace("''", "'")] = m.Groups[2].Value.Replace("''", "'");
        }

        private static string Literal(string text) => "N'" + (text ?? "").Replace("'", "''") + "'";

        public string DeclarativeSqlToWriteToFile
        {
            get
            {
                var sql = new StringBuilder("CREATE FUNCTION " + FunctionName + "()\r\nRETURNS TABLE\r\nAS\r\nRETURN\r\n");
                sql.Append(values.Count == 0
                    ? "SELECT CAST(NULL AS NVARCHAR(MAX)) AS [Key], CAST(NULL AS NVARCHAR(MAX)) AS [Value] WHERE 1 = 0"
                    : string.Join("\r\nUNION ALL\r\n", values.Select(v => "SELECT " + Literal(v.Key) + " AS [Key], " + Literal(v.Value) + " AS [Value]")));
                return sql.Append("\r\n").ToString();
            }
        }

        /// <summary>Drops the function if it is there, then creates it (alone in its batch).</summary>
        public IEnumerable<string> SqlBatchesToExecuteOnDatabase => new[]
        {
            "IF OBJECT_ID(N'" + FunctionName + "') IS NOT NULL DROP FUNCTION " + FunctionName,
            DeclarativeSqlToWriteToFile
        };

        public string ExtractValue(string key)
        {
            if (values.TryGetValue(key, out string value)) return value;
            throw new KeyNotFoundException("The function holds no value for '" + key + "'.");
        }

        /// <summary>Selects the pairs; a database without the function gives no rows.</summary>
        public static string CurrentDataSql() =>
            "IF OBJECT_ID(N'" + FunctionName + "') IS NOT NULL SELECT [Key], [Value] FROM " + FunctionName + "()";
    }
}
