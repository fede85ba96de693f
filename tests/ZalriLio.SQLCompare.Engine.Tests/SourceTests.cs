/*
 * Exercises the engine's project sources against real files written into a temporary folder: a
 * script folder with its database information file, the empty source, a .sqlproj read by
 * ScaProjectReader, a TOML project read by FileValidator and TomlProjectLoader, and the backup
 * capabilities ServerFactory returns for each kind of source. Each test writes its files, builds
 * the reader or source, and asserts on the values it reports, often joining several into one
 * string so a single assertion checks them together. The constructor creates the folder and
 * Dispose deletes it, and xUnit makes a new instance per test, so each test gets its own empty
 * folder.
 */
using System;
using System.IO;
using System.Linq;
using Xunit;
using ZalriLio.SQLCompare.Engine.Deployment;
using ZalriLio.SQLCompare.Engine.Model;
using ZalriLio.SQLCompare.Engine.ReadFromFolder;
using ZalriLio.SQLCompare.Engine.Registration.ServerFactory;
using ZalriLio.SQLCompare.Engine.UIProject.UIProject;
using ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml;

namespace ZalriLio.SQLCompare.Engine.Tests
{
    /// <summary>The data sources of a project, the SCA and Flyway project readers, the backup capabilities.</summary>
    public class SourceTests : IDisposable
    {
        /// <summary>
        /// The GUID in "N" format (32 hex digits, no hyphens) makes the folder name unique per
        /// instance, so tests and leftovers from earlier runs cannot share files.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "zalriliosrc" + Guid.NewGuid().ToString("N"));

        public SourceTests()
        {
            Directory.CreateDirectory(folder);
        }

        public void Dispose()
        {
            // The delete is recursive because tests leave subfolders and files behind.
            Directory.Delete(folder, true);
        }

        [Fact]
        public void FolderSource_ReadsTheFolderAndItsInformation_AndFlagsAMissingOne()
        {
            string scripts = Directory.CreateDirectory(Path.Combine(folder, "Ventas")).FullName;
            File.WriteAllText(Path.Combine(scripts, "Clientes.sql"), "CREATE TABLE Clientes (Id int)");
            // The information file takes its name from ScriptDatabaseInformation.FileName, so the
            // test writes whatever name the folder source reads.
            File.WriteAllText(Path.Combine(scripts, ScriptDatabaseInformation.FileName), "<DatabaseInformation DefaultCollation=\"Latin1_General_CI_AS\" ServerVersion=\"Sql150\" />");

            var source = new FolderDataSource(scripts);

            // Four properties are checked in one assertion: the name matches the folder name
            // Ventas, the server is reported as Scripts, there are no errors, and the version is
            // 2.
            Assert.Equal("Ventas Scripts None 2", source.DatabaseName + " " + source.ServerName + " " + source.Errors + " " + source.Version);
            Assert.True(source.IsValid);
            Assert.Equal("Latin1_General_CI_AS", source.DatabaseInformation.DefaultCollation);
            // A clone must count as the same source, so IsDifferentSource returns false for it.
            Assert.False(source.IsDifferentSource(source.Clone()));

            var missing = new FolderDataSource(Path.Combine(folder, "NoExiste"));
            Assert.Equal(FolderInformationErrors.NoFolder, missing.Errors);
            // Overwriting the information file with text that is not XML makes the same folder
            // invalid, so a new FolderDataSource re-reads it and reports InvalidData rather than
            // NoFolder.
            File.WriteAllText(Path.Combine(scripts, ScriptDatabaseInformation.FileName), "no es xml");
            Assert.Equal(FolderInformationErrors.InvalidData, new FolderDataSource(scripts).Errors);
        }

        [Fact]
        public void EmptySource_IsAlwaysTheSameValidSourceNamedEmpty()
        {
            var empty = new EmptyDatabaseSource();

            Assert.Equal("Empty", empty.DatabaseName);
            Assert.True(empty.IsValid);
            Assert.False(empty.IsDifferentSource(empty.Clone()));
            // A live source differs from the empty one even when none of its settings are filled
            // in.
            Assert.True(empty.IsDifferentSource(new LiveDatabaseSource()));
            // The empty source's server name cannot be set; the setter throws instead of ignoring
            // the value.
            Assert.Throws<NotSupportedException>(() => empty.ServerName = "x");
        }

