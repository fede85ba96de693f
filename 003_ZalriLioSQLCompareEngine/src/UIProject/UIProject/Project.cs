/*
 * Holds the settings of one comparison project and saves them to, or loads them from, an XML
 * project file. The settings are two data sources, schema and data comparison options, a
 * difference filter, selected objects, table actions and deployment options. LoadFromDisk tries
 * the current root type name and then two older ones, and Deserialize dispatches on
 * m_DeserializationMode to one of three readers that fill the same fields from each layout.
 * AddTypes registers the nested type names before nested objects are written or read. Problems met
 * while loading are collected in m_ProblemsLoadingProject rather than thrown, and
 * SelectedSyncObjects keeps a back-reference to its project that the constructor, the readers and
 * DoClone set.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Text;
using System.Xml;
using ZalriLio.Legacy.Serialization;
using ZalriLio.SQLCompare.Engine.Filter;
using ZalriLio.SQLCompare.Engine.IO;
using ZalriLio.SQLCompare.Engine.Model;
using ZalriLio.SQLCompare.Engine.ReadFromBackup;
using ZalriLio.SQLCompare.Engine.ReadFromFolder;
using ZalriLio.SQLCompare.Engine.Settings;


namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject;

public class Project : IZalriLioSerializable
{
    /// <summary>
    /// Picks which reader Deserialize uses: UberProject reads the current layout, and the other two
    /// read the older single-product project layouts.
    /// </summary>
    public enum UberProjectDeserializationMode
    {
        UberProject,
        SQLCompare,
        SQLDataCompare
    }

    /// <summary>
    /// Root type names that LoadFromDisk tries in this order; TypeName is also the name SaveToDisk
    /// writes.
    /// </summary>
    [UnclonableAttribute] private const string TypeName = "SQLComparisonToolsProject";
    [UnclonableAttribute] private const string OldSqlCompareTypeName = "SQLCompareProject";
    [UnclonableAttribute] private const string OldSqlDataCompareTypeName = "SQLDataCompareProject";
    [UnclonableAttribute] private const string RootName = "Project";
    /// <summary>
    /// Bit mask that is toggled on the mapping options when an old data compare project is read.
    /// </summary>
    private const int MappingOptionIgnoreCase = 1;
    private const int SqlOptionIncludeComments = 128;
    private const int SqlOptionUseTransactions = 16;

    /// <summary>
    /// Shared template that each new project clones, so no two projects start with the same source
    /// instance.
    /// </summary>
    private static readonly IDataSource s_DataSourceEmpty = new EmptyDatabaseSource();
    private static readonly DateTime s_ZeroTime = new DateTime();

    /// <summary>
    /// Warnings collected during deserialization and exposed through ProblemsLoadingProject, so a
    /// caller can report them after a load that still succeeded.
    /// </summary>
    private readonly List<string> m_ProblemsLoadingProject = new List<string>();
    /// <summary>
    /// Protected, so a subclass can switch which layout Deserialize reads; the code shown here only
    /// ever sets UberProject.
    /// </summary>
    protected UberProjectDeserializationMode m_DeserializationMode = UberProjectDeserializationMode.UberProject;

    /// <summary>
    /// Default data compare options: case-sensitive mapping with schema and tablespace mapping,
    /// plus the default comparison and SQL options.
    /// </summary>
    private EngineDataCompareOptions m_DcOptions = new EngineDataCompareOptions(
                                                                                MappingOptions.CaseSensitive |
                                                                                MappingOptions.MapSchemas |
                                                                                MappingOptions.MapTablespaces,
                                                                                ZalriLio.SQLCompare.Engine.ComparisonOptions
                                                                                    .Default,
                                                                                SqlOptions.Default,
                                                                                null);

    private ZalriLio.SQLCompare.Engine.Filter.DifferenceFilter m_Filter;
    private Options m_ScOptions = Options.Default;

    private List<SelectTableEvent> m_SelectTableActions = new List<SelectTableEvent>();
    /// <summary>
    /// Written and read in the current and old SQL Compare layouts, but no member here exposes it.
    /// </summary>
    private bool m_InRecycleBin;

    /// <summary>
    /// Starts with empty sources, a default filter, an empty selection and default deployment
    /// options, so Serialize, Equals and ToString have non-null objects before any load.
    /// </summary>
    public Project()
    {
        m_DeserializationMode = UberProjectDeserializationMode.UberProject;
        DataSource1 = s_DataSourceEmpty.Clone();
        DataSource2 = s_DataSourceEmpty.Clone();
        Filter = new ZalriLio.SQLCompare.Engine.Filter.DifferenceFilter(true);
        SelectedSyncObjects = new SelectedSyncObjects {Project = this};
        SCDeploymentOptions = new SC_DeploymentOptions();
    }

    public string UserNote { get; set; } = "";
    public bool IsSsmsIntegrationPackGeneratedProject { get; private set; }

    /// <summary>
    /// The name of the file that this project is saved to.
    /// </summary>
    public string FileName { get; set; }

    public ZalriLio.SQLCompare.Engine.Filter.DifferenceFilter Filter
    {
        get => m_Filter;
        set
        {
            // An equal value is ignored and the existing instance stays; only the first filter or
            // a different one replaces it.
            if (m_Filter == null || !m_Filter.Equals(value))
            {
                m_Filter = value;
            }
        }
    }

    /// <summary>
    /// The Data Source for the source database.
    /// </summary>
    public IDataSource DataSource1 { get; set; }

    /// <summary>
    /// The Data Source for the target database.
    /// </summary>
    public IDataSource DataSource2 { get; set; }

    /// <summary>
    /// The last time a SQL Compare session run with this Project.
    /// </summary>
    public DateTime LastCompared { get; set; }

    /// <summary>
    /// The last time the project was modified.
    /// </summary>
    public DateTime LastModified { get; set; }

    public Options ComparisonOptions
    {
        get => m_ScOptions;
        set => m_ScOptions = value;
    }

    /// <summary>
    /// Works on the inverse of the IgnoreMigrationScripts flag. Setting true clears that flag,
    /// setting false sets it, and the other options are kept.
    /// </summary>
    public bool UseMigrations
    {
        get => !m_ScOptions.AreAnyEnabled(Options.IgnoreMigrationScripts);
        set =>
            m_ScOptions =  m_ScOptions.SetOptions(Options.IgnoreMigrationScripts, !value);
    }

    public GroupingStyle SCGroupingStyle { get; set; }

    public SC_DeploymentOptions SCDeploymentOptions { get; set; }

    public SynchronizationDirection Direction { get; set; }


    public string FilterName { get; set; }

    /// <summary>
    /// The Selected objects for synchronization.
    /// </summary>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public SelectedSyncObjects SelectedSyncObjects { get; set; }

    public DataCompareGroupingStyle DCGroupingStyle { get; set; }

    public EngineDataCompareOptions DCOptions
    {
        get => m_DcOptions;
        set
        {
            // A null value is ignored. A value is stored only when at least one of its three flag
            // sets differs (the XOR is non-zero); equal flags with a different fourth constructor
            // argument keep the current object.
            if (value != null)
            {
                if ((value.ComparisonOptions ^ m_DcOptions.ComparisonOptions) != 0
                    || (value.MappingOptions ^ m_DcOptions.MappingOptions) != 0
                    || (value.SqlOptions ^ m_DcOptions.SqlOptions) != 0)
                {
                    m_DcOptions = value;
                }
            }
        }
    }

    /// <summary>
    /// The setter replaces the list only when DifferentSelectTableActions reports a change; while
    /// the current list is non-null, a null value is ignored because that check returns false.
    /// </summary>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public List<SelectTableEvent> SelectTableActions
    {
        get => m_SelectTableActions;
        set
        {
            if (DifferentSelectTableActions(m_SelectTableActions, value))
            {
                m_SelectTableActions = value;
            }
        }
    }

    public SessionSettings SessionSettings { get; set; } = SessionSettings.AllIncludes;

    public IEnumerable<string> ProblemsLoadingProject => m_ProblemsLoadingProject;

    #region IZalriLioSerializable Members

    /// <summary>
    /// Written with the root object; DeserializeUberProject reads layouts 1 to 5, warns on a newer
    /// one and refuses anything below 1.
    /// </summary>
    public int Version => 5;

    /// <summary>
    /// Writes only the current layout. Enums are stored as ints (SessionSettings as a long), and
    /// the options text from Options.ToString is parsed back by Options.FromString for version 2
    /// and later.
    /// </summary>
    public void Serialize(ISerializeFormatter formatter)
    {
        AddTypes(formatter);
        // The source must implement IZalriLioSerializable, or this cast throws.
        formatter.Write("DataSource1", DataSource1.GetType(), DataSource1, ((IZalriLioSerializable) DataSource1).Version);
        formatter.Write("DataSource2", DataSource2.GetType(), DataSource2, ((IZalriLioSerializable) DataSource2).Version);
        formatter.Write("LastCompared", LastCompared);
        formatter.Write("Options", m_ScOptions.ToString());
        formatter.Write("InRecycleBin", m_InRecycleBin);
        formatter.Write("Direction", (int) Direction);
        formatter.Write("ProjectFilter", Filter.GetType(), Filter, ((IZalriLioSerializable) Filter).Version);
        formatter.Write("ProjectFilterName", FilterName);
        formatter.Write("UserNote", UserNote);
        formatter.Write("SelectedSyncObjects", SelectedSyncObjects.GetType(), SelectedSyncObjects,
                        SelectedSyncObjects.Version);
        formatter.Write("SCGroupingStyle", (int) SCGroupingStyle);
        // The three data compare flag sets are written separately; the readers rebuild
        // EngineDataCompareOptions from them with a null fourth argument.
        formatter.Write("SQLOptions", (int) m_DcOptions.SqlOptions);
        formatter.Write("MappingOptions", (int) m_DcOptions.MappingOptions);
        formatter.Write("ComparisonOptions", (int) m_DcOptions.ComparisonOptions);
        // Written in the legacy non-generic form, so it reads back through ReadList as untyped
        // items that the readers cast to SelectTableEvent.
        formatter.Write("TableActions", m_SelectTableActions.ForLegacyNonGenericSerialization());
        formatter.Write("SessionSettings", (long)SessionSettings);
        formatter.Write("DCGroupingStyle",(int) DCGroupingStyle);
        formatter.Write("SC_DeploymentOptions", SCDeploymentOptions.GetType(), SCDeploymentOptions,
                        SCDeploymentOptions.Version);
    }

  #endregion

    #region IZalriLioSerializable Members

    /// <summary>
    /// Registers the nested types first, then reads with the layout chosen by the mode; an unknown
    /// mode returns false without reading.
    /// </summary>
    public bool Deserialize(int versionId, ISerializeFormatter formatter)
    {
        AddTypes(formatter);
        switch (m_DeserializationMode)
        {
            case UberProjectDeserializationMode.UberProject:
                return DeserializeUberProject(versionId, formatter);
            case UberProjectDeserializationMode.SQLCompare:
                return DeserializeOldSQLCompareProject(versionId, formatter);
            case UberProjectDeserializationMode.SQLDataCompare:
                return DeserializeOldSQLDataCompareProject(versionId, formatter);
        }
        return false;
    }

  #endregion

    /// <summary>
    /// Tries the current type name, then the old SQL Compare name, then the old data compare name.
    /// A file access failure (missing file or folder, IO error, access denied) stops the search at
    /// once by rethrowing. A format or version error moves on to the next name.
    /// </summary>
    public static Project LoadFromDisk(string fileName)
    {
        var serialization = new XMLSerializeFormatter();
        serialization.AddType(TypeName, typeof(Project));
        serialization.AddType(OldSqlCompareTypeName, typeof(UberProjectOldSqlCompare));
        serialization.AddType(OldSqlDataCompareTypeName, typeof(UberProjectOldDataCompare));

        var ret = TryDeserialization(serialization, fileName, TypeName, out var fileError, out var exception);
        
        if (ret == null)
        {
            if (fileError)
                throw exception;
            ret = TryDeserialization(serialization, fileName, OldSqlCompareTypeName, out fileError, out exception);
        }

        if (ret == null)
        {
            if (fileError)
                throw exception;
            ret = TryDeserialization(serialization, fileName, OldSqlDataCompareTypeName, out fileError, out exception);
        }

        if (ret == null)
        {
            // Holds the last attempt's caught error; it is null when that attempt returned null
            // without throwing, and then a bare SerializationException is thrown.
            if (exception != null)
            {
                throw exception;
            }
            throw new SerializationException();
        }

        // A project flagged by the NewProject field keeps FileName unset, so ToString shows it as
        // "New project" and the caller has to choose where to save it.
        if (!ret.IsSsmsIntegrationPackGeneratedProject)
        {
            ret.FileName = fileName;
        }

        // The file's last write time becomes LastModified; if FileInfo throws, the current time is
        // used instead.
        try
        {
            ret.LastModified = new FileInfo(fileName).LastWriteTime;
        }
        catch (Exception)
        {
            ret.LastModified = DateTime.Now;
        }
        return ret;
    }

    [EditorBrowsable(EditorBrowsableState.Never)]
    public static Project DoClone(Project project)
    {
        var newObj = new Project
        {
            DataSource1 = project.DataSource1.Clone(),
            DataSource2 = project.DataSource2.Clone(),
            FileName = project.FileName,
            ComparisonOptions = project.ComparisonOptions,
            LastModified = project.LastModified,
            LastCompared = project.LastCompared,
            Direction = project.Direction,
            Filter = project.Filter.Clone(),
            SelectedSyncObjects = project.SelectedSyncObjects.Clone(),
            SCDeploymentOptions = project.SCDeploymentOptions.Clone()
        };

        // The cloned selection is re-pointed at the copy, so it does not refer back to the source
        // project.
        newObj.SelectedSyncObjects.Project = newObj;
        newObj.UserNote = project.UserNote;
        newObj.FilterName = project.FilterName;
        newObj.DCGroupingStyle = project.DCGroupingStyle;
        // Goes through the DCOptions setter, so if the clone's flags match the constructor
        // defaults, the default object is kept; the flags end up equal either way.
        newObj.DCOptions = project.DCOptions.Clone();
        // Assigned to the field directly, bypassing the setter's change check, so the copy always
        // gets its own list.
        newObj.m_SelectTableActions = CreateCopyOfSelectTableActions(project.m_SelectTableActions);
        newObj.SCGroupingStyle = project.SCGroupingStyle;
        newObj.SessionSettings = project.SessionSettings;
        newObj.IsSsmsIntegrationPackGeneratedProject = project.IsSsmsIntegrationPackGeneratedProject;

        return newObj;
    }

    /// <summary>
    /// A new list holding the same SelectTableEvent objects, so adding to or removing from one list
    /// leaves the other unchanged.
    /// </summary>
    private static List<SelectTableEvent> CreateCopyOfSelectTableActions(IEnumerable<SelectTableEvent> list)
    {
        return new List<SelectTableEvent>(list);
    }

    /// <summary>
    /// FileName is set before writing. The Resolver handler writes old-layout subclasses under
    /// TypeName. The finally block closes the MirrorFile with false whether or not serialization
    /// threw.
    /// </summary>
    public void SaveToDisk(string fileName)
    {
        using (var file = new MirrorFile(fileName, Encoding.Unicode))
        {
            try
            {
                FileName = fileName;
                var serialization = new XMLSerializeFormatter();
                serialization.AddType(TypeName, typeof(Project));
                serialization.Resolver += serialization_Resolver;

                serialization.SerializeRootObject(file.Open(), RootName, this, Version);
            }
            finally
            {
                file.Close(false);
            }
        }
    }

    /// <summary>
    /// Example: sources srvA.Sales and srvB.Sales give "srvA.Sales v srvB.Sales". When LastModified
    /// is not the default DateTime, " last run " and LastCompared are appended.
    /// </summary>
    public override string ToString()
    {
        if (string.IsNullOrEmpty(FileName))
        {
            return "New project";
        }
        if (LastModified != s_ZeroTime)
        {
            return DataSource1.ServerName + "." + DataSource1.DatabaseName + " v " + DataSource2.ServerName + "." +
                   DataSource2.DatabaseName + string.Format(" last run {0}", LastCompared);
        }
        else
        {
            return DataSource1.ServerName + "." + DataSource1.DatabaseName + " v " + DataSource2.ServerName + "." +
                   DataSource2.DatabaseName;
        }
    }

    public override int GetHashCode()
    {
        return base.GetHashCode();
    }

    /// <summary>
    /// Compares sources through IsDifferentSource, then option flags, session settings, direction,
    /// filter, note, grouping styles, selection (LightweightEquals), deployment options and table
    /// actions. FileName, FilterName, LastCompared and LastModified are not compared, so the same
    /// settings saved under two file names are equal.
    /// </summary>
    public override bool Equals(object obj)
    {
        var other = obj as Project;
        if (other == null) return false;
        if (DataSource1.IsDifferentSource(other.DataSource1)) return false;
        if (DataSource2.IsDifferentSource(other.DataSource2)) return false;

        if (m_ScOptions != other.m_ScOptions)
            return false;

        if (m_DcOptions.ComparisonOptions != other.m_DcOptions.ComparisonOptions
            || m_DcOptions.MappingOptions != other.m_DcOptions.MappingOptions
            || m_DcOptions.SqlOptions != other.m_DcOptions.SqlOptions
            || SessionSettings != other.SessionSettings)
            return false;

        if (Direction != other.Direction) return false;
        if (!Filter.Equals(other.Filter)) return false;
        if (UserNote != other.UserNote) return false;
        if (SCGroupingStyle != other.SCGroupingStyle) return false;
        if (DCGroupingStyle != other.DCGroupingStyle) return false;
        if (!SelectedSyncObjects.LightweightEquals(other.SelectedSyncObjects)) return false;
        if (!SCDeploymentOptions.Equals(other.SCDeploymentOptions)) return false;
        return !DifferentSelectTableActions(m_SelectTableActions, other.m_SelectTableActions);
    }

    /// <summary>
    /// Maps each element type name in the XML to a .NET type; the older names "ArrayList" and
    /// "SelectObjectEvent" map to List&lt;object&gt; and UserActionItem so older files still
    /// resolve. Called by Serialize, Deserialize and DeserializeUberProject before any nested
    /// object is handled.
    /// </summary>
    private static void AddTypes(ISerializeFormatter formatter)
    {
        formatter.AddType("DataSource", typeof(IDataSource));
        formatter.AddType("EmptyDatabaseSource", typeof(EmptyDatabaseSource));
        formatter.AddType("LiveDatabaseSource", typeof(LiveDatabaseSource));
        formatter.AddType("SnapshotSource", typeof(SnapshotSource));
        formatter.AddType("FolderDataSource", typeof(FolderDataSource));
        formatter.AddType("BackupDataSource", typeof(BackupDatabaseSource));
        formatter.AddType("SourceControlDataSource", typeof(SourceControlDataSource));
        formatter.AddType("ScaDataSource", typeof(ScaDataSource));
        formatter.AddType("SelectObjectEvent", typeof(UserActionItem));
        formatter.AddType("ArrayList", typeof(List<object>));
        formatter.AddType("SynchronizationDirection", typeof(SynchronizationDirection));
        formatter.AddType("ObjectType", typeof(ObjectType));
        formatter.AddType("DifferenceFilter", typeof(ZalriLio.SQLCompare.Engine.Filter.DifferenceFilter));
        formatter.AddType("SelectedSyncObjects", typeof(SelectedSyncObjects));
        formatter.AddType("SelectTableEvent", typeof(SelectTableEvent));
        formatter.AddType("SC_DeploymentOptions", typeof(SC_DeploymentOptions));
    }

    /// <summary>
    /// Returns the project or null. fileError marks failures to reach the file, which LoadFromDisk
    /// rethrows at once, and rethrowException carries whatever was caught. Exceptions of any other
    /// type are not caught and propagate out of LoadFromDisk.
    /// </summary>
    private static Project TryDeserialization(ISerializeFormatter serialization, string fileName, string typeName,
                                              out bool fileError, out Exception rethrowException)
    {
        fileError = false;
        rethrowException = null;
        try
        {
            return (Project) serialization.DeserializeRootObject(fileName, RootName, typeName);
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
            // Format errors leave fileError false, so LoadFromDisk goes on to the next type name.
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
    /// When an object of either old-layout type is written, it is renamed to TypeName and marked
    /// handled; the next load then succeeds on the first attempt. Other types keep their registered
    /// names.
    /// </summary>
    private static void serialization_Resolver(object sender, ResolutionEventHandlerArgs eventArgs)
    {
        if (eventArgs.Type == typeof(UberProjectOldDataCompare) || eventArgs.Type == typeof(UberProjectOldSqlCompare))
        {
            eventArgs.Name = TypeName;
            eventArgs.HasBeenHandled = true;
        }
    }

    /// <summary>
    /// Reads the current layout by field name. A newer file version is loaded as far as this layout
    /// goes and a warning is recorded; versions below 1 return false before anything is read.
    /// </summary>
    private bool DeserializeUberProject(int fileVersion, ISerializeFormatter formatter)
    {
        if (fileVersion > Version)
        {
            Logging.Project.LogWarning(
                "You are trying to open a later project version.  Some newer settings may not be loaded correctly. Version Id: " +
                fileVersion);
            m_ProblemsLoadingProject.Add(
                "You are trying to open a later project version.  Some newer settings may not be loaded correctly. ");
        }

        if (fileVersion < 1) return false;
        AddTypes(formatter);
        DataSource1 = formatter.ReadObject("DataSource1") as IDataSource;
        DataSource2 = formatter.ReadObject("DataSource2") as IDataSource;
        LastCompared = formatter.ReadDateTime("LastCompared");
        // Version 2 and later store the options as text; version 1 stores a legacy 64-bit value
        // that FromOldOptionsLong converts.
        if (fileVersion >= 2)
        {
            try
            {
                m_ScOptions = Options.FromString(formatter.ReadString("Options"));
            }
            catch (UnknownOptionException ex)
            {
                // On an unknown option name, the default options are used and the message is
                // recorded instead of failing the load.
                var message = "The project contains an unrecognised option, using ZalriLio defaults instead. " +
                              ex.Message;
                Logging.Project.LogWarning(ex, message);
                m_ProblemsLoadingProject.Add(message);
                m_ScOptions = Options.Default;
            }
        }
        else
        {
            m_ScOptions = Options.FromOldOptionsLong(formatter.ReadInt64("Options"));
        }
        m_InRecycleBin = formatter.ReadBool("InRecycleBin");
        Direction = (SynchronizationDirection) formatter.ReadInt("Direction");
        Filter = formatter.ReadObject("ProjectFilter") as ZalriLio.SQLCompare.Engine.Filter.DifferenceFilter;
        // A null result from the optional read becomes the name "UnnamedFilter".
        FilterName = formatter.ReadString("ProjectFilterName", true) ?? "UnnamedFilter";
        // A missing filter, or one of another type (the as cast gives null), is replaced by the
        // same default filter the constructor creates.
        if (Filter == null)
        {
            Filter = new ZalriLio.SQLCompare.Engine.Filter.DifferenceFilter(true);
        }
        UserNote = formatter.ReadString("UserNote", true);
        // The same fallback applies to the selection, whose back-reference is then pointed at this
        // project.
        SelectedSyncObjects = formatter.ReadObject("SelectedSyncObjects") as SelectedSyncObjects ??
                              new SelectedSyncObjects();
        SelectedSyncObjects.Project = this;
        SCGroupingStyle = (GroupingStyle) formatter.ReadInt("SCGroupingStyle");
        DCGroupingStyle = (DataCompareGroupingStyle) formatter.ReadInt("DCGroupingStyle");
        SessionSettings = (SessionSettings) formatter.ReadInt64("SessionSettings");

        var sqlOptions = (SqlOptions) formatter.ReadInt("SQLOptions");
        var mappingOptions = (MappingOptions) formatter.ReadInt("MappingOptions");
        var comparisonOptions = (ComparisonOptions) formatter.ReadInt("ComparisonOptions");
        // m_DcOptions has to be set before the table actions are read, because AddAction passes
        // DCOptions to DataCompareUserActions.AddAction for each item.
        m_DcOptions = new EngineDataCompareOptions(mappingOptions, comparisonOptions, sqlOptions, null);
        // get table actions
        var collection = formatter.ReadList("TableActions");
        // Starts from an empty list. Each stored entry has to be a SelectTableEvent, or the loop's
        // cast throws InvalidCastException.
        m_SelectTableActions = new List<SelectTableEvent>();
        if (collection != null)
        {
            foreach (SelectTableEvent item in collection)
            {
                AddAction(item);
            }
        }
        // Optional field that Serialize never writes, so a project saved by this class reads back
        // as false.
        IsSsmsIntegrationPackGeneratedProject = formatter.ReadBool("NewProject", true);
        // Deployment options exist from version 3 on; older files get the defaults.
        SCDeploymentOptions = fileVersion >= 3 ? (SC_DeploymentOptions) formatter.ReadObject("SC_DeploymentOptions"): new SC_DeploymentOptions();
        return true;
    }

    /// <summary>
    /// Accepts only layout versions 4 and 9, and reads the grouping style only from version 9. The
    /// filter, schema options and selection keep the values the constructor gave them.
    /// </summary>
    private bool DeserializeOldSQLDataCompareProject(int versionId, ISerializeFormatter formatter)
    {
        if (versionId != 9 && versionId != 4) return false;
        DataSource1 = formatter.ReadObject("DataSource1") as IDataSource;
        DataSource2 = formatter.ReadObject("DataSource2") as IDataSource;
        LastCompared = formatter.ReadDateTime("LastCompared");
        Direction = (SynchronizationDirection) formatter.ReadInt("Direction");
        UserNote = formatter.ReadString("UserNote", true);
        DCGroupingStyle = versionId >= 9
                              ? (DataCompareGroupingStyle) formatter.ReadInt("GroupingStyle")
                              : DataCompareGroupingStyle.Comparison;
        SessionSettings = (SessionSettings) formatter.ReadInt64("SessionSettings");

        var sqlOptions = (SqlOptions) formatter.ReadInt("SQLOptions");
        var mappingOptions = (MappingOptions) formatter.ReadInt("MappingOptions");
        var comparisonOptions = (ComparisonOptions) formatter.ReadInt("ComparisonOptions");
        m_DcOptions = new EngineDataCompareOptions(mappingOptions, comparisonOptions, sqlOptions, null);
        // Each of three flags is inverted: set in the file means cleared here, and clear means
        // set. Example: a stored MappingOptions of 1 becomes 0, and 0 becomes 1, with other bits
        // unchanged. The two SQL options below are inverted the same way.
        if (((int) m_DcOptions.MappingOptions & MappingOptionIgnoreCase) == MappingOptionIgnoreCase)
        {
            m_DcOptions = m_DcOptions.Without((MappingOptions) MappingOptionIgnoreCase);
        }
        else
        {
            m_DcOptions = m_DcOptions.With((MappingOptions) MappingOptionIgnoreCase);
        }
        if ((m_DcOptions.SqlOptions & SqlOptions.DontOutputComments) == SqlOptions.DontOutputComments)
        {
            m_DcOptions = m_DcOptions.Without(SqlOptions.DontOutputComments);
        }
        else
        {
            m_DcOptions = m_DcOptions.With(SqlOptions.DontOutputComments);
        }
        if ((m_DcOptions.SqlOptions & SqlOptions.DontUseTransactions) == SqlOptions.DontUseTransactions)
        {
            m_DcOptions = m_DcOptions.Without(SqlOptions.DontUseTransactions);
        }
        else
        {
            m_DcOptions = m_DcOptions.With(SqlOptions.DontUseTransactions);
        }
        // Table actions are added only after the options are final, because AddAction uses
        // DCOptions.
        var collection = formatter.ReadList("TableActions");
        m_SelectTableActions = new List<SelectTableEvent>();
        if (collection == null) return true;
        foreach (SelectTableEvent item in collection)
        {
            AddAction(item);
        }
        return true;
    }

    /// <summary>
    /// Accepts versions 5, 7, 8 and 9. The filter is read directly from version 8 on, and the
    /// selection and grouping style from version 9 on; older versions rebuild them from lists. The
    /// data compare settings always end with fixed values.
    /// </summary>
    private bool DeserializeOldSQLCompareProject(int versionId, ISerializeFormatter formatter)
    {
        if (versionId != 5 && versionId != 7 && versionId != 8 && versionId != 9) return false;
        DataSource1 = formatter.ReadObject("DataSource1") as IDataSource;
        DataSource2 = formatter.ReadObject("DataSource2") as IDataSource;
        LastCompared = formatter.ReadDateTime("LastCompared");
        m_ScOptions = Options.FromOldOptionsLong(formatter.ReadInt64("Options"));
        m_InRecycleBin = formatter.ReadBool("InRecycleBin");
        Direction = (SynchronizationDirection) formatter.ReadInt("Direction");
        if (versionId >= 8)
        {
            Filter = formatter.ReadObject("ProjectFilter") as ZalriLio.SQLCompare.Engine.Filter.DifferenceFilter;
            FilterName = formatter.ReadString("ProjectFilterName", true) ?? "UnnamedFilter";
            if (Filter == null)
            {
                Filter = new ZalriLio.SQLCompare.Engine.Filter.DifferenceFilter(true);
            }
        }
        else
        {
            // Before version 8 the filter is a list of object types. A filter built with false
            // gets an include for each ObjectType entry; other entries are skipped. An
            // ArgumentException is logged and skipped, so one bad entry does not stop the load.
            // Without a list, the default filter is used.
            var objectTypes2 = formatter.ReadList("Filters");
            FilterName = "UnnamedFilter";
            if (objectTypes2 != null)
            {
                Filter = new ZalriLio.SQLCompare.Engine.Filter.DifferenceFilter(false);
                foreach (var objectType in objectTypes2)
                {
                    if (objectType is ObjectType)
                    {
                        var type = (ObjectType) objectType;
                        try
                        {
                            Filter.SetObjectTypeInclude(type);
                        }
                        catch (ArgumentException ex)
                        {
                            Logging.Project.LogWarning(ex, "Error loading filter argument. " + ex.Message);
                        }
                    }
                }
            }
            else
            {
                Filter = new ZalriLio.SQLCompare.Engine.Filter.DifferenceFilter(true);
            }
        }
        UserNote = formatter.ReadString("UserNote", true);
        if (versionId >= 9)
        {
            SelectedSyncObjects = formatter.ReadObject("SelectedSyncObjects") as SelectedSyncObjects ??
                                  new SelectedSyncObjects();
            SelectedSyncObjects.Project = this;
            SCGroupingStyle = (GroupingStyle) formatter.ReadInt("GroupingStyle");
        }
        else
        {
            // Before version 9 the selection is rebuilt from the recorded user actions, and the
            // grouping style is fixed to Comparison.
            var collection = formatter.ReadList("ObjectSelectionUserActions");
            if (collection != null)
            {
                SelectedSyncObjects = SelectedSyncObjects.SelectedObjectsFromUserActions(collection, this);
            }
            else
            {
                SelectedSyncObjects = new SelectedSyncObjects {Project = this};
            }
            SCGroupingStyle = GroupingStyle.Comparison;
        }
        // Only MapOwners and UnmapOwners become table actions, appended directly rather than
        // through AddAction; other action kinds are skipped. Each entry has to be a
        // UserActionItem, or the loop's cast throws.
        var collection1 = formatter.ReadList("OwnerMappingUserActions");
        if (collection1 != null)
        {
            foreach (UserActionItem action in collection1)
            {
                switch (action.Action)
                {
                    case UserAction.MapOwners:
                        m_SelectTableActions.Add(new SelectTableEvent(SelectTableEventAction.MapOwners, action.Data));
                        break;
                    case UserAction.UnmapOwners:
                        m_SelectTableActions.Add(new SelectTableEvent(SelectTableEventAction.UnmapOwners, action.Data));
                        break;
                }
            }
        }
        // This layout stores no session settings or data grouping style, so fixed values are set.
        SessionSettings = SessionSettings.None;
        DCGroupingStyle = DataCompareGroupingStyle.Comparison;
        return true;
    }

    /// <summary>
    /// Compares position by position with Equals, so the same items in another order count as
    /// different: [A, B] against [B, A] gives true. A null first list gives true; a null second
    /// list with a non-null first gives false.
    /// </summary>
    private static bool DifferentSelectTableActions(IList<SelectTableEvent> ownerMappingItems1,
                                                    IList<SelectTableEvent> ownerMappingItems2)
    {
        if (ownerMappingItems1 == null) return true;
        if (ownerMappingItems2 == null) return false;
        if (ownerMappingItems1.Count != ownerMappingItems2.Count) return true;
        for (var i = 0; i < ownerMappingItems1.Count; i++)
        {
            var action = ownerMappingItems1[i];
            var other = ownerMappingItems2[i];

            if (!action.Equals(other)) return true;
        }
        return false;
    }

    /// <summary>
    /// Hands the event and the current DCOptions to DataCompareUserActions.AddAction, which updates
    /// m_SelectTableActions.
    /// </summary>
    private void AddAction(SelectTableEvent e)
    {
        DataCompareUserActions.AddAction(m_SelectTableActions, DCOptions, e);
    }
}
