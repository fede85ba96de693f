/*
 * Holds the settings of one comparison project and reads and writes them through
 * ISerializeFormatter. Those settings are two data sources, schema and data compare options, a
 * filter, selected objects, table actions and deployment options. LoadFromDisk tries the current
 * root type name and then two older ones. Each Deserialize path fills the fields, takes a DoClone
 * snapshot into m_OriginalProject and clears Dirty. Most setters route through SetDirty, which
 * compares the whole project with that snapshot, so ProjectDirtyStateChanged fires only when the
 * dirty state flips. ChangesEffect compares against the same snapshot to say whether edits need a
 * recompare, only a new sync script, or nothing.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Text;
using System.Xml;
using ZalriLio.SQLCompare.Engine.Deployment;
using ZalriLio.SQLCompare.Engine.Filter;
using ZalriLio.SQLCompare.Engine.ReadFromBackup;
using ZalriLio.SQLCompare.Engine.ReadFromFolder;
using ZalriLio.SQLCompare.Engine.Registration.ServerFactory;
using ZalriLio.SQLCompare.Engine.Settings;
using ZalriLio.SQLCompare.Engine.UIProject.UIProject;
using ZalriLio.Shared.Utils;
using ZalriLio.Shared.Utils.IO;
using ZalriLio.Legacy.Serialization;
using ZalriLio.SQLCompare.Engine.IO;
using ZalriLio.Shared.SQL;

namespace ZalriLio.SQLCompare.Engine
{
    /// <summary>
    /// The UberProject (sometimes just "Project") is the root item serialised into a .sqlcomparisontoolsproject file. 
    /// </summary>
    public class Project : IZalriLioSerializable
    {
        #region Fields & Constants

        /// <summary>
        /// Root type names looked up in the file. TYPE_NAME is the current one; LoadFromDisk tries
        /// the other two for older files, and serialization_Resolver writes the older types back
        /// under TYPE_NAME on save.
        /// </summary>
        [Unclonable] private const string TYPE_NAME = "SQLComparisonToolsProject";
        [Unclonable] private const string OLD_SQL_COMPARE_TYPE_NAME = "SQLCompareProject";
        [Unclonable] private const string OLD_SQL_DATA_COMPARE_TYPE_NAME = "SQLDataCompareProject";
        [Unclonable] private const string ROOT_NAME = "Project";

        /// <summary>
        /// Used as a MappingOptions mask in DeserializeOldSQLDataCompareProject, where that bit is
        /// inverted on load.
        /// </summary>
        private const int MappingOption_IgnoreCase = 1;
        private const int SqlOption_IncludeComments = 128;
        private const int Sqloption_UseTransactions = 16;
        /// <summary>
        /// Template cloned for DataSource1 and DataSource2 in every new project, so each project
        /// gets its own instances. It is built in the static constructor with server name
        /// "(local)".
        /// </summary>
        private static readonly DataSource s_DataSourceEmpty;
        /// <summary>
        /// Snapshot of the project as last loaded or serialized, made with DoClone; SetDirty and
        /// ChangesEffect compare the live fields against it. When it is null, Equals against it
        /// fails and ChangesEffect reports Recompare for any dirty state.
        /// </summary>
        private Project m_OriginalProject;
        /// <summary>
        /// Chooses which reader Deserialize dispatches to. The public constructor sets UberProject;
        /// being protected, a derived type can pick one of the older readers.
        /// </summary>
        protected UberProjectDeserializationMode m_DeserializationMode;
        private IDataSource m_DataSource1;
        private IDataSource m_DataSource2;
        private DateTime m_LastModified;
        private DateTime m_LastCompared;
        private bool m_InRecycleBin;
        private SynchronizationDirection m_Direction;
        /// <summary>
        /// Warnings appended while reading a file, such as a newer version number or an unknown
        /// option, and exposed by ProblemsLoadingProject. Nothing in this class removes entries.
        /// </summary>
        private readonly List<string> m_ProblemsLoadingProject = new List<string>();
        /// <summary>
        /// Value of the file's optional "NewProject" entry; LoadFromDisk sets FileName only when it
        /// is false. It is separate from IsNewProject, which tracks whether this object has been
        /// loaded or serialized.
        /// </summary>
        private bool m_NewProject;
        private Options m_SCOptions = Options.Default;
        private SC_DeploymentOptions m_SCDeploymentOptions = new SC_DeploymentOptions();
        private string m_FileName = string.Empty;
        private GroupingStyle       m_SCGroupingStyle;
        private SelectedSyncObjects m_SelectedSyncObjects;
        private DifferenceFilter    m_Filter;
        private string              m_FilterName;
        private string m_UserNote = string.Empty;

        private EngineDataCompareOptions m_DCOptions = new EngineDataCompareOptions();
        private DataCompareGroupingStyle m_DCGroupingStyle;
        /// <summary>
        /// Kept as a field so the same delegate instance can be removed from one
        /// EngineDataCompareOptions and added to another in the DCOptions setter and in DoClone.
        /// </summary>
        private readonly EventHandler m_DCOptionsChanged;

        /// <summary>
        /// Ordered list of table events. Order matters because DifferentSelectTableActions compares
        /// position by position.
        /// </summary>
        private List<SelectTableEvent> m_SelectTableActions = new List<SelectTableEvent>();
        private SessionSettings m_SessionSettings = SessionSettings.Default;
        private readonly IServerFactory m_ServerFactory = new ServerFactory();

        #endregion

        #region Events

        /// <summary>
        /// Raised only when Dirty flips, from SetDirty, SetClean and AddAction. Direct assignments
        /// to Dirty, as in DCOptionsChanged, ClearActions and the readers, do not raise it.
        /// </summary>
        public event EventHandler<EventArgs> ProjectDirtyStateChanged;

        #endregion

        #region Constructors

        /// <summary>
        /// Sets the shared statics once, before any Project is built. s_ZeroTime is
        /// default(DateTime), which ToString uses to tell whether LastModified was ever set.
        /// </summary>
        static Project()
        {
            s_ZeroTime = default(DateTime);
            s_DataSourceEmpty = new LiveDatabaseSource { ServerName = "(local)" };
        }

        /// <summary>
        /// Passing true makes the constructor also build a blank snapshot project. That snapshot is
        /// itself built with false, so the nesting stops at one level.
        /// </summary>
        public Project()
            : this(true)
        {
            m_DeserializationMode = UberProjectDeserializationMode.UberProject;
        }

        /// <summary>
        /// Filter is assigned while m_Filter is still null, so the setter takes its path without
        /// SetDirty. The selection and deployment objects get their back-reference to this project
        /// before the snapshot is built. The stored handler is then hooked to the default data
        /// compare options, so their changes mark the project dirty.
        /// </summary>
        protected Project(bool createClone)
        {
            m_DataSource1 = s_DataSourceEmpty.Clone();
            m_DataSource2 = s_DataSourceEmpty.Clone();

            Filter                   = new DifferenceFilter(true);
            m_SelectedSyncObjects    = new SelectedSyncObjects{ Project = this };
            m_SCDeploymentOptions    = new SC_DeploymentOptions{ Project = this };

            // With createClone false, m_OriginalProject stays null; this is the state the nested
            // snapshot gets.
            m_OriginalProject        = createClone ? new Project(false) : null;
            m_DCOptionsChanged       = DCOptionsChanged;
            m_DCOptions.OptionChanged += m_DCOptionsChanged;

            IsNewProject             = true;
        }

        /// <summary>
        /// Sets Dirty directly, without comparing to the snapshot or raising
        /// ProjectDirtyStateChanged.
        /// </summary>
        private void DCOptionsChanged(object sender, EventArgs e)
        {
            Dirty = true;
        }

        #endregion

        #region Serialization

        /// <summary>
        /// Maps element names stored in files to types, so the names are part of the file format.
        /// Some differ from the class name: "SelectObjectEvent" reads as UserActionItem and
        /// "BackupDataSource" as BackupDatabaseSource. Called at the start of both Serialize and
        /// Deserialize.
        /// </summary>
        private static void AddTypes(ISerializeFormatter formatter)
        {
            formatter.AddType("DataSource", typeof(DataSource));
            formatter.AddType("LiveDatabaseSource", typeof(LiveDatabaseSource));
            formatter.AddType("SnapshotSource", typeof(SnapshotSource));
            formatter.AddType("FolderDataSource", typeof(FolderDataSource));
            formatter.AddType("BackupDataSource", typeof(BackupDatabaseSource));
            formatter.AddType("SourceControlDataSource", typeof(SourceControlDataSource));
            formatter.AddType("SelectObjectEvent", typeof(UserActionItem));
            formatter.AddType("ArrayList", typeof(ArrayList));
            formatter.AddType("Hashtable", typeof(Hashtable));
            formatter.AddType("SynchronizationDirection", typeof(SynchronizationDirection));
            formatter.AddType("ObjectType", typeof(ObjectType));
            formatter.AddType("DifferenceFilter", typeof(DifferenceFilter));
            formatter.AddType("SelectedSyncObjects", typeof(SelectedSyncObjects));
            formatter.AddType("SelectTableEvent", typeof(SelectTableEvent));
            formatter.AddType("SC_DeploymentOptions", typeof(SC_DeploymentOptions));
        }


        /// <summary>
        /// File version written by SaveToDisk. DeserializeUberProject reads string options from 2
        /// on and SC_DeploymentOptions from 3 on, and it warns when a file carries a higher number.
        /// </summary>
        public int Version
        {
            get
            {
                return 3;
            }
        }

        /// <summary>
        /// Each key written here must match a read in DeserializeUberProject. Enums go out as ints,
        /// and SessionSettings goes out as an int widened to long, which is read back with
        /// ReadInt64. Schema options are written as text through Options.ToString, the form parsed
        /// by Options.FromString for version 2 and later.
        /// </summary>
        public void Serialize(ISerializeFormatter formatter)
        {
            AddTypes(formatter);

            // Object values are written with their runtime type and version, so a source of any
            // registered kind can be read back.
            formatter.Write("DataSource1", m_DataSource1.GetType(), DataSource1, m_DataSource1.Version);
            formatter.Write("DataSource2", m_DataSource2.GetType(), DataSource2, m_DataSource2.Version);
            formatter.Write("LastCompared", m_LastCompared);
            formatter.Write("Options", m_SCOptions.ToString());
            formatter.Write("InRecycleBin", m_InRecycleBin);
            formatter.Write("Direction", (int)m_Direction);
            formatter.Write("ProjectFilter", this.Filter.GetType(), this.Filter, this.Filter.Version);
            formatter.Write("ProjectFilterName", m_FilterName);
            formatter.Write("UserNote", m_UserNote);
            formatter.Write("SelectedSyncObjects", m_SelectedSyncObjects.GetType(), m_SelectedSyncObjects, m_SelectedSyncObjects.Version);
            formatter.Write("SCGroupingStyle", (int) m_SCGroupingStyle);

            formatter.Write("SQLOptions", (int)m_DCOptions.SqlOptions);
            formatter.Write("MappingOptions", (int)m_DCOptions.MappingOptions);
            formatter.Write("ComparisonOptions", (int)m_DCOptions.ComparisonOptions);
            // Written as an ArrayList copy, matching the ReadList call on load.
            formatter.Write("TableActions", new ArrayList(m_SelectTableActions));
            formatter.Write("SessionSettings", (long) (int) m_SessionSettings);
            formatter.Write("DCGroupingStyle", (int) m_DCGroupingStyle);
            formatter.Write("SC_DeploymentOptions", m_SCDeploymentOptions.GetType(), m_SCDeploymentOptions, m_SCDeploymentOptions.Version);


            // Clearing the snapshot first means the clone carries no snapshot of its own, because
            // DoClone copies m_OriginalProject recursively. The new snapshot records what was just
            // written, and IsNewProject becomes false.
            m_OriginalProject = null;
            m_OriginalProject = DoClone(this);
            IsNewProject      = false;
        }

        /// <summary>
        /// Decides how much work the edits since the snapshot need, checking from the strongest
        /// effect down. No changes gives None, anything touching sources or data matching gives
        /// Recompare, and script-only options give SyncOnly. Changes limited to fields this getter
        /// never inspects, such as the filter, user note or grouping styles, fall through to None
        /// even though Dirty is set.
        /// </summary>
        public ProjectChangesEffect ChangesEffect
        {
            get
            {

                if (!Dirty)
                    return ProjectChangesEffect.None;


                // Without a snapshot there is nothing to compare against, so any dirty state is
                // treated as needing a recompare.
                if (m_OriginalProject == null)
                {
                    return ProjectChangesEffect.Recompare;
                }

                // A change of source kind, for example live database to backup, always needs a
                // recompare. Checking the types first also makes the casts below safe, since the
                // snapshot source then has the same type.
                if (m_DataSource1.GetType() != m_OriginalProject.m_DataSource1.GetType()
                    || m_DataSource2.GetType() != m_OriginalProject.m_DataSource2.GetType())
                {
                    return ProjectChangesEffect.Recompare;
                }

                // Live databases use IsDifferentSourceChangeEffect and other sources use
                // IsDifferentSource; a true result from either means a recompare.
                if (m_DataSource1 is LiveDatabaseSource)
                {
                    if (((LiveDatabaseSource)m_DataSource1).IsDifferentSourceChangeEffect((LiveDatabaseSource)m_OriginalProject.m_DataSource1))
                    {
                        return ProjectChangesEffect.Recompare;
                    }
                }
                else
                {
                    if (m_DataSource1.IsDifferentSource(m_OriginalProject.m_DataSource1))
                    {
                        return ProjectChangesEffect.Recompare;
                    }
                }

                if(m_DataSource2 is LiveDatabaseSource)
                {
                    if( ((LiveDatabaseSource)m_DataSource2).IsDifferentSourceChangeEffect((LiveDatabaseSource)m_OriginalProject.m_DataSource2))
                    {
                        return ProjectChangesEffect.Recompare;
                    }
                }
                else
                {
                    if (m_DataSource2.IsDifferentSource(m_OriginalProject.m_DataSource2))
                    {
                        return ProjectChangesEffect.Recompare;
                    }
                }

                // Comparison and mapping options, session settings and the table action list
                // affect what is compared and matched, so any difference here needs a recompare.
                if (m_DCOptions.ComparisonOptions != m_OriginalProject.m_DCOptions.ComparisonOptions ||
                     m_DCOptions.MappingOptions != m_OriginalProject.m_DCOptions.MappingOptions ||
                     m_SessionSettings != m_OriginalProject.m_SessionSettings ||
                     DifferentSelectTableActions(m_SelectTableActions, m_OriginalProject.m_SelectTableActions))
                {
                    return ProjectChangesEffect.Recompare;
                }

                // With everything above unchanged, a difference in SqlOptions alone needs only a
                // new sync.
                if(m_DCOptions.SqlOptions!= m_OriginalProject.m_DCOptions.SqlOptions)
                {
                    return ProjectChangesEffect.SyncOnly;
                }

                // Schema options are split. The listed flags cover use statement, encryption,
                // comment header, plumbing, DDL trigger handling and forced script generation, and
                // they are excluded in Except. Except runs in both orders, and a non-None result
                // from either means Recompare. If only excluded flags differ, the result is
                // SyncOnly.
                if( m_SCOptions != m_OriginalProject.m_SCOptions )
                {
                    Options changed1 = m_SCOptions.Except(
                                            m_OriginalProject.m_SCOptions,
                                            Options.AddDatabaseUseStatement,
                                            Options.AddWithEncryption,
                                            Options.DoNotOutputCommentHeader,
                                            Options.NoSQLPlumbing,
                                            Options.DisableAndReenableDdlTriggers,
                                            Options.DisableAndReenableDdlTriggers,
                                            Options.ForceSyncScriptGeneration);

                    if(changed1 != Options.None)
                        return ProjectChangesEffect.Recompare;

                    Options changed2 = m_OriginalProject.m_SCOptions.Except(
                                            m_SCOptions,
                                            Options.AddDatabaseUseStatement,
                                            Options.AddWithEncryption,
                                            Options.DoNotOutputCommentHeader,
                                            Options.NoSQLPlumbing,
                                            Options.DisableAndReenableDdlTriggers,
                                            Options.DisableAndReenableDdlTriggers,
                                            Options.ForceSyncScriptGeneration);

                    if (changed2 != Options.None)
                        return ProjectChangesEffect.Recompare;

                    return ProjectChangesEffect.SyncOnly;
                }

                // Reached when Dirty is set but none of the values inspected above differ from the
                // snapshot.
                return ProjectChangesEffect.None;
            }
        }

        public enum ProjectChangesEffect
        {
            None,
            SyncOnly,
            Recompare
        }

        /// <summary>
        /// Registers the type names and then dispatches on m_DeserializationMode, passing the
        /// version id through unchanged. An unknown mode returns false.
        /// </summary>
        public bool Deserialize(int versionId, ISerializeFormatter formatter)
        {
            AddTypes(formatter);

            switch( m_DeserializationMode )
            {
                case UberProjectDeserializationMode.UberProject:
                    return DeserializeUberProject(versionId, formatter);
                case UberProjectDeserializationMode.SQLCompare:
                    return DeserializeOldSQLCompareProject(versionId, formatter);
                case UberProjectDeserializationMode.SQLDataCompare:
                    return DeserializeOldSQLDataCompareProject(versionId, formatter);
                default:
                    return false;
            }
        }

        public enum UberProjectDeserializationMode
        {
            UberProject,
            SQLCompare,
            SQLDataCompare
        }

        /// <summary>
        /// Any version from 1 up is read. A newer file logs a warning and records a problem, but it
        /// is still read with this version's keys, so settings it added are ignored. Example:
        /// versionId 4 warns, then reads string options and SC_DeploymentOptions exactly as for 3.
        /// Version 0 or below returns false and leaves every field as it was.
        /// </summary>
        private bool DeserializeUberProject(int versionId, ISerializeFormatter formatter)
        {
            bool returnVal  = false;

            if (versionId > Version )
            {
                UIProject.UIProject.Logging.Project.LogWarning("You are trying to open a later project version.  Some newer settings may not be loaded correctly. Version Id: " + versionId);
                m_ProblemsLoadingProject.Add("You are trying to open a later project version.  Some newer settings may not be loaded correctly. ");
            }


            if (versionId >= 1)
            {
                AddTypes(formatter);
                m_DataSource1     =  formatter.ReadObject("DataSource1") as IDataSource;
                m_DataSource2     =  formatter.ReadObject("DataSource2") as IDataSource;

                m_LastCompared    = formatter.ReadDateTime("LastCompared");

                // Prior to project version 2 the SQLCompare options were stored as an unsigned int64
                // In project version 2 onwards, these options are stored as a string in the form of
                // a comma separated lists of the option flags.
                if (versionId >= 2)
                {
                    try
                    {
                        // An unknown flag name makes FromString throw UnknownOptionException. The
                        // whole set then falls back to Options.Default, and the message goes to
                        // the log and to ProblemsLoadingProject.
                        m_SCOptions   = Options.FromString(formatter.ReadString("Options"));
                    }
                    catch (UnknownOptionException ex)
                    {
                        string message = "The project contains an unrecognised option, using ZalriLio defaults instead. " + ex.Message;
                        UIProject.UIProject.Logging.Project.LogWarning(ex, message);
                        m_ProblemsLoadingProject.Add(message);
                        m_SCOptions = Options.Default;
                    }
                }
                else
                {
                    // Version 1 files hold the options as an int64 bit set, converted by
                    // FromOldOptionsLong.
                    m_SCOptions = Options.FromOldOptionsLong(formatter.ReadInt64("Options"));
                }

                m_InRecycleBin    = formatter.ReadBool("InRecycleBin");
                m_Direction       = (SynchronizationDirection)formatter.ReadInt("Direction");
                // The as-cast turns a missing or different object into null, which is replaced
                // below by new DifferenceFilter(true). Assigning through the property keeps the
                // FilterChanged subscription on the current filter.
                this.Filter       = formatter.ReadObject("ProjectFilter") as DifferenceFilter;
                m_FilterName      = formatter.ReadString("ProjectFilterName", true) ?? "UnnamedFilter";

                if( this.Filter == null )
                    this.Filter   = new DifferenceFilter(true);

                m_UserNote        = formatter.ReadString("UserNote", true);

                // Falls back to an empty selection when the entry is absent; the back-reference to
                // this project is set in both cases.
                m_SelectedSyncObjects = formatter.ReadObject("SelectedSyncObjects") as SelectedSyncObjects ?? new SelectedSyncObjects();
                m_SelectedSyncObjects.Project = this;
                m_SCGroupingStyle = (GroupingStyle) formatter.ReadInt("SCGroupingStyle");

                m_DCGroupingStyle = (DataCompareGroupingStyle) formatter.ReadInt("DCGroupingStyle");

                // Serialize stored this as a long; it is narrowed to int before the enum cast.
                m_SessionSettings = (SessionSettings) (int) formatter.ReadInt64("SessionSettings");

                m_DCOptions.SqlOptions         = (SqlOptions)formatter.ReadInt("SQLOptions");
                m_DCOptions.MappingOptions     = (MappingOptions)formatter.ReadInt("MappingOptions");
                m_DCOptions.ComparisonOptions  = (ComparisonOptions)formatter.ReadInt("ComparisonOptions");

                // Actions are replayed through AddAction onto a fresh list rather than copied.
                // Each element is cast to SelectTableEvent, so an element of another type throws
                // InvalidCastException.
                ArrayList actions   = formatter.ReadList("TableActions") as ArrayList;
                m_SelectTableActions= new List<SelectTableEvent>();
                if (actions != null)
                {
                    foreach (SelectTableEvent e in actions)
                    {
                        AddAction(e);
                    }
                }

                // Read as optional; LoadFromDisk uses it to decide whether to keep the file name.
                m_NewProject        = formatter.ReadBool("NewProject", true);

                // Deployment options exist only from version 3, and older files get defaults. The
                // back-reference is set either way.
                if (versionId >=3)
                {
                    m_SCDeploymentOptions = (SC_DeploymentOptions)formatter.ReadObject("SC_DeploymentOptions");
                }
                else
                {
                    m_SCDeploymentOptions = new SC_DeploymentOptions();
                }
                m_SCDeploymentOptions.Project = this;

                // ensure that 'clone' has latest settings
                m_OriginalProject   = DoClone(this);
                IsNewProject        = false;

                // Cleared last, which discards whatever the property setters and AddAction set
                // while loading.
                Dirty               = false;

                returnVal           = true;
            }

            return returnVal;
        }

        /// <summary>
        /// Handler for FilterChanged: edits inside the current filter re-run the snapshot
        /// comparison in SetDirty.
        /// </summary>
        private void m_Filter_FilterChanged(object sender, EventArgs e)
        {
            SetDirty();
        }

        public string Name
        {
            get { 
                // Returns only the file part of the path, so a FileName of "dir\\a.xml" gives
                // "a.xml"; an empty FileName gives "New Project".
                if (m_FileName.Length != 0)
                {
                    return Path.GetFileName(m_FileName);
                } else {
                    return "New Project";
                }
            }
        }

        public string FileName
        {
            get { return m_FileName; }
            // Plain assignment; changing the file name does not mark the project dirty.
            set { m_FileName = value; }
        }

        /// <summary>
        /// Reads SQL Data Compare project files of versions 4 and 9 only. Any other version returns
        /// false and sets nothing.
        /// </summary>
        private bool DeserializeOldSQLDataCompareProject(int versionId, ISerializeFormatter formatter)
        {
            bool returnVal = false;

            if (versionId == 9 || versionId == 4)
            {
                m_DataSource1  = formatter.ReadObject("DataSource1") as IDataSource;
                m_DataSource2  = formatter.ReadObject("DataSource2") as IDataSource;
                m_LastCompared = formatter.ReadDateTime("LastCompared");
                m_Direction=(SynchronizationDirection)formatter.ReadInt("Direction");
                m_UserNote    = formatter.ReadString("UserNote", true);

                // Version 9 stored a grouping style; version 4 gets Comparison.
                if (versionId >= 9)
                {
                    m_DCGroupingStyle = (DataCompareGroupingStyle)formatter.ReadInt("GroupingStyle");
                }
                else
                {
                    m_DCGroupingStyle = DataCompareGroupingStyle.Comparison;
                }

                m_SessionSettings  = (SessionSettings) (int) formatter.ReadInt64("SessionSettings");

                m_DCOptions.SqlOptions = (SqlOptions)formatter.ReadInt("SQLOptions");
                m_DCOptions.MappingOptions = (MappingOptions)formatter.ReadInt("MappingOptions");
                m_DCOptions.ComparisonOptions = (ComparisonOptions)formatter.ReadInt("ComparisonOptions");

                // Each of these three bits is inverted on load: a set bit is cleared and a clear
                // bit is set, other bits untouched. Example: a MappingOptions value of 1 becomes
                // 0, and 0 becomes 1.
                if ((m_DCOptions.MappingOptions & (MappingOptions)MappingOption_IgnoreCase) == (MappingOptions)MappingOption_IgnoreCase)
                {
                    m_DCOptions.MappingOptions &= ~(MappingOptions)MappingOption_IgnoreCase;
                }
                else
                {
                    m_DCOptions.MappingOptions |= (MappingOptions)MappingOption_IgnoreCase;
                }

                if (((m_DCOptions.SqlOptions & SqlOptions.DontOutputComments) == SqlOptions.DontOutputComments))
                {
                    m_DCOptions.SqlOptions &= ~SqlOptions.DontOutputComments;
                }
                else
                {
                    m_DCOptions.SqlOptions |= SqlOptions.DontOutputComments;
                }

                if (((m_DCOptions.SqlOptions & SqlOptions.DontUseTransactions) == SqlOptions.DontUseTransactions))
                {
                    m_DCOptions.SqlOptions &= ~SqlOptions.DontUseTransactions;
                }
                else
                {
                    m_DCOptions.SqlOptions |= SqlOptions.DontUseTransactions;
                }



                // Same replay through AddAction as in the current format.
                ArrayList actions = formatter.ReadList("TableActions") as ArrayList;
                m_SelectTableActions = new List<SelectTableEvent>();
                if (actions != null)
                {
                    foreach (SelectTableEvent e in actions)
                    {
                        AddAction(e);
                    }
                }

                // Snapshot, new-project flag and clean state are set last, as in
                // DeserializeUberProject.
                m_OriginalProject = DoClone(this);
                IsNewProject      = false;
                Dirty             = false;

                returnVal         = true;
            }

            return returnVal;
        }

        /// <summary>
        /// Reads SQL Compare project files of versions 5, 7, 8 and 9 only. Fields this format
        /// lacks, session settings and data compare grouping, get fixed defaults at the end.
        /// </summary>
        private bool DeserializeOldSQLCompareProject(int versionId, ISerializeFormatter formatter)
        {
            bool returnVal = false;

            if (versionId == 5 || versionId == 7 || versionId == 8 || versionId == 9)
            {
                m_DataSource1    = formatter.ReadObject("DataSource1") as IDataSource;
                m_DataSource2    = formatter.ReadObject("DataSource2") as IDataSource;
                m_LastCompared   = formatter.ReadDateTime("LastCompared");
                // This format always holds the options as an int64 bit set.
                m_SCOptions      = Options.FromOldOptionsLong(formatter.ReadInt64("Options"));
                m_InRecycleBin   = formatter.ReadBool("InRecycleBin");
                m_Direction      = (SynchronizationDirection) formatter.ReadInt("Direction");
                // Version 8 and later store a DifferenceFilter object, and earlier versions a list
                // of object types to include.
                if (versionId >= 8)
                {
                    this.Filter      = formatter.ReadObject("ProjectFilter") as DifferenceFilter;
                    m_FilterName     = formatter.ReadString("ProjectFilterName", true) ?? "UnnamedFilter";
                    if (this.Filter == null)
                        this.Filter  = new DifferenceFilter(true);
                }
                else
                {


                    // contruct filter to match old filter arrayList
                    ArrayList filterTypes = formatter.ReadList("Filters") as ArrayList;
                    m_FilterName = "UnnamedFilter";
                    if (filterTypes != null)
                    {
                        // Starts from DifferenceFilter(false) and includes each listed type.
                        // Entries that are not ObjectType are skipped, and a type that
                        // SetObjectTypeInclude rejects with ArgumentException is logged and
                        // skipped without failing the load. With no list, DifferenceFilter(true)
                        // is used.
                        this.Filter = new DifferenceFilter(false);
                        foreach (object o in filterTypes)
                        {
                            if (o is ObjectType)
                            {
                                //include
                                try
                                {
                                    this.Filter.SetObjectTypeInclude((ObjectType)o);
                                }
                                catch ( ArgumentException e)
                                {
                                    UIProject.UIProject.Logging.Project.LogWarning(e, "Error loading filter argument. " + e.Message);
                                }
                            }
                        }
                    }
                    else
                    {
                        this.Filter = new DifferenceFilter(true);
                    }

                }

                m_UserNote       = formatter.ReadString("UserNote", true);

                // Version 9 stores the selection object. Earlier files hold user actions, which
                // SelectedObjectsFromUserActions converts; when that list is missing, an empty
                // selection is used.
                if (versionId >= 9)
                {
                    m_SelectedSyncObjects = formatter.ReadObject("SelectedSyncObjects") as SelectedSyncObjects ?? new SelectedSyncObjects();
                    m_SelectedSyncObjects.Project = this;
                    m_SCGroupingStyle = (GroupingStyle) formatter.ReadInt("GroupingStyle");
                }
                else
                {
                    object selectedObjects = formatter.ReadList("ObjectSelectionUserActions");
                    if (selectedObjects is ArrayList)
                    {
                        m_SelectedSyncObjects = SelectedSyncObjects.SelectedObjectsFromUserActions((selectedObjects as ArrayList), this);
                    }
                    else
                        m_SelectedSyncObjects = new SelectedSyncObjects{ Project = this };
                    m_SCGroupingStyle     = GroupingStyle.Comparison;
                }

                // Only MapOwners and UnmapOwners items become table events, and other actions are
                // dropped. They are added straight to the list, not through AddAction, and each
                // element is cast to UserActionItem.
                ArrayList actions = formatter.ReadList("OwnerMappingUserActions") as ArrayList;
                if (actions != null)
                {
                    foreach (UserActionItem item in actions)
                    {
                        switch (item.Action)
                        {
                            case UserAction.MapOwners:
                                m_SelectTableActions.Add(new SelectTableEvent(SelectTableEventAction.MapOwners, item.Data));
                                break;
                            case UserAction.UnmapOwners:
                                m_SelectTableActions.Add(new SelectTableEvent(SelectTableEventAction.UnmapOwners, item.Data));
                                break;
                        }
                    }
                }
                // The old format has no session settings or data compare grouping, so these get
                // zero and Comparison.
                m_SessionSettings = (SessionSettings) 0;
                m_DCGroupingStyle = DataCompareGroupingStyle.Comparison;



                m_OriginalProject = DoClone(this);
                IsNewProject      = false;
                Dirty             = false;

                returnVal         = true;
            }

            return returnVal;
        }
        #endregion

        #region Loading

        /// <summary>
        /// Tries one root type name and, for the listed exceptions, returns null and reports the
        /// exception through rethrowException instead of throwing. fileError is set only for
        /// file-system failures: not found, missing directory, IO and access denied. Parse and
        /// format errors leave it false, and exceptions of other types propagate.
        /// </summary>
        private static Project TryDeserialization(ISerializeFormatter serialization, string fileName, string typeName, out bool fileError, out Exception rethrowException)
        {
            fileError = false;
            rethrowException = null;
            try
            {
                // Try loading the specified file.
                return ((Project)serialization.DeserializeRootObject(fileName, ROOT_NAME, typeName));
            }
            catch (FileNotFoundException ex)
            {
                fileError = true;
                rethrowException = ex;
            }
            catch (DirectoryNotFoundException ex)
            {
                fileError = true;
                rethrowException = ex;
            }
            catch (IOException ex)
            {
                fileError = true;
                rethrowException = ex;
            }
            catch (UnauthorizedAccessException ex)
            {
                fileError = true;
                rethrowException = ex;
            }
            catch (InvalidOperationException ex)
            {
                rethrowException = ex;
            }
            catch (XmlException ex)
            {
                rethrowException = ex;
            }
            catch (SerializationInvalidVersionException ex)
            {
                rethrowException = ex;
            }
            catch (SerializationException ex)
            {
                rethrowException = ex;
            }
            return null;
        }

        /// <summary>
        /// Registers all three root type names and tries them in order: current, old SQL Compare,
        /// old SQL Data Compare. A file-system error from any attempt is rethrown at once, while a
        /// parse or format error moves on to the next name. If all three give null, the last
        /// captured exception is thrown, or SerializationException when none was captured.
        /// </summary>
        public static Project LoadFromDisk(string fileName)
        {
            XMLSerializeFormatter serialization = new XMLSerializeFormatter();
            serialization.AddType(TYPE_NAME, typeof(Project));
            serialization.AddType(OLD_SQL_COMPARE_TYPE_NAME, typeof(UberProjectOldSqlCompare));
            serialization.AddType(OLD_SQL_DATA_COMPARE_TYPE_NAME, typeof(UberProjectOldDataCompare));

            Exception rethrowExceptionToUser;
            bool fileError;

            Project project = TryDeserialization(serialization, fileName, TYPE_NAME, out fileError, out rethrowExceptionToUser);

            if (project == null)
            {
                if (fileError)
                {
                    throw rethrowExceptionToUser;
                }
                project = TryDeserialization(serialization, fileName, OLD_SQL_COMPARE_TYPE_NAME, out fileError, out rethrowExceptionToUser);
            }
            if (project == null)
            {
                if (fileError)
                {
                    throw rethrowExceptionToUser;
                }
                project = TryDeserialization(serialization, fileName, OLD_SQL_DATA_COMPARE_TYPE_NAME, out fileError, out rethrowExceptionToUser);
            }
            if (project == null)
            {
                if (rethrowExceptionToUser != null)
                {
                    // This should no longer happen, but in case the deserializers were not correct.
                    throw rethrowExceptionToUser;
                }
                // If we get to here this means we got did not find a valid root with a valid type name.
                // This is not expected since we file errors will be thrown above.
                // It is also possible that the xml file is completely valid xml outside of the root object and perhaps is a valid xml file
                // but is not meant to represent an UberProject/Project.
                throw new SerializationException();
            }

            // FileName is kept only when the file's NewProject entry was false.
            if (!project.m_NewProject)
            {
                project.FileName = fileName;
            }


            // The file's last write time becomes LastModified; if reading it fails for any reason,
            // the current time is used.
            try
            {
                project.LastModified = new FileInfo(fileName).LastWriteTime;
            }
            catch (Exception)
            {
                project.LastModified = DateTime.Now;
            }
            return project;
        }

        /// <summary>
        /// Setting an equal filter does nothing. Otherwise the FilterChanged handler moves from the
        /// old filter to the new one. The first assignment, made while m_Filter is null, skips
        /// SetDirty, and later ones call it.
        /// </summary>
        public DifferenceFilter Filter
        {
            get
            {
                return m_Filter;
            }
            set
            {
                if (m_Filter == null || !m_Filter.Equals(value))
                {
                    bool dirty = m_Filter == null;
                    if (m_Filter != null)
                    {
                        m_Filter.FilterChanged -= m_Filter_FilterChanged;
                    }
                    m_Filter = value;
                    if (m_Filter != null)
                    {
                        m_Filter.FilterChanged += m_Filter_FilterChanged;
                    }
                    if (!dirty)
                        SetDirty();
                }
            }
        }

        /// <summary>
        /// Is the project 'new' (i.e. not yet saved down)
        /// </summary>
        public bool IsNewProject { get; private set; }


        public void SetProjectAsOld()
        {
            // Clears IsNewProject without saving or touching the snapshot.
            IsNewProject = false;
        }

        #endregion Loading
        #region Saving

        /// <summary>
        /// Used by GUI to save the project down. Not for use by external Engine users.
        /// </summary>
        /// <remarks>
        /// Attempting to save a Project (a.k.a UberProject), of the same name as a Project/UberProject open will result in save failing.
        /// Therefore be sure to release your 'ref' to this Project before calling.
        /// </remarks>
        /// <param name="fileName"></param>
        public void SaveToDisk(string fileName)
        {
            // FileName is updated before writing, so it holds the new name even if the write
            // throws. The mirror is closed with Close(false) in the finally block whatever
            // happens, and SetClean runs only when no exception escapes. The resolver writes the
            // older project subclasses under TYPE_NAME.
            using (MirrorFile mirror = new MirrorFile(fileName, Encoding.Unicode))
            {
                try
                {
                    m_FileName = fileName;

                    XMLSerializeFormatter serialization = new XMLSerializeFormatter();
                    serialization.AddType(TYPE_NAME, typeof(Project));
                    serialization.Resolver += new ResolutionEventHandler(serialization_Resolver);

                    serialization.SerializeRootObject(mirror.Open(), ROOT_NAME, this, Version);
                }
                finally
                {
                    mirror.Close(false);
                }
            }
            SetClean();
        }

        /// <summary>
        /// Answers type name lookups during serialization. The two older project types get
        /// TYPE_NAME and are marked handled; other types are left to the formatter.
        /// </summary>
        private static void serialization_Resolver(object sender, ResolutionEventHandlerArgs eventArgs)
        {
            if (eventArgs.Type == typeof(UberProjectOldDataCompare) || eventArgs.Type == typeof(UberProjectOldSqlCompare))
            {
                eventArgs.Name = TYPE_NAME;
                eventArgs.HasBeenHandled = true;
            }
        }

        #endregion Saving

        #region Logic


        /// <summary>
        /// Indicates whether the project has unsaved changes or now.
        /// </summary>
        public bool Dirty { get; private set; }

        /// <summary>
        /// The source that serves as the baseline database for the upcoming compare or sync operation.
        /// </summary>
        public IDataSource DataSource1
        {
            get
            {
                return m_DataSource1;
            }
            set
            {
                // Always calls SetDirty, even when the same source is assigned again; SetDirty
                // then decides from the snapshot.
                m_DataSource1 = value;
                SetDirty();
            }
        }

        /// <summary>
        /// The source that serves as the "to-be-updated" database for the upcoming compare or sync operation.
        /// </summary>
        public IDataSource DataSource2
        {
            get
            {
                return m_DataSource2;
            }
            set
            {
                // Same as DataSource1: always calls SetDirty, which decides from the snapshot.
                m_DataSource2 = value;
                SetDirty();
            }
        }
        #endregion
        /// <summary>
        /// Used by GUI to create a blank Project. Not for use by external Engine users.
        /// </summary>
        public static Project CreateNew()
        {
            // Same as the public constructor: a blank snapshot is built and IsNewProject is true.
            return new Project();
        }

        /// <summary>
        /// Create a string representation of this Project. Of particular interest is the computing of the 'NameForDisplay' used in GUI. 
        /// </summary>
        public override string ToString()
        {
            // An empty FileName gives "New project". Otherwise the text is "server.database v
            // server.database" built from both sources. " last run " and LastCompared are appended
            // when LastModified differs from default(DateTime).
            return
                m_FileName.Length == 0 ?
                "New project"
                :
                (m_LastModified != s_ZeroTime)
                    ? m_DataSource1.ServerName + "." + m_DataSource1.DatabaseName + " v "
                    + m_DataSource2.ServerName + "." + m_DataSource2.DatabaseName + " last run " + m_LastCompared
                    : m_DataSource1.ServerName + "." + m_DataSource1.DatabaseName + " v "
                    + m_DataSource2.ServerName + "." + m_DataSource2.DatabaseName;
        }

        #region Properties

        /// <summary>
        /// Date/time Project was last (attempted) comparison.
        /// </summary>
        public DateTime LastCompared
        {
            get { return m_LastCompared; }
            set { m_LastCompared = value; }
        }

        /// <summary>
        /// Date/time the .sqlcomparisontoolsproject file was last modified. 
        /// </summary>
        public DateTime LastModified
        {
            get { return m_LastModified; }
            set { m_LastModified = value; }
        }

        /// <summary>
        /// default(DateTime), set in the static constructor and used as the unset marker in
        /// ToString.
        /// </summary>
        private static readonly DateTime s_ZeroTime;

        public Options ComparisonOptions
        {
            get { return m_SCOptions; }
            set
            {
                // SetDirty runs only when the new flag set differs from the current one.
                if (value!=m_SCOptions)
                {
                    m_SCOptions = value;
                    SetDirty();
                }
            }
        }

        public SC_DeploymentOptions SCDeploymentOptions
        {
            get { return m_SCDeploymentOptions; }
            set
            {
                // Plain assignment without SetDirty. The Project back-reference is not set here;
                // DoClone and the readers set it themselves.
                m_SCDeploymentOptions=value;
            }
        }

        public IServerFactory ServerFactory
        {
            get
            {
                return m_ServerFactory;
            }
        }

        public bool UseMigrationsV2
        {
            // True when the UseMigrationsV2 flag is set in the schema options.
            get { return m_SCOptions.AreAnyEnabled(Options.UseMigrationsV2); }
        }

        /// <summary>
        /// Bypasses the flags in the ComparisonOptions that control the use of
        /// migration scripts. This exists for backwards compatibility with project files
        /// </summary>
        public bool UseMigrations
        {
            // Inverted view of IgnoreMigrationScripts: true when that flag is off, and setting
            // true clears it. The setter writes the field directly, without SetDirty.
            get { return !m_SCOptions.AreAnyEnabled(Options.IgnoreMigrationScripts); }
            set { m_SCOptions = m_SCOptions.SetOptions(Options.IgnoreMigrationScripts, !value); }
        }

        /// <summary>
        /// How the SQLCompare compare results should be grouped.
        /// </summary>
        public GroupingStyle SCGroupingStyle
        {
            get { return m_SCGroupingStyle; }
            set
            {
                // Only a real change reaches SetDirty.
                if (value != m_SCGroupingStyle)
                {
                    m_SCGroupingStyle = value;
                    SetDirty();
                }
            }
        }

        /// <summary>
        /// What direction are we synchronizing/data compairing in.
        /// </summary>
        public SynchronizationDirection Direction
        {
            get { return m_Direction; }
            set
            {
                // Only a real change reaches SetDirty, so ChangeSynchronizationDirection always
                // triggers it.
                if(value!=m_Direction)
                {
                    m_Direction = value;
                    SetDirty();
                }
            }
        }

        /// <summary>
        /// Flip the source and the target
        /// </summary>
        public void ChangeSynchronizationDirection()
        {

            // From1To2 becomes From2To1, and every other value becomes From1To2. The change goes
            // through the Direction setter, so dirty tracking applies.
            Direction = (Direction == SynchronizationDirection.From1To2) ? SynchronizationDirection.From2To1 : SynchronizationDirection.From1To2;
        }

        /// <summary>
        /// User's notes attached to this project.
        /// </summary>
        public string UserNote
        {
            get { return m_UserNote; }
            set
            {
                // Strings compare by value, so assigning an equal note does nothing.
                if(value!=m_UserNote)
                {
                    m_UserNote = value;
                    SetDirty();
                }
            }
        }

        /// <summary>
        /// Name of the filter this project uses. 
        /// </summary>
        public string FilterName
        {
            get { return m_FilterName; }
            set
            {
                // Strings compare by value, so assigning an equal name does nothing; a null name
                // is allowed.
                if (m_FilterName != value)
                {
                    m_FilterName = value;
                    SetDirty();
                }
            }
        }

        /// <summary>
        /// If DataSource1 is a live database then this method will return it, otherwise it will return null.
        /// </summary>
        public LiveDatabaseSource Source1AsLiveDB
        {
            get { return m_DataSource1 as LiveDatabaseSource; }
        }

        /// <summary>
        /// If DataSource2 is a live database then this method will return it, otherwise it will return null.
        /// </summary>
        public LiveDatabaseSource Source2AsLiveDB
        {
            get { return m_DataSource2 as LiveDatabaseSource; }
        }

        public IEnumerable<string> ProblemsLoadingProject
        {
            // Returns the underlying list typed as IEnumerable; it holds every message added since
            // construction.
            get { return m_ProblemsLoadingProject; }
        }

        /// <summary>
        /// The setter always calls SetDirty and does not set the Project back-reference on the new
        /// selection.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public SelectedSyncObjects SelectedSyncObjects { get { return m_SelectedSyncObjects; } set { m_SelectedSyncObjects = value; SetDirty(); } }

        #region For GUI Internals Only

        /// <summary>
        /// Clears the 'Dirty' flag and tells listeners the project now free from unsaved changes.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void SetClean()
        {
            // Raises the event only when Dirty was set. The snapshot is not refreshed here.
            if (Dirty)
            {
                Dirty = false;

                if( ProjectDirtyStateChanged != null )
                    ProjectDirtyStateChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Tells listeners the project now has unsaved changes.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void SetDirty()
        {
            // Compares the whole project with the snapshot through Equals, so reverting an edit
            // makes the project clean again. Example: changing UserNote from "a" to "b" sets Dirty
            // and raises the event, and setting it back to "a" clears Dirty and raises it again.
            // With a null snapshot, Equals is false and the project ends up dirty.
            if(!Equals(m_OriginalProject))
            {
                if(!Dirty)
                {
                    Dirty = true;

                    if(ProjectDirtyStateChanged!=null)
                        ProjectDirtyStateChanged(this, EventArgs.Empty);
                }
            }
            else
            {
                if(Dirty)
                {
                    Dirty = false;

                    if( ProjectDirtyStateChanged != null )
                        ProjectDirtyStateChanged(this, EventArgs.Empty);
                }
            }

        }

        /// <summary>
        /// Data Compare grouping style.
        /// </summary>
        public DataCompareGroupingStyle DCGroupingStyle
        {
            get { return m_DCGroupingStyle; }
            set
            {
                // Only a real change reaches SetDirty.
                if (value != m_DCGroupingStyle)
                {
                    m_DCGroupingStyle = value;
                    SetDirty();
                }
            }
        }

        public EngineDataCompareOptions DCOptions
        {
            get { return m_DCOptions; }
            set
            {
                // Null is ignored. A new instance is taken only when one of its three option
                // values differs from the current one; an instance with the same values is not
                // adopted, so later changes made through it do not reach this project. When it is
                // taken, the change handler moves across and SetDirty runs.
                if (value==null)
                    return;
                if(value.ComparisonOptions != m_DCOptions.ComparisonOptions
                    || value.MappingOptions != m_DCOptions.MappingOptions
                    || value.SqlOptions != m_DCOptions.SqlOptions)
                {
                    if (m_DCOptions != null)
                    {
                        m_DCOptions.OptionChanged -= m_DCOptionsChanged;
                    }
                    m_DCOptions = value;
                    if (m_DCOptions != null)
                    {
                        m_DCOptions.OptionChanged += m_DCOptionsChanged;
                    }
                    SetDirty();
                }
            }
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        public List<SelectTableEvent> SelectTableActions
        {
            get { return m_SelectTableActions; }
            set
            {
                // Replaces the list only when DifferentSelectTableActions finds a difference. For
                // a null value that check returns false, so null is never stored here.
                if (DifferentSelectTableActions(m_SelectTableActions, value))
                {
                    m_SelectTableActions = value;
                    SetDirty();
                }
            }
        }

        /// <summary>
        /// Lists differ when the counts differ or any position holds unequal events, so the same
        /// events in another order count as different. A null first list always counts as
        /// different, and a null second list with a non-null first counts as equal.
        /// </summary>
        private static bool DifferentSelectTableActions(IList<SelectTableEvent> ownerMappingItems1, IList<SelectTableEvent> ownerMappingItems2)
        {
            if (ownerMappingItems1 == null)
            {
                return true; // SelectTableActions1 should not be null
            }
            if (ownerMappingItems2 == null)
            {
                return false;
            }
            if (ownerMappingItems1.Count != ownerMappingItems2.Count)
            {
                return true;
            }
            for (int i = 0; i < ownerMappingItems1.Count; i++)
            {
                SelectTableEvent a = ownerMappingItems1[i];
                SelectTableEvent b = ownerMappingItems2[i];
                if (!a.Equals(b))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Miscellaneous data compare related properties and flags.
        /// </summary>
        public SessionSettings SessionSettings
        {
            get { return m_SessionSettings; }

            set
            {
                // Only a real change reaches SetDirty.
                if(m_SessionSettings!=value)
                {
                    m_SessionSettings = value;
                    SetDirty();
                }
            }
        }

        /// <summary>
        /// Used by engine clients to set the initial starting 'clone' after importing a Project via ProjectLoader. Not for use by general client code.
        /// </summary>
        public Project OriginalProject
        {
            set
            {
                // Write-only. It replaces the snapshot used by SetDirty and ChangesEffect without
                // updating Dirty.
                m_OriginalProject = value;
            }
        }

        #endregion For GUI Internals Only

        /// <summary>
        /// Used by GUI to notify a decision to map an owner (drag and drop or actual sync). Not for use by external Engine users.
        /// </summary>
        /// <param name="e"></param>
        public void AddAction(SelectTableEvent e)
        {
            // The loaders call this for every stored action and reset Dirty afterwards.
            bool dirty = Dirty;
            // The result of DataCompareUserActions.AddAction can set Dirty but never clears it, and
            // the event is raised only on a change from clean to dirty.
            Dirty = DataCompareUserActions.AddAction(m_SelectTableActions, DCOptions, e) || dirty;
            if (!dirty && Dirty && ProjectDirtyStateChanged!=null)
                ProjectDirtyStateChanged(this, EventArgs.Empty);
        }

        /// <summary>
        /// Used by GUI to clear all select table events. Not for use by external Engine users.
        /// </summary>
        public void ClearActions()
        {
            // Dirty becomes true if there was something to remove; clearing an empty list leaves
            // it as it was.
            Dirty = m_SelectTableActions.Count > 0 || Dirty;
            // The list is cleared in place. The snapshot holds its own list copy from
            // CreateCopyOfSelectTableActions, so it keeps the old entries and ChangesEffect sees
            // the difference.
            m_SelectTableActions.Clear();
        }

        /// <summary>
        /// Used by GUI to create a deep copy of a Project Not for use by external Engine users.
        /// </summary>
        /// <param name="project"></param>
        /// <returns></returns>
        public static Project DoClone(Project project)
        {
            // Starts from a fresh Project, so the copy has its own blank snapshot while the
            // setters below run. Their SetDirty calls compare against that blank one and have no
            // listeners yet, and Dirty is overwritten at the end with the source's value.
            Project returnVal = new Project();
            // Sources, filter, selection and deployment options are cloned. The selection and
            // deployment copies then get their back-reference pointed at the new project.
            returnVal.DataSource1 = project.DataSource1.Clone();
            returnVal.DataSource2 = project.DataSource2.Clone();
            returnVal.FileName = project.FileName;

            returnVal.ComparisonOptions = project.ComparisonOptions;
            returnVal.LastModified  = project.LastModified;
            returnVal.LastCompared  = project.LastCompared;
            returnVal.Direction     = project.Direction;

            returnVal.Filter        = project.Filter.Clone();
            returnVal.SelectedSyncObjects = project.SelectedSyncObjects.Clone();

            returnVal.SCDeploymentOptions = project.SCDeploymentOptions.Clone();

            returnVal.SelectedSyncObjects.Project = returnVal;
            returnVal.m_SCDeploymentOptions.Project = returnVal;

            returnVal.UserNote      = project.UserNote;
            returnVal.FilterName    = project.FilterName;

            returnVal.IsNewProject  = project.IsNewProject;

            returnVal.m_DCGroupingStyle = project.m_DCGroupingStyle;

            // The cloned options are adopted only if they differ from the fresh project's
            // defaults, as the DCOptions setter decides. The handler is then added to whichever
            // instance the copy holds.
            returnVal.DCOptions = project.DCOptions.Clone();
            returnVal.DCOptions.OptionChanged += returnVal.m_DCOptionsChanged;

            // The copy is shallow: a separate list holding the same SelectTableEvent objects.
            returnVal.m_SelectTableActions = CreateCopyOfSelectTableActions(project.m_SelectTableActions);

            returnVal.m_SCGroupingStyle = project.m_SCGroupingStyle;

            returnVal.m_SessionSettings = project.m_SessionSettings;

            returnVal.m_NewProject      = project.m_NewProject;
            // The snapshot is copied recursively, so the copy gets its own clone of it. Serialize
            // nulls m_OriginalProject before cloning to keep this chain to one level.
            returnVal.m_OriginalProject = project.m_OriginalProject == null? null : DoClone(project.m_OriginalProject);

            returnVal.Dirty = project.Dirty;


            return returnVal;
        }

        /// <summary>
        /// Create a (non-deep) copy of a list of SelectTableEvents.
        /// </summary>
        /// <param name="list"></param>
        /// <returns></returns>
        public static List<SelectTableEvent> CreateCopyOfSelectTableActions(List<SelectTableEvent> list)
        {
            // New list with the same elements; a null list makes the List constructor throw
            // ArgumentNullException.
            return new List<SelectTableEvent>(list);
        }
        #endregion

        #region Overloaded Equals

        /// <summary>Overloaded Equals metbod</summary>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        /// <summary>
        /// Comparsion of relevant properties that affect server side (i.e. Recompare) mapping. Used by GUI to deterimine which sub-items should 
        /// be retained after a user has modified the source settings of this Project. 
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public bool MappingEquals(object obj)
        {
            // Compares only what affects matching: both sources, the CaseSensitiveObjectDefinition
            // flag, mapping options and direction. Projects that differ in other options still
            // count as equal here.
            if (!(obj is Project)) return false;

            Project b = (Project)obj;
            if (m_DataSource1.IsDifferentSource(b.m_DataSource1)) return false;
            if (m_DataSource2.IsDifferentSource(b.m_DataSource2)) return false;
            if (m_SCOptions.AreAllEnabled(Options.CaseSensitiveObjectDefinition) !=b.m_SCOptions.AreAllEnabled(Options.CaseSensitiveObjectDefinition)) return false;
            if (m_DCOptions.MappingOptions != b.m_DCOptions.MappingOptions) return false;
            if (m_Direction != b.m_Direction) return false;
            return true;
        }

        /// <summary>
        /// General purpose comparison method. 
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public override bool Equals(object obj)
        {
            // Covers the settings the user edits. FileName, LastCompared, LastModified,
            // InRecycleBin and the new-project flags are not compared, so changing only these
            // never makes SetDirty mark the project. The selection is compared with
            // LightweightEquals, and a non-Project argument, including null, gives false.
            if (!(obj is Project)) return false;
            Project b = (Project)obj;
            if (m_DataSource1.IsDifferentSource(b.m_DataSource1)) return false;
            if (m_DataSource2.IsDifferentSource(b.m_DataSource2)) return false;
            if (m_SCOptions != b.m_SCOptions) return false;
            if (m_DCOptions.ComparisonOptions != b.m_DCOptions.ComparisonOptions
                || m_DCOptions.MappingOptions != b.m_DCOptions.MappingOptions
                || m_DCOptions.SqlOptions != b.m_DCOptions.SqlOptions 
                || m_SessionSettings != b.m_SessionSettings
              ) return false;
            if (m_Direction != b.m_Direction) return false;
            if (!this.Filter.Equals(b.Filter)) return false;
            if (m_UserNote != b.m_UserNote) return false;
            if (m_SCGroupingStyle != b.m_SCGroupingStyle) return false;
            if (m_DCGroupingStyle != b.m_DCGroupingStyle) return false;
            if (!m_SelectedSyncObjects.LightweightEquals(b.m_SelectedSyncObjects)) return false;
            if (!m_SCDeploymentOptions.Equals(b.SCDeploymentOptions)) return false;
            if (DifferentSelectTableActions(m_SelectTableActions, b.m_SelectTableActions)) return false;
            return true;
        }

        #endregion

    }
}