        /// <summary>
        /// Writes Db.sqlproj in the test folder with the given PropertyGroup elements plus a fixed
        /// DSP schema provider, replacing any earlier project, and returns its path; an empty
        /// string gives a project without the SCA flag.
        /// </summary>
        private string ScaProject(string settings)
        {
            string path = Path.Combine(folder, "Db.sqlproj");
            File.WriteAllText(path, "<Project><PropertyGroup>" + settings + "<DSP>Microsoft.Data.Tools.Schema.Sql.Sql150DatabaseSchemaProvider</DSP></PropertyGroup></Project>");
            return path;
        }

        [Fact]
        public void ScaReader_ValidatesAndReadsTheProject()
        {
            var reader = new ScaProjectReader();
            string path = ScaProject("<IsSqlChangeAutomationProject>True</IsSqlChangeAutomationProject><DeployChangesForProgrammableObjects>True</DeployChangesForProgrammableObjects>" +
                                     "<SqlCompareCollation>Modern_Spanish_CI_AS</SqlCompareCollation><SchemaModelSubFolder>Modelo</SchemaModelSubFolder>");
            // The project sits in the test folder, so these subfolders lie beside Db.sqlproj: one
            // for programmable objects, and one named by SchemaModelSubFolder.
            Directory.CreateDirectory(Path.Combine(folder, "Programmable Objects", "dbo"));
            Directory.CreateDirectory(Path.Combine(folder, "Modelo"));
            File.WriteAllText(Path.Combine(folder, "Programmable Objects", "dbo", "Vista.sql"), "");
            File.WriteAllText(Path.Combine(folder, "Modelo", "Tabla.sql"), "");

            ScaProjectValidationResult result = reader.ValidateScaProject(path);
            Assert.True(result.IsValidProject);
            // Exactly one warning is expected; Single throws if there are none or several.
            Assert.Equal(ScaProjectValidationResult.ProjectWarning.OfflineSchemaModelDisabled, result.Warnings.Single());
            // The order is checked too: programmable object files come before schema model files.
            Assert.Equal(new[] { "Vista.sql", "Tabla.sql" }, reader.GetPoAndOsmFiles(path).Select(Path.GetFileName));
            ScriptDatabaseInformation info = reader.ReadScriptDatabaseInformation(path);
            // The collation comes from SqlCompareCollation; Sql150 and 150 match the schema
            // provider in the DSP element, the only version the project holds.
            Assert.Equal("Modern_Spanish_CI_AS Sql150 150", info.DefaultCollation + " " + info.ServerVersion + " " + info.ServerVersionNumber);
            // The filter file is expected as Filter.scpf beside the project.
            Assert.Equal(Path.Combine(folder, "Filter.scpf"), reader.GetFilterFilePath(path));
            Assert.True(new ScaDataSource(reader, path).IsValid);

            // ScaProject("") overwrites Db.sqlproj, so from here on path points at a project
            // without the SCA flag.
            Assert.Equal(ScaProjectValidationResult.ProjectError.NotAnScaProject, reader.ValidateScaProject(ScaProject("")).Error);
            Assert.Equal(ScaProjectValidationResult.ProjectError.FileNotFound, reader.ValidateScaProject(Path.Combine(folder, "x.sqlproj")).Error);
            // With malformed XML in the project, ToList forces the whole sequence to be read
            // inside Assert.Throws so the exception surfaces there.
            File.WriteAllText(path, "<roto");
            Assert.Throws<SqlCompareException>(() => reader.GetPoAndOsmFiles(path).ToList());
        }

