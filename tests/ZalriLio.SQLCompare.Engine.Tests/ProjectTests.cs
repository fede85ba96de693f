/*
 * Round-trips comparison project files through the engine's Project and the UI's Project classes,
 * and checks that both loaders also read older SQL Compare and Data Compare XML files. Each test
 * gets its own temporary folder, which the constructor creates and Dispose removes, so saved files
 * never leak between tests. Files written by hand use UTF-16, the same encoding the saver
 * produces. The last test follows one loaded project through edits to check its dirty flag, the
 * dirty-state event, how much work each change requires, and cloning.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using Xunit;
using ZalriLio.Legacy.Serialization;
using ZalriLio.SQLCompare.Engine.Filter;
using ZalriLio.SQLCompare.Engine.Model;
using ZalriLio.SQLCompare.Engine.ReadFromBackup;
using ZalriLio.SQLCompare.Engine.ReadFromFolder;
using UI = ZalriLio.SQLCompare.Engine.UIProject.UIProject;

namespace ZalriLio.SQLCompare.Engine.Tests
{
    /// <summary>The comparison project files: save, load (also the older formats), clone, dirty tracking.</summary>
    public class ProjectTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for every test, so each test gets its own folder; the "N"
        /// format gives 32 hex digits with no hyphens, which keeps the name valid as a path.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "zalrilio" + Guid.NewGuid().ToString("N"));

        public ProjectTests()
        {
            // CreateDirectory also creates the parent folder, so this one call prepares both the
            // temp root and the Scripts folder used as a folder data source.
            Directory.CreateDirectory(Path.Combine(folder, "Scripts"));
        }

        public void Dispose()
        {
            // The recursive delete also removes every project file the test saved into the folder.
            Directory.Delete(folder, true);
        }

        private string FilePath(string name) => Path.Combine(folder, name);

        /// <summary>
        /// Both save/load tests use this filter so the equality check covers a filter that differs
        /// from a fresh one.
        /// </summary>
        private static DifferenceFilter TablesOnly()
        {
            var filter = new DifferenceFilter(false);
            filter.SetObjectTypeInclude(ObjectType.Table);
            return filter;
        }

        [Fact]
        public void EngineProject_SaveAndLoad_KeepsSourcesOptionsFilterDirectionAndTableActions()
        {
            var project = new Project
            {
                DataSource1 = new LiveDatabaseSource { ServerName = "srv", DatabaseName = "Ventas", Authentication = AuthenticationType.SqlPassword, UserName = "sa" },
                DataSource2 = new FolderDataSource(FilePath("Scripts")),
                ComparisonOptions = Options.Default.Plus(Options.IgnoreUsers, Options.IgnoreWhiteSpace),
                Filter = TablesOnly(),
                Direction = SynchronizationDirection.From2To1,
                UserNote = "nota"
            };
            project.AddAction(new SelectTableEvent(SelectTableEventAction.MapTables, "dbo.A"));
            project.SaveToDisk(FilePath("p.scp"));
            // Saving clears the dirty flag even though every property above was just set.
            Assert.False(project.Dirty);

            Project loaded = Project.LoadFromDisk(FilePath("p.scp"));

            // This relies on Project equality covering the whole project; the asserts below pin
            // the individual fields so a too-loose Equals still fails.
            Assert.Equal(project, loaded);
            Assert.Equal("srv Ventas sa SqlPassword", loaded.Source1AsLiveDB.ServerName + " " + loaded.Source1AsLiveDB.DatabaseName + " " + loaded.Source1AsLiveDB.UserName + " " + loaded.Source1AsLiveDB.Authentication);
            // The folder source reports the last path segment, "Scripts", as its database name.
            Assert.Equal("Scripts", ((FolderDataSource)loaded.DataSource2).DatabaseName);
            // The expected string lists only the two added options, so options inherited from
            // Default do not appear in ToString.
            Assert.Equal("IgnoreUsers, IgnoreWhiteSpace", loaded.ComparisonOptions.ToString());
            Assert.Equal(new SelectTableEvent(SelectTableEventAction.MapTables, "dbo.A"), loaded.SelectTableActions.Single());
            Assert.Equal(FilePath("p.scp"), loaded.FileName);
            // The saved file is read as UTF-16 (Encoding.Unicode), and its XML declaration must
            // say utf-16 to match.
            Assert.StartsWith("<?xml version=\"1.0\" encoding=\"utf-16\"?>", File.ReadAllText(FilePath("p.scp"), Encoding.Unicode));
        }

        [Fact]
        public void UIProject_SaveAndLoad_KeepsItsSourcesAndSettings_AndReadsTheEngineFormat()
        {
            // DataSource1 is never set here; the loaded copy reports an EmptyDatabaseSource in
            // that slot, as asserted below.
            var project = new UI.Project
            {
                DataSource2 = new BackupDatabaseSource(new[] { FilePath("a.bak") }, new string[0], null),
                ComparisonOptions = Options.Default.Plus(Options.IgnoreComments),
                Filter = TablesOnly(),
                Direction = SynchronizationDirection.From2To1,
                SelectTableActions = { new SelectTableEvent(SelectTableEventAction.SelectItem, "dbo.B") }
            };
            project.SaveToDisk(FilePath("ui.scp"));

            UI.Project loaded = UI.Project.LoadFromDisk(FilePath("ui.scp"));

            Assert.Equal(project, loaded);
            Assert.IsType<EmptyDatabaseSource>(loaded.DataSource1);
            Assert.Equal(new[] { FilePath("a.bak") }, ((BackupDatabaseSource)loaded.DataSource2).Files);

            // An engine-format file must also load through the UI class, keeping the server name.
            new Project { DataSource1 = new LiveDatabaseSource { ServerName = "srv", DatabaseName = "X" } }.SaveToDisk(FilePath("engine.scp"));
            Assert.Equal("srv", UI.Project.LoadFromDisk(FilePath("engine.scp")).DataSource1.ServerName);
        }

        /// <summary>
        /// Hand-written fixtures use the same UTF-16 encoding that SaveToDisk produces, so both
        /// loaders read them the same way as real project files.
        /// </summary>
        private string Write(string name, string xml)
        {
            File.WriteAllText(FilePath(name), xml, Encoding.Unicode);
            return FilePath(name);
        }

        [Fact]
        public void LoadFromDisk_ReadsOldSqlCompareProjects()
        {
            // The stored Options value 3 is expected to load as AddDatabaseUseStatement plus
            // AddNoPopulation, and Direction 1 as From2To1. Of the two user-action lists, only the
            // owner-mapping entry is expected to survive.
            string file = Write("old.scp",
                "<Project type=\"SQLCompareProject\" version=\"7\">" +
                "<DataSource1 type=\"LiveDatabaseSource\" version=\"1\"><ServerName>viejo</ServerName><DatabaseName>A</DatabaseName></DataSource1>" +
                "<DataSource2 type=\"LiveDatabaseSource\" version=\"1\"><ServerName>viejo</ServerName><DatabaseName>B</DatabaseName></DataSource2>" +
                "<LastCompared>2020-01-02T03:04:05</LastCompared><Options>3</Options><InRecycleBin>false</InRecycleBin><Direction>1</Direction>" +
                "<Filters type=\"ArrayList\"><Item type=\"ObjectType\">Table</Item><Item type=\"ObjectType\">View</Item></Filters>" +
                "<ObjectSelectionUserActions type=\"ArrayList\"><Item type=\"SelectObjectEvent\" version=\"1\"><Action>2</Action><Data>dbo.T</Data></Item></ObjectSelectionUserActions>" +
                "<OwnerMappingUserActions type=\"ArrayList\"><Item type=\"SelectObjectEvent\" version=\"1\"><Action>7</Action><Data>dbo:ventas</Data></Item></OwnerMappingUserActions>" +
                "</Project>");

            Project engine = Project.LoadFromDisk(file);
            UI.Project ui = UI.Project.LoadFromDisk(file);

            // For this format the engine loader returns the UberProjectOldSqlCompare subclass
            // rather than a plain Project.
            Assert.IsType<UberProjectOldSqlCompare>(engine);
            CheckOldSqlCompare(engine.DataSource2, engine.ComparisonOptions, engine.Direction, engine.Filter, engine.SelectTableActions);
            CheckOldSqlCompare(ui.DataSource2, ui.ComparisonOptions, ui.Direction, ui.Filter, ui.SelectTableActions);
        }

        /// <summary>
        /// Both loaders must produce the same values, so one method checks the fields from either
        /// project type.
        /// </summary>
        private static void CheckOldSqlCompare(IDataSource source2, Options options, SynchronizationDirection direction, DifferenceFilter filter, System.Collections.Generic.List<SelectTableEvent> actions)
        {
            Assert.Equal("B", source2.DatabaseName);
            Assert.Equal("AddDatabaseUseStatement, AddNoPopulation", options.ToString());
            Assert.Equal(SynchronizationDirection.From2To1, direction);
            // The old filter list names Table and View; View must be included and Trigger, which
            // is absent from the list, excluded.
            Assert.True(filter.IsIncluded(ObjectType.View) && !filter.IsIncluded(ObjectType.Trigger));
            // Single() also proves that the ObjectSelectionUserActions entry for dbo.T was not
            // carried over.
            Assert.Equal(new SelectTableEvent(SelectTableEventAction.MapOwners, "dbo:ventas"), actions.Single());
        }

        [Fact]
        public void LoadFromDisk_ReadsOldDataCompareProjectsWithTheirFlagsInverted()
        {
            // The stored MappingOptions 0, SQLOptions 128 and ComparisonOptions 1 are expected to
            // load as (MappingOptions)1, DontUseTransactions and TrimTrailingSpaces. The stored
            // SessionSettings 3 is expected to load as identical plus different records.
            string file = Write("old.sdc",
                "<Project type=\"SQLDataCompareProject\" version=\"4\">" +
                "<DataSource1 type=\"LiveDatabaseSource\" version=\"1\"><ServerName>s</ServerName><DatabaseName>A</DatabaseName></DataSource1>" +
                "<DataSource2 type=\"LiveDatabaseSource\" version=\"1\"><ServerName>s</ServerName><DatabaseName>B</DatabaseName></DataSource2>" +
                "<LastCompared>2020-01-02T03:04:05</LastCompared><Direction>0</Direction><SessionSettings>3</SessionSettings>" +
                "<SQLOptions>128</SQLOptions><MappingOptions>0</MappingOptions><ComparisonOptions>1</ComparisonOptions></Project>");

            Project engine = Project.LoadFromDisk(file);
            UI.Project ui = UI.Project.LoadFromDisk(file);

            foreach (EngineDataCompareOptions options in new[] { engine.DCOptions, ui.DCOptions })
            {
                Assert.Equal((MappingOptions)1, options.MappingOptions);
                Assert.Equal(SqlOptions.DontUseTransactions, options.SqlOptions);
                Assert.Equal(ComparisonOptions.TrimTrailingSpaces, options.ComparisonOptions);
            }
            Assert.Equal(SessionSettings.IncludeIdenticalRecords | SessionSettings.IncludeDifferentRecords, engine.SessionSettings);
            // The UI project also derives its data compare grouping style from the file; only the
            // UI class is checked for it.
            Assert.Equal(DataCompareGroupingStyle.Comparison, ui.DCGroupingStyle);
        }

        [Fact]
        public void LoadFromDisk_RefusesAnUnknownRootTypeAndReportsAMissingFile()
        {
            // The XML is well formed but names an unknown root type, so both loaders must reject
            // it with SerializationException.
            string file = Write("other.xml", "<Project type=\"Otro\" version=\"1\" />");

            Assert.Throws<SerializationException>(() => Project.LoadFromDisk(file));
            Assert.Throws<SerializationException>(() => UI.Project.LoadFromDisk(file));
            Assert.Throws<FileNotFoundException>(() => Project.LoadFromDisk(FilePath("none.scp")));
        }

        [Fact]
        public void LoadFromDisk_AnUnknownOptionFallsBackToTheDefaultsWithAProblem()
        {
            new Project().SaveToDisk(FilePath("p.scp"));
            // Both the self-closing and the empty-element form are replaced, so the edit works
            // however an empty Options element is written.
            string xml = File.ReadAllText(FilePath("p.scp"), Encoding.Unicode).Replace("<Options />", "<Options>NoSuchOption</Options>").Replace("<Options></Options>", "<Options>NoSuchOption</Options>");
            Write("p.scp", xml);

            Project loaded = Project.LoadFromDisk(FilePath("p.scp"));

            Assert.Equal(Options.Default, loaded.ComparisonOptions);
            // Loading does not throw; it falls back to Options.Default and records exactly one
            // problem message.
            Assert.Contains("unrecognised option", loaded.ProblemsLoadingProject.Single());
        }

        [Fact]
        public void DirtyTracking_AndChangesEffect()
        {
            // Loading the project from disk starts it clean, so ChangesEffect begins at None.
            new Project { DataSource1 = new LiveDatabaseSource { ServerName = "srv", DatabaseName = "A" } }.SaveToDisk(FilePath("p.scp"));
            Project project = Project.LoadFromDisk(FilePath("p.scp"));
            int events = 0;
            project.ProjectDirtyStateChanged += (s, e) => events++;
            Assert.Equal(Project.ProjectChangesEffect.None, project.ChangesEffect);

            project.ComparisonOptions = project.ComparisonOptions.Plus(Options.AddDatabaseUseStatement);
            Assert.True(project.Dirty);
            // A sync-only option makes the project dirty, but only synchronization has to be
            // redone.
            Assert.Equal(Project.ProjectChangesEffect.SyncOnly, project.ChangesEffect);

            project.ComparisonOptions = project.ComparisonOptions.Plus(Options.IgnoreIndexes);
            // Adding a comparison-affecting option raises the effect to Recompare; the stronger
            // effect wins.
            Assert.Equal(Project.ProjectChangesEffect.Recompare, project.ChangesEffect);

            project.ComparisonOptions = Options.Default;
            Assert.False(project.Dirty);
            // There were three assignments but only two events, clean to dirty and dirty to clean,
            // so the event fires on changes of the dirty state, not on every edit.
            Assert.Equal(2, events);

            // The project was saved without a direction and flips to From2To1; reversing the
            // direction needs neither recompare nor resync.
            project.ChangeSynchronizationDirection();
            Assert.Equal(SynchronizationDirection.From2To1, project.Direction);
            Assert.Equal(Project.ProjectChangesEffect.None, project.ChangesEffect);
            project.DataSource1 = new LiveDatabaseSource { ServerName = "otro", DatabaseName = "A" };
            // Replacing a data source forces a full recompare.
            Assert.Equal(Project.ProjectChangesEffect.Recompare, project.ChangesEffect);
            project.SCGroupingStyle = GroupingStyle.Flat;
            // The clone must equal the original, including the grouping style just set, and must
            // keep its unsaved (dirty) state.
            Project clone = Project.DoClone(project);
            Assert.Equal(project, clone);
            Assert.True(clone.Dirty);

            // A repeated table action and clearing an empty list change nothing: unsaved edits stay dirty.
            project.AddAction(new SelectTableEvent(SelectTableEventAction.MapTables, "dbo.A"));
            project.AddAction(new SelectTableEvent(SelectTableEventAction.MapTables, "dbo.A"));
            Assert.True(project.Dirty);
            // The first call empties the list and the second runs on an empty list; neither call
            // may clear the dirty state left by the earlier edits.
            project.ClearActions();
            project.ClearActions();
            Assert.True(project.Dirty);
        }
    }
}
