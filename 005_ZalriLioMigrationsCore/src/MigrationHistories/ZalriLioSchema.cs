/*
 * Ensures a schema named "ZalriLio" exists, either as a script file in a scripts folder or
 * directly in a database. In a folder, the schema counts as present only when its script file
 * exists, and creating it writes a bare CREATE SCHEMA statement to that file. Against a database,
 * a schema-catalog query decides existence, and creation runs a guarded script that can be
 * executed repeatedly.
 */
using System.IO;
using ZalriLio.Shared.ComparisonInterfaces.TemporaryDatabase;

namespace ZalriLio.Migrations.Core.MigrationHistories
{
    public class ZalriLioSchema
    {
        public static string Name
        {
            get { return "ZalriLio"; }
        }

        public static string ScriptsFolderCreateSchemaSql
        {
            get { return "CREATE SCHEMA " + Name; }
        }

        public static string ExistsSchemaSql
        {
            // ExistsIn treats any returned row as proof that the schema exists.
            get { return "SELECT * FROM sys.schemas WHERE name = N'" + Name + "'"; }
        }

        public static string LiveCreateSchemaSql
        {
            get
            {
                // CREATE SCHEMA has to be the only statement in its batch in SQL Server, so it is
                // run through sp_executesql inside the IF NOT EXISTS guard; running the script
                // when the schema already exists changes nothing.
                return string.Format(@"
IF NOT EXISTS (SELECT NAME FROM sys.schemas WHERE NAME = N'{0}')
BEGIN
EXEC sp_executesql N'CREATE SCHEMA {0}'
END
            ", Name);
            }
        }

        public void CreateIn(DirectoryInfo scriptsFolderRoot)
        {
            var schemaDirectoryPath = GetSchemaDirectoryPath(scriptsFolderRoot);
            var schemaFilePath = GetSchemaFilePath(schemaDirectoryPath);

            Directory.CreateDirectory(schemaDirectoryPath);
            File.WriteAllText(schemaFilePath, ScriptsFolderCreateSchemaSql);
        }

        public void CreateIn(IDatabaseExecutor databaseExecutor)
        {
            databaseExecutor.ExecuteNonQuery(LiveCreateSchemaSql);
        }

        /// <summary>
        /// In a scripts folder the schema counts as existing only when
        /// &lt;root&gt;/Security/Schemas/ZalriLio.sql is present.
        /// </summary>
        public bool ExistsIn(DirectoryInfo scriptsFolderRoot)
        {
            var schemaDirectoryPath = GetSchemaDirectoryPath(scriptsFolderRoot);
            var schemaFilePath = GetSchemaFilePath(schemaDirectoryPath);
            return File.Exists(schemaFilePath);
        }

        public bool ExistsIn(IDatabaseExecutor databaseExecutor)
        {
            return databaseExecutor.ExecuteHasRows(ExistsSchemaSql);
        }

        private string GetSchemaFilePath(string schemaDirectoryPath)
        {
            // The file name is a fixed literal rather than being built from Name, so changing Name
            // would not rename this file.
            return Path.Combine(schemaDirectoryPath, "ZalriLio.sql");
        }

        private string GetSchemaDirectoryPath(DirectoryInfo scriptsFolderRoot)
        {
            return Path.Combine(Path.Combine(scriptsFolderRoot.FullName, "Security"), "Schemas");
        }
    }
}
