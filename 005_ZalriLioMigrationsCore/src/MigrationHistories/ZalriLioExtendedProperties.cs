/*
 * Saves and loads the serialized MigrationHistory in two places: a function script file under a
 * scripts folder, and a live database reached through IDatabaseExecutor. Both write paths wrap the
 * JSON in an ExtendedPropertiesTvf under the single "MigrationHistory" key. The file path writes
 * that object's declarative SQL, and the database path runs its SQL batches. The read paths pull
 * the value for that key back out and deserialize it. Each read returns null when there is no
 * stored history, so callers must be ready to supply an empty one.
 */
using System.Collections.Generic;
using System.IO;
using ZalriLio.Shared.ComparisonInterfaces.TemporaryDatabase;
using ZalriLio.Shared.Utils;

namespace ZalriLio.Migrations.Core.MigrationHistories
{
    public class ZalriLioExtendedProperties
    {
        public static string Name
        {
            get { return "MigrationHistory"; }
        }

        public static string FunctionsFolderName
        {
            get { return "Functions"; }
        }

        public static string FileName
        {
            // For example "ZalriLio.MigrationHistory.sql".
            get { return string.Format("{0}.{1}.sql", ZalriLioSchema.Name, Name); }
        }

        public static string QualifiedName
        {
            // For example "[ZalriLio].[MigrationHistory]".
            get { return string.Format("[{0}].[{1}]", ZalriLioSchema.Name, Name); }
        }

        /// <summary>
        /// Stores the serialized history under the "MigrationHistory" key of the generated function
        /// and writes it to &lt;root&gt;/Functions/ZalriLio.MigrationHistory.sql, replacing any
        /// existing file.
        /// </summary>
        public void WriteMigrationHistory(MigrationHistory migrationHistory, DirectoryInfo scriptsFolderRoot)
        {
            var extendedPropertiesTvf =
                new ExtendedPropertiesTvf(
                    new Dictionary<string, string>
                    {
                        {MigrationHistory.ZalriLioExtendedPropertyName, migrationHistory.Serialize()}
                    });

            var folderPath = GetFolderPath(scriptsFolderRoot);
            var filePath = GetFilePath(scriptsFolderRoot);

            // CreateDirectory does nothing when the folder already exists, so a first save into a
            // fresh scripts folder still succeeds.
            Directory.CreateDirectory(folderPath);
            File.WriteAllText(filePath, extendedPropertiesTvf.DeclarativeSqlToWriteToFile);
        }

        private string GetFolderPath(DirectoryInfo scriptsFolderRoot)
        {
            return Path.Combine(scriptsFolderRoot.FullName, FunctionsFolderName);
        }

        public MigrationHistory ReadMigrationHistory(DirectoryInfo scriptFolderRoot)
        {
            var filePath = GetFilePath(scriptFolderRoot);
            // A missing file means the folder has no history yet, which is reported as null rather
            // than as an error.
            if (!File.Exists(filePath)) return null;

            var contents = File.ReadAllText(filePath);
            return ReadMigrationHistory(contents);
        }

        public MigrationHistory ReadMigrationHistory(string functionFileContents)
        {
            // Both null and empty text yield null, so an empty function file is treated the same
            // as a missing one.
            if (string.IsNullOrEmpty(functionFileContents)) return null;

            var extendedPropertiesTvf = new ExtendedPropertiesTvf(functionFileContents);
            var json = extendedPropertiesTvf.ExtractValue(MigrationHistory.ZalriLioExtendedPropertyName);
            return MigrationHistory.Deserialize(json);
        }

        private string GetFilePath(DirectoryInfo scriptFolderRoot)
        {
            return Path.Combine(GetFolderPath(scriptFolderRoot), FileName);
        }

        public MigrationHistory ReadMigrationHistory(IDatabaseExecutor databaseExecutor)
        {
            // CurrentDataSql is run to read the live key/value pairs; if the key is absent, null
            // is returned instead of an empty history.
            var extendedPropertyValues = databaseExecutor.ExecuteDictionaryReader(ExtendedPropertiesTvf.CurrentDataSql());

            string extendedPropertyValue;
            if (extendedPropertyValues.TryGetValue(MigrationHistory.ZalriLioExtendedPropertyName,
                                                   out extendedPropertyValue))
            {
                return MigrationHistory.Deserialize(extendedPropertyValue);
            }

            return null;
        }

        public void WriteMigrationHistory(MigrationHistory migrationHistory, IDatabaseExecutor databaseExecutor)
        {
            var extendedPropertiesTvf =
                new ExtendedPropertiesTvf(
                    new Dictionary<string, string>
                    {
                        {MigrationHistory.ZalriLioExtendedPropertyName, migrationHistory.Serialize()}
                    });

            // The batches are executed one at a time and in the order the object supplies them.
            foreach (var sql in extendedPropertiesTvf.SqlBatchesToExecuteOnDatabase)
            {
                databaseExecutor.ExecuteNonQuery(sql);
            }
        }
    }
}
