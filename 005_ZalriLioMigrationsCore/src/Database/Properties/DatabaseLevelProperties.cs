/*
 * Reads and writes on/off database options. GetPropertyValues builds one SELECT over sys.databases
 * for the options the server version supports. SetPropertyValuesOnDatabase applies each value back
 * with ALTER DATABASE. The version given at construction filters the option table on both paths. A
 * SqlException while setting an option is swallowed, so the copy is best effort.
 */
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using ZalriLio.Shared.SQL.Server;

namespace ZalriLio.Migrations.Core.Database.Properties
{
    class DatabaseLevelProperties
    {
        private readonly SQLVersion m_ServerVersion;

        /// <summary>
        /// Each entry gives the sys.databases column stem and, where it differs, the ALTER DATABASE
        /// option name. For example, "auto_create_stats" is read from is_auto_create_stats_on and
        /// set as AUTO_CREATE_STATISTICS. Entries given no version take the constructor's default
        /// minimum.
        /// </summary>
        private readonly DatabaseLevelProperty[] m_Properties = new[]
        {
            new DatabaseLevelProperty("ansi_null_default"),
            new DatabaseLevelProperty("ansi_nulls"),
            new DatabaseLevelProperty("ansi_padding"),
            new DatabaseLevelProperty("ansi_warnings"),
            new DatabaseLevelProperty("arithabort"),
            new DatabaseLevelProperty("auto_close"),
            new DatabaseLevelProperty("auto_create_stats", "AUTO_CREATE_STATISTICS"),
            new DatabaseLevelProperty("auto_shrink"),
            new DatabaseLevelProperty("auto_update_stats_async", " AUTO_UPDATE_STATISTICS_ASYNC"),
            new DatabaseLevelProperty("auto_update_stats", "AUTO_UPDATE_STATISTICS"),
            new DatabaseLevelProperty("concat_null_yields_null"),
            new DatabaseLevelProperty("cursor_close_on_commit"),
            new DatabaseLevelProperty("date_correlation", "DATE_CORRELATION_OPTIMIZATION"),
            new DatabaseLevelProperty("db_chaining"),
            new DatabaseLevelProperty("honor_broker_priority", null, SQLVersion.SQL_2008),
            new DatabaseLevelProperty("numeric_roundabort"),
            new DatabaseLevelProperty("quoted_identifier"),
            new DatabaseLevelProperty("read_committed_snapshot"),
            new DatabaseLevelProperty("recursive_triggers"),
            new DatabaseLevelProperty("transform_noise_words", null, SQLVersion.SQL_2008_R2),
            new DatabaseLevelProperty("trustworthy"), 
        };

        public DatabaseLevelProperties(SQLVersion serverVersion)
        {
            m_ServerVersion = serverVersion;
        }

        List<DatabaseLevelProperty> ValidProperties
        {
            // The list is rebuilt on each access. An entry is kept when its MinSqlVersion is less
            // than or equal to the server version, and the order of m_Properties is preserved.
            get { return m_Properties.Where(prop => prop.MinSqlVersion <= m_ServerVersion).ToList(); }
        }

        public IEnumerable<DatabaseLevelPropertyValue> GetPropertyValues(SqlConnection conn)
        {
            // The list is captured once, so the column order in the SELECT and the column indexes
            // used when reading come from the same list.
            var validProperties = ValidProperties;
            string statementToGetPropertyValues = string.Join(",",
                validProperties.Select(p => p.SysDatabaseColumnName).ToArray());
            // Column names come only from the fixed table; the database name is passed as a
            // parameter.
            var sql = string.Format("SELECT {0} FROM sys.databases WHERE name = @name",
                statementToGetPropertyValues);
            using (var cmd = new SqlCommand(sql, conn))
            {
                // Filters sys.databases to the database the connection points at, so the
                // connection string must name a database.
                cmd.Parameters.AddWithValue("@name", conn.Database);
                // The connection is opened only if the caller has not already opened it. It is
                // left open for the caller's using block to close.
                if (conn.State != System.Data.ConnectionState.Open)
                    conn.Open();
                using (var reader = cmd.ExecuteReader())
                {
                    // Column i of the row holds the option at index i in validProperties, and each
                    // column is read as a bool.
                    reader.Read();
                    // ToList materialises the values inside the using block. The reader is closed
                    // when the block ends, so a lazy query would read from a closed reader later.
                    return validProperties.Select((prop, colIndex) => new DatabaseLevelPropertyValue(prop, reader.GetBoolean(colIndex))).ToList();
                }
            }
        }

        public void SetPropertyValuesOnDatabase(SqlConnection conn, IEnumerable<DatabaseLevelPropertyValue> valuesToSet)
        {
            // Filters by this instance's version, so values read from a server with more options
            // are cut down to what this server supports.
            foreach (var prop in valuesToSet.Where(prop => prop.Property.MinSqlVersion <= m_ServerVersion))
            {
                // Builds one ALTER DATABASE statement for this option against the connection's
                // database.
                var sql = prop.GetSetterSql(conn.Database);
                using (var cmd = new SqlCommand(sql, conn))
                {
                    if (conn.State != System.Data.ConnectionState.Open)
                        conn.Open();
                    // Each option runs as its own statement, so one option that fails does not
                    // stop the rest.
                    TryExecute(cmd);
                }
            }
        }

        /// <summary>
        /// Only SqlException is caught; any other exception type propagates to the caller.
        /// </summary>
        static void TryExecute(SqlCommand cmd)
        {
            try
            {
                cmd.ExecuteNonQuery();
            }
            catch (SqlException)
            {
                // swallow SqlExceptions if this doesn't work
            }
        }
    }
}
