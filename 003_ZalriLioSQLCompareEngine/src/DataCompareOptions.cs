/*
 * Defines the data compare settings and the items a comparison project stores.
 * EngineDataCompareOptions bundles mapping, comparison and SQL option flags; its setters raise
 * OptionChanged on a real change, while With, Without and Clone build new instances.
 * SelectTableEvent and UserActionItem write an action number and their data as a string through
 * ISerializeFormatter. DataCompareUserActions uses the mapping's CaseSensitive flag to decide
 * whether a new event duplicates one already in a list. LiveDatabaseSource adds authentication and
 * a user name to its base source and reads them only from version 2 data.
 */
using System;
using System.Collections.Generic;
using ZalriLio.Legacy.Serialization;

namespace ZalriLio.SQLCompare.Engine
{
    /// <summary>
    /// How data compare maps tables and columns. Bit 0x1 is the ignore-case flag of old Data
    /// Compare projects.
    /// </summary>
    [Flags]
    public enum MappingOptions
    {
        None = 0,
        /// <summary>
        /// 0x1 has no member, so the values start at 0x2; an integer with bit 0x1 set matches none
        /// of these names.
        /// </summary>
        CaseSensitive = 0x2,
        MapSchemas = 0x4,
        MapTablespaces = 0x8,
        IncludeTimestampColumns = 0x10,
        CaseSensitiveObjectDefinition = 0x20,
        /// <summary>
        /// Default is 0x4 | 0x8 = 0xC: schemas and tablespaces are mapped, and case-sensitive
        /// matching is off.
        /// </summary>
        Default = MapSchemas | MapTablespaces
    }

    /// <summary>The data compare settings: mapping, comparison and script options.</summary>
    public class EngineDataCompareOptions
    {
        /// <summary>
        /// The three sets are held separately so that each setter compares its own value and raises
        /// the event on its own.
        /// </summary>
        private MappingOptions m_MappingOptions;
        private ComparisonOptions m_ComparisonOptions;
        private SqlOptions m_SqlOptions;

        /// <summary>
        /// Starts from each set's Default value.
        /// </summary>
        public EngineDataCompareOptions()
            : this(MappingOptions.Default, ComparisonOptions.Default, SqlOptions.Default)
        {
        }

        public EngineDataCompareOptions(MappingOptions mappingOptions, ComparisonOptions comparisonOptions, SqlOptions sqlOptions, object additionalOptions = null)
        {
            m_MappingOptions = mappingOptions;
            m_ComparisonOptions = comparisonOptions;
            m_SqlOptions = sqlOptions;
        }

        /// <summary>Raised when one of the three option sets is changed in place.</summary>
        public event EventHandler OptionChanged;

        public MappingOptions MappingOptions
        {
            get { return m_MappingOptions; }
            // Setting an equal value raises nothing; a real change raises OptionChanged once,
            // after the field is updated, so handlers see the new value.
            set { if (value != m_MappingOptions) { m_MappingOptions = value; OptionChanged?.Invoke(this, EventArgs.Empty); } }
        }

        public ComparisonOptions ComparisonOptions
        {
            get { return m_ComparisonOptions; }
            set { if (value != m_ComparisonOptions) { m_ComparisonOptions = value; OptionChanged?.Invoke(this, EventArgs.Empty); } }
        }

        public SqlOptions SqlOptions
        {
            get { return m_SqlOptions; }
            set { if (value != m_SqlOptions) { m_SqlOptions = value; OptionChanged?.Invoke(this, EventArgs.Empty); } }
        }

        /// <summary>
        /// The new instance has no OptionChanged subscribers, so handlers attached to this one do
        /// not follow the copy.
        /// </summary>
        public EngineDataCompareOptions Clone() => new EngineDataCompareOptions(m_MappingOptions, m_ComparisonOptions, m_SqlOptions);

        /// <summary>
        /// Returns a copy with the flags ORed in and leaves this instance untouched; for example,
        /// With(CaseSensitive) on Default gives 0xC | 0x2 = 0xE.
        /// </summary>
        public EngineDataCompareOptions With(MappingOptions options) => new EngineDataCompareOptions(m_MappingOptions | options, m_ComparisonOptions, m_SqlOptions);

        /// <summary>
        /// Clears the flags with AND NOT; flags that were not set stay cleared, so
        /// Without(CaseSensitive) on Default still gives 0xC.
        /// </summary>
        public EngineDataCompareOptions Without(MappingOptions options) => new EngineDataCompareOptions(m_MappingOptions & ~options, m_ComparisonOptions, m_SqlOptions);

        public EngineDataCompareOptions With(SqlOptions options) => new EngineDataCompareOptions(m_MappingOptions, m_ComparisonOptions, m_SqlOptions | options);

        public EngineDataCompareOptions Without(SqlOptions options) => new EngineDataCompareOptions(m_MappingOptions, m_ComparisonOptions, m_SqlOptions & ~options);
    }

    /// <summary>A table mapping or selection made by the user, with its data (e.g. a table name).</summary>
    public class SelectTableEvent : IZalriLioSerializable
    {
        public SelectTableEvent()
        {
        }