        [Fact]
        public void Toml_ValidatorAndLoader()
        {
            string path = Path.Combine(folder, "flyway.toml");
            // Nothing has been written yet, so validation reports the file as missing.
            Assert.Equal(FileValidationResult.FileError.FileNotFound, FileValidator.ValidateFlywayProject(path).Error);
            File.WriteAllText(Path.Combine(folder, "notas.txt"), "");
            // An existing file without the .toml extension is rejected for its type, not for being
            // absent.
            Assert.Equal(FileValidationResult.FileError.NotATomlFile, FileValidator.ValidateFlywayProject(Path.Combine(folder, "notas.txt")).Error);
            // The project sets a relative schema model and one option in each of four sections,
            // and each option is expected to map to one engine flag.
            File.WriteAllText(path, "databaseType = \"SqlServer\"\nname = \"demo\"\nid = \"5f2a1c1e-1111-2222-3333-444455556666\"\n\n" +
                                    "[flywayDesktop]\nschemaModel = \"./schema-model\"\n\n" +
                                    "[zalrilioCompare.sqlserver.options.behavior]\nforceColumnOrder = true\n\n" +
                                    "[zalrilioCompare.sqlserver.options.ignores]\nignoreWhiteSpace = true\n\n" +
                                    "[zalrilioCompare.sqlserver.data.options.comparison]\ntrimTrailingWhiteSpace = true\n\n" +
                                    "[zalrilioCompare.sqlserver.data.options.deployment]\ndisableDmlTriggers = true\n");
            File.WriteAllText(Path.Combine(folder, "flyway.user.toml"), "[environments.development]\nurl = \"x\"\n");
            Assert.True(FileValidator.ValidateFlywayProject(path).IsValid);

            TomlProjectLoader.TomlInfo info = new TomlProjectLoader().Get(path);

            // The relative ./schema-model is resolved against the folder holding the project file.
            Assert.Equal(Path.Combine(folder, "schema-model"), info.SchemaModelPath);
            // A flags enum's ToString joins the set flags with ", ", so this checks that exactly
            // these two are set.
            Assert.Equal("ForceColumnOrder, IgnoreWhiteSpace", info.SchemaCompareOptions.ToString());
            Assert.Equal(ComparisonOptions.TrimTrailingSpaces, info.EngineDataCompareOptions.ComparisonOptions);
            // OutputCommentHeader appears with no setting in the file, next to DisableTriggers
            // from disableDmlTriggers.
            Assert.Equal(SqlOptions.OutputCommentHeader | SqlOptions.DisableTriggers, info.EngineDataCompareOptions.SqlOptions);
            // The schema model folder is created so the folder source has a real folder, and its
            // name is the folder's name.
            Directory.CreateDirectory(Path.Combine(folder, "schema-model"));
            Assert.Equal("schema-model", new FlywayDataSource(path).ToFolderDataSource().DatabaseName);

            // The file asked for is the one read, also where its name holds "user".
            string named = Path.Combine(Directory.CreateDirectory(Path.Combine(folder, "b")).FullName, "superuser.toml");
            // The copy keeps ./schema-model relative, so it resolves under b, not under the first
            // folder.
            File.Copy(path, named);
            Assert.Equal(Path.Combine(folder, "b", "schema-model"), new TomlProjectLoader().Get(named).SchemaModelPath);
        }

        [Fact]
        public void ServerFactory_AsksALiveServerAndAnswersFixedValuesForOtherSources()
        {
            var live = new LiveDatabaseSource { ServerName = StandIn.Server, DatabaseName = "master", Authentication = AuthenticationType.SqlPassword, UserName = StandIn.User, Password = StandIn.Password };

            IServerBackupCapabilities server = new ServerFactory().CreateServerBackupCapabilities(live);
            IServerBackupCapabilities other = new ServerFactory().CreateServerBackupCapabilities(new EmptyDatabaseSource());

            // The live server reports no backup tool: not installed, version 0, license Missing.
            Assert.Equal("False 0 Missing", server.IsSqlBackupInstalled + " " + server.SqlBackupVersion + " " + server.SqlBackupLicenseType);
            // The empty source gets fixed values, installed, version 7 and Paid, with no server to
            // ask.
            Assert.Equal("True 7 Paid", other.IsSqlBackupInstalled + " " + other.SqlBackupVersion + " " + other.SqlBackupLicenseType);
        }
    }
}
