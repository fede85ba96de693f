/*
 * Reads an SCA .sqlproj file as XML to validate it and to pull out the settings the comparison
 * engine needs. Every public method reloads the file through PrepareXmlDoc, then looks up elements
 * by tag name and takes the first match's text. No state is kept between calls, so they can be
 * made in any order. Validation turns every failure into a result value, while the other three
 * methods wrap load and parse errors in SqlCompareException, which carries the path and the
 * original exception type.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using ZalriLio.SQLCompare.Engine.ReadFromFolder;
using ZalriLio.SQLCompare.Engine.ReadFromFolder.DatabaseProject;
using ZalriLio.SQLCompare.Engine.Registration.ReadFromFolder;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject
{
    public class ScaProjectReader : IScaProjectReader
    {
        public ScaProjectValidationResult ValidateScaProject(string path)
        {
            // First validate the project exists and that it is probably an SCA project
            if (string.IsNullOrEmpty(path) || !File.Exists(path))
                return ScaProjectValidationResult.WithError(ScaProjectValidationResult.ProjectError.FileNotFound);
            // The extension check ignores case, so Db.SQLPROJ passes, and it runs before any XML
            // is loaded.
            if (!path.EndsWith(".sqlproj", StringComparison.OrdinalIgnoreCase))
                return ScaProjectValidationResult.WithError(ScaProjectValidationResult.ProjectError.NotAnScaProject);
            try
            {
                var root = PrepareXmlDoc(path);

                // Either marker counts and only its presence matters, so an empty element such as
                // <IsReadyRollProject/> still qualifies.
                if (!HasElement(root, "IsReadyRollProject") && !HasElement(root, "IsSqlChangeAutomationProject"))
                    return ScaProjectValidationResult.WithError(ScaProjectValidationResult.ProjectError.NotAnScaProject);

                // If it is an SCA project check if it has any warnings, and return the success/warnings
                var warnings = new List<ScaProjectValidationResult.ProjectWarning>();
                // A missing element counts as false and adds the warning. Text such as True
                // converts through Convert.ChangeType, while text that cannot be parsed throws and
                // lands in the catch below as NotAnScaProject.
                var programmableObjects =
                    TryGetElementWithDefault(root, "DeployChangesForProgrammableObjects", false);
                if (!programmableObjects)
                    warnings.Add(ScaProjectValidationResult.ProjectWarning.ProgrammableObjectsDisabled);
                var offlineModel =
                    TryGetElementWithDefault(root, "SyncToOfflineSchemaModel", false);
                if (!offlineModel)
                    warnings.Add(ScaProjectValidationResult.ProjectWarning.OfflineSchemaModelDisabled);
                // Warnings leave Error null, so a project with warnings still reports
                // IsValidProject as true.
                return warnings.Count > 0
                    ? ScaProjectValidationResult.WithWarnings(warnings)
                    : ScaProjectValidationResult.WithSuccess();
            }
            catch
            {
                // Any load or parse failure, such as malformed XML, is reported as NotAnScaProject
                // instead of being thrown.
                return ScaProjectValidationResult.WithError(ScaProjectValidationResult.ProjectError.NotAnScaProject);
            }
        }

        public IEnumerable<string> GetPoAndOsmFiles(string path)
        {
            // Path.GetDirectoryName returns null for a null or root path, which becomes an
            // ArgumentException. This throw sits outside the try, so it is not wrapped.
            var projectFolder = Path.GetDirectoryName(path) ?? throw new ArgumentException("Argument invalid: path");
            
            try
            {
                var xmlDoc = PrepareXmlDoc(path);
                // Folder names come from the project when set and fall back to these defaults.
                // They are combined with the project's own folder, so a relative name resolves
                // beside the .sqlproj.
                var poFolder = TryGetElement(xmlDoc, "DeployChangesSubFolder") ?? "Programmable Objects";
                var osmFolder = TryGetElement(xmlDoc, "SchemaModelSubFolder") ?? "Schema-Model";
                // Programmable-object scripts come first, then schema-model scripts. Files are
                // enumerated only as the caller iterates, which happens after this try has
                // returned.
                return GetFilesInFolder(projectFolder, poFolder).Concat(GetFilesInFolder(projectFolder, osmFolder));
            }
            catch (Exception exception) { 
                throw new SqlCompareException(SensitiveString.KnownUnsafe("Could not read the SCA project file at {0}", path), exception.GetType());
            }
        }

        private static IEnumerable<string> GetFilesInFolder(string projectFolder, string folderName)
        {
            var folder = Path.Combine(projectFolder, folderName);
            // A missing folder gives an empty sequence instead of an error, so a project with only
            // one of the two folders still works. The search includes all subfolders.
            if (!Directory.Exists(folder))
                return Enumerable.Empty<string>();
            return Directory.EnumerateFiles(folder, "*.sql", SearchOption.AllDirectories);
        }

        public ScriptDatabaseInformation ReadScriptDatabaseInformation(string path)
        {
            try
            {
                var info = new ScriptDatabaseInformation
                {
                    // old SCA projects always use non-generic folders (dacpacs would represent a newer project type)
                    ScriptFolderType = ScriptFolderType.NonGeneric
                };
                var xmlDoc = PrepareXmlDoc(path);
                // DefaultCollation is set only when the element exists; otherwise it keeps its
                // initial value.
                var collation = TryGetElement(xmlDoc, "SqlCompareCollation");
                if (collation != null)
                {
                    info.DefaultCollation = collation;
                }

                // The same file is loaded a second time, as a data tools project, just to read its
                // server version. If that load fails, ServerVersion keeps its initial value.
                if (DataToolsProject.TryLoadFromFile(new FileInfo(path), out var dataToolsProject))
                    info.ServerVersion = dataToolsProject.ServerVersion;

                return info;
            }
            catch (Exception exception)
            {
                throw new SqlCompareException(SensitiveString.KnownUnsafe("Could not read the SCA project file at {0}", path), exception.GetType());
            }
        }

        public string GetFilterFilePath(string path)
        {
            var projectFolder = Path.GetDirectoryName(path) ?? throw new ArgumentException("Argument invalid: path");
            
            try
            {
                var xmlDoc = PrepareXmlDoc(path);
                var filterFile = TryGetElement(xmlDoc, "DatabaseObjectFilterPath");
                // File.Exists returns false for null, so both a missing element and a non-existent
                // file fall back to Filter.scpf beside the project. That fallback path is returned
                // without checking that it exists.
                return File.Exists(filterFile) ? filterFile : Path.Combine(projectFolder, "Filter.scpf");
            }
            catch (Exception exception)
            {
                throw new SqlCompareException(SensitiveString.KnownUnsafe("Could not read the SCA project file at {0}", path), exception.GetType());
            }
        }

        private static string TryGetElement(XmlElement root, string tag)
        {
            var nodes = root.GetElementsByTagName(tag);
            // GetElementsByTagName searches the whole tree, so a matching tag nested anywhere is
            // found, and only the first one in document order is read.
            return nodes.Count > 0 ? nodes[0].InnerText : null;
        }

        private static T TryGetElementWithDefault<T>(XmlElement root, string tag, T defaultValue) where T : IConvertible
        {
            var value = TryGetElement(root, tag);
            // T must be a type Convert.ChangeType can produce from a string; the converted object
            // is then cast back to T.
            return value == null ? defaultValue : (T) Convert.ChangeType(value, typeof(T));
        }

        private static bool HasElement(XmlElement root, string tag)
        {
            return TryGetElement(root, tag) != null;
        }

        private static XmlElement PrepareXmlDoc(string path)
        {
            var document = new XmlDocument();
            // With a null XmlResolver, the load does not resolve external entities or DTDs
            // referenced in the file.
            document.XmlResolver = null;
            document.Load(path);

            return document.DocumentElement;
        }
    }
}