        public SelectTableEvent(SelectTableEventAction action, object data)
        {
            Action = action;
            Data = data;
        }

        public SelectTableEventAction Action { get; private set; }
        public object Data { get; private set; }
        public int Version => 1;

        /// <summary>
        /// Data is compared as text and ordinally; because Convert.ToString returns an empty string
        /// for null, a null Data equals an empty string.
        /// </summary>
        public override bool Equals(object obj) => obj is SelectTableEvent other && other.Action == Action && Convert.ToString(other.Data) == Convert.ToString(Data);

        /// <summary>
        /// Hashes the same text that Equals compares, so equal events get equal hashes.
        /// </summary>
        public override int GetHashCode() => (int)Action ^ Convert.ToString(Data).GetHashCode();

        public bool Deserialize(int versionId, ISerializeFormatter formatter)
        {
            Action = (SelectTableEventAction)formatter.ReadInt("Action");
            Data = formatter.ReadString("Data", true);
            // Reads both fields before checking the version, and reports false for any version
            // other than 1.
            return versionId == 1;
        }

        public void Serialize(ISerializeFormatter formatter)
        {
            formatter.Write("Action", (int)Action);
            // Data is written in its string form, so after a round trip Data is a string whatever
            // type it held before.
            formatter.Write("Data", Data == null ? null : Convert.ToString(Data));
        }
    }

#pragma warning disable CS0618
    /// <summary>A user action recorded by old SQL Compare projects.</summary>
    public class UserActionItem : IZalriLioSerializable
    {
        public UserAction Action { get; set; }
        public object Data { get; set; }
        public int Version => 1;

        public bool Deserialize(int versionId, ISerializeFormatter formatter)
        {
            Action = (UserAction)formatter.ReadInt("Action");
            Data = formatter.ReadString("Data", true);
            // Accepts any versionId, unlike SelectTableEvent.
            return true;
        }

        public void Serialize(ISerializeFormatter formatter)
        {
            formatter.Write("Action", (int)Action);
            formatter.Write("Data", Data == null ? null : Convert.ToString(Data));
        }
    }
#pragma warning restore CS0618

    public static class DataCompareUserActions
    {
        /// <summary>
        /// Adds the action unless the list already holds the same one (its data compared without
        /// regard to case unless the mapping is case-sensitive). Returns whether the list changed.
        /// </summary>
        public static bool AddAction(List<SelectTableEvent> actions, EngineDataCompareOptions options, SelectTableEvent action)
        {
            // Matching ignores case unless CaseSensitive is set, so under Default adding an event
            // with data "orders" after one with "Orders" returns false. This test is looser than
            // SelectTableEvent.Equals, which always compares ordinally.
            StringComparison comparison = (options.MappingOptions & MappingOptions.CaseSensitive) != 0 ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
            // A linear scan, so each call takes time in proportion to the list length.
            if (actions.Exists(a => a.Action == action.Action && string.Equals(Convert.ToString(a.Data), Convert.ToString(action.Data), comparison)))
                return false;
            actions.Add(action);
            return true;
        }
    }

    /// <summary>A database on a live SQL Server.</summary>
    public class LiveDatabaseSource : DataSource
    {
        /// <summary>
        /// Windows authentication and an empty user name are also what version 1 data leaves in
        /// place, because those fields are read only from version 2.
        /// </summary>
        public AuthenticationType Authentication { get; set; } = AuthenticationType.WindowsIntegrated;
        public string UserName { get; set; } = "";
        /// <summary>Used to connect; never saved in a project file.</summary>
        public string Password { get; set; } = "";
        public override int Version => 2;

        /// <summary>Whether a change from other to this needs a new comparison.</summary>
        public bool IsDifferentSourceChangeEffect(LiveDatabaseSource other) =>
            IsDifferentSource(other) || other.Authentication != Authentication || !string.Equals(other.UserName, UserName, StringComparison.OrdinalIgnoreCase);

        /// <summary>
        /// Only SqlPassword passes the user name and password; every other authentication type uses
        /// the constructor without credentials.
        /// </summary>
        public ConnectionProperties ToConnectionProperties() =>
            Authentication == AuthenticationType.SqlPassword ? new ConnectionProperties(ServerName, DatabaseName, UserName, Password) : new ConnectionProperties(ServerName, DatabaseName);

        public override bool Deserialize(int versionId, ISerializeFormatter formatter)
        {
            base.Deserialize(versionId, formatter);
            // A null user name read from the data becomes an empty string, so UserName stays
            // non-null.
            if (versionId >= 2)
            {
                Authentication = (AuthenticationType)formatter.ReadInt("Authentication");
                UserName = formatter.ReadString("UserName", true) ?? "";
            }
            // The result depends only on versionId: true for 1 or 2, false otherwise.
            return versionId >= 1 && versionId <= 2;
        }

        public override void Serialize(ISerializeFormatter formatter)
        {
            base.Serialize(formatter);
            // Always writes the version 2 fields after the base fields, in the same order
            // Deserialize reads them.
            formatter.Write("Authentication", (int)Authentication);
            formatter.Write("UserName", UserName);
        }
    }
}
