// Stand-in for the parts of the schema-compare engine that 003's comparison projects rest on: the
// data-source contract and base, backup sets, the object-type filter, the server's backup-tool
// capabilities, migration folder locations, scripts-folder information and logging.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Linq;
using ZalriLio.BackupReaderInterfaces;
using ZalriLio.Legacy.Serialization;
using ZalriLio.SQLCompare.Engine.Registration.ReadFromFolder;

namespace ZalriLio.SQLCompare.Engine
{
    /// <summary>One side of a comparison: a database, a backup, a scripts folder, a project...</summary>
    public interface IDataSource
    {
        string ServerName { get; set; }
        string DatabaseName { get; set; }
        int Version { get; }
        bool IsValid { get; }
        bool IsDifferentSource(IDataSource newDataSource);
        IDataSource Clone();
    }

    /// <summary>A source named by server and database, saved with both names.</summary>
    public abstract class DataSource : IDataSource, IZalriLioSerializable
    {
        public virtual string ServerName { get; set; } = "";
        public virtual string DatabaseName { get; set; } = "";
        public virtual int Version => 1;
        public virtual bool IsValid => !string.IsNullOrEmpty(ServerName) && !string.IsNullOrEmpty(DatabaseName);

        public virtual bool IsDifferentSource(IDataSource newDataSource) =>
            newDataSource == null || newDataSource.GetType() != GetType()
            || !string.Equals(newDataSource.ServerName, ServerName, StringComparison.OrdinalIgnoreCase)
            || !string.Equals(newDataSource.DatabaseName, DatabaseName, StringComparison.OrdinalIgnoreCase);

        public IDataSource Clone() => (IDataSource)MemberwiseClone();

        public virtual bool Deserialize(int versionId, ISerializeFormatter formatter)
        {
            ServerName = formatter.ReadString("ServerName");
            DatabaseName = formatter.ReadString("DatabaseName");
            return versionId >= 1;
        }

        public virtual void Serialize(ISerializeFormatter formatter)
        {
            formatter.Write("ServerName", ServerName);
            formatter.Write("DatabaseName", DatabaseName);
        }
    }

    /// <summary>A schema snapshot file as a source.</summary>
    public class SnapshotSource : DataSource
    {
    }

    /// <summary>A database in source control as a source.</summary>
    public class SourceControlDataSource : DataSource
    {
    }

    public partial class ConnectionProperties
    {
        private ConnectionProperties()
        {
        }

        public List<string> BackupFiles { get; private set; }
        public List<string> BackupPasswords { get; private set; }
        public IBackupSet BackupSet { get; private set; }
        public bool IgnoreWrongPasswords { get; private set; }

        /// <summary>A connection to a database held in backup files.</summary>
        public static ConnectionProperties ForBackup(IEnumerable<string> files, IEnumerable<string> passwords, IBackupSet backupSet, bool ignoreWrongPasswords)
        {
            return new ConnectionProperties
            {
                BackupFiles = files.ToList(),
                BackupPasswords = (passwords ?? Enumerable.Empty<string>()).ToList(),
                BackupSet = backupSet,
                IgnoreWrongPasswords = ignoreWrongPasswords,
                ServerName = backupSet?.ServerName,
                DatabaseName = backupSet?.DatabaseName
            };
        }
    }

    /// <summary>
    /// A database read from backup files. This stand-in reads no backup headers: the files must
    /// exist, and a backup counts as case-insensitive and not encrypted.
    /// </summary>
    public static class BackupSetDatabase
    {
        private static void CheckFiles(ConnectionProperties connection)
        {
            foreach (string file in connection.BackupFiles)
                if (!File.Exists(file)) throw new FileNotFoundException("Backup file not found", file);
        }

        public static bool IsCaseSensitive(ConnectionProperties connection)
        {
            CheckFiles(connection);
            return false;
        }

        public static bool IsPasswordRequired(ConnectionProperties connection)
        {
            CheckFiles(connection);
            return false;
        }
    }

    /// <summary>A message whose arguments may hold user data.</summary>
    public class SensitiveString
    {
        private SensitiveString(string text)
        {
            Text = text;
        }

        public string Text { get; }

        public static SensitiveString KnownUnsafe(string format, params object[] args) => new SensitiveString(string.Format(format, args));

        public override string ToString() => Text;
    }

    public partial class SqlCompareException
    {
        /// <summary>An error whose cause is known only by its exception type.</summary>
        public SqlCompareException(SensitiveString message, Type innerExceptionType) : base(message.Text + " (" + innerExceptionType?.Name + ")")
        {
            InnerExceptionType = innerExceptionType;
        }

        public Type InnerExceptionType { get; }
    }
}

namespace ZalriLio.BackupReaderInterfaces
{
    public enum BackupType
    {
        Database = 1,
        Log = 2,
        Differential = 5
    }

    /// <summary>One backup set of a backup file.</summary>
    public interface IBackupSet
    {
        string ServerName { get; }
        string DatabaseName { get; }
    }
}

namespace ZalriLio.SQLCompare.Engine.Filter
{
    /// <summary>Which object types a comparison shows.</summary>
    public class DifferenceFilter : IZalriLioSerializable
    {
        private readonly HashSet<ObjectType> included = new HashSet<ObjectType>();

        public DifferenceFilter() : this(true)
        {
        }

        public DifferenceFilter(bool includeAll)
        {
            if (includeAll) included.UnionWith(Enum.GetValues(typeof(ObjectType)).Cast<ObjectType>());
        }

        public event EventHandler FilterChanged;

        public int Version => 1;

        public bool IsIncluded(ObjectType type) => included.Contains(type);

        public void SetObjectTypeInclude(ObjectType type)
        {
            if (!Enum.IsDefined(typeof(ObjectType), type)) throw new ArgumentException("Unknown object type " + (int)type + ".", nameof(type));
            if (included.Add(type)) FilterChanged?.Invoke(this, EventArgs.Empty);
        }

        public DifferenceFilter Clone()
        {
            var copy = new DifferenceFilter(false);
            copy.included.UnionWith(included);
            return copy;
        }

        public override bool Equals(object obj) => obj is DifferenceFilter other && other.included.SetEquals(included);

        public override int GetHashCode() => included.Count;

        public bool Deserialize(int versionId, ISerializeFormatter formatter)
        {
            included.Clear();
            foreach (object type in formatter.ReadList("IncludedTypes") ?? new ArrayList())
                included.Add((ObjectType)type);
            return versionId == 1;
        }

        public void Serialize(ISerializeFormatter formatter)
        {
            formatter.Write("IncludedTypes", included.OrderBy(t => t).Cast<object>().ToList());
        }
    }
}

namespace ZalriLio.SQLCompare.Engine.Deployment
{
    public enum SqlBackupLicenseType
    {
        Missing,
        SimpleBackup,
        Paid
    }

    public enum BackupProvider
    {
        Native,
        SqlBackup
    }

    public interface IServerBackupCapabilities
    {
        int SqlBackupVersion { get; }
        bool IsSqlBackupInstalled { get; }
        SqlBackupLicenseType SqlBackupLicenseType { get; }
        string DefaultBackupFolder(BackupProvider provider);
    }

    public interface IServerFactory
    {
        IServerBackupCapabilities CreateServerBackupCapabilities(IDataSource dataSource);
    }

    /// <summary>
    /// The backup tool of a live server: installed when master holds its extended procedure
    /// "sqlbackup" (an unreachable server has none).
    /// </summary>
    public class ServerCapabilitiesForLiveDatabase : IServerBackupCapabilities
    {
        public ServerCapabilitiesForLiveDatabase(ConnectionProperties connection)
        {
            try
            {
                using (var cn = new SqlConnection(connection.ConnectionString))
                {
                    cn.Open();
                    IsSqlBackupInstalled = Convert.ToInt32(new SqlCommand("SELECT COUNT(*) FROM master..sysobjects WHERE name = 'sqlbackup'", cn).ExecuteScalar()) > 0;
                }
            }
            catch (SqlException)
            {
                IsSqlBackupInstalled = false;
            }
        }

        public bool IsSqlBackupInstalled { get; }
        public int SqlBackupVersion => IsSqlBackupInstalled ? 7 : 0;
        public SqlBackupLicenseType SqlBackupLicenseType => IsSqlBackupInstalled ? SqlBackupLicenseType.Paid : SqlBackupLicenseType.Missing;

        public string DefaultBackupFolder(BackupProvider provider) => string.Empty;
    }
}

namespace ZalriLio.SQLCompare.Engine.Migrations
{
    public enum VersionType
    {
        HEAD,
        SpecificVersion
    }

    public interface IVersionedDatasource
    {
        VersionType VersionType { get; set; }
        string SpecificVersion { get; set; }
    }

    /// <summary>Where the scripts folder of a source-controlled database lives.</summary>
    public class ScriptsFolderLocation
    {
    }

    /// <summary>Where the migration scripts of a source-controlled database live.</summary>
    public class MigrationsV1FolderLocation
    {
    }

    public interface ISOCCompareLocationProvider
    {
        bool TryGetMigrationsV1FolderLocation(string xml, out MigrationsV1FolderLocation location);
        bool TryGetScriptsFolderLocation(string xml, out ScriptsFolderLocation location);
    }
}

namespace ZalriLio.SQLCompare.Engine.Registration.ReadFromFolder
{
    public enum ScriptFolderType
    {
        Generic,
        NonGeneric
    }
}

namespace ZalriLio.SQLCompare.Engine.ReadFromFolder
{
    [Flags]
    public enum FolderInformationErrors
    {
        None = 0,
        ProblemWithPath = 1,
        InvalidData = 2,
        NoFolder = 4
    }

    /// <summary>
    /// The database information kept in a scripts folder, in its DatabaseInformation.xml:
    /// &lt;DatabaseInformation DefaultCollation="..." ServerVersion="Sql150" ScriptFolderType="NonGeneric"/&gt;.
    /// </summary>
    public class ScriptDatabaseInformation
    {
        public const string FileName = "DatabaseInformation.xml";

        public string DefaultCollation { get; set; }
        public string ServerVersion { get; set; }
        public ScriptFolderType ScriptFolderType { get; set; }

        /// <summary>The number in ServerVersion ("Sql150" gives 150), or null without one.</summary>
        public int? ServerVersionNumber
        {
            get
            {
                Match m = Regex.Match(ServerVersion ?? "", @"\d+");
                return m.Success ? int.Parse(m.Value) : (int?)null;
            }
        }

        public ScriptDatabaseInformation Clone() => (ScriptDatabaseInformation)MemberwiseClone();

        /// <summary>
        /// Reads the folder's information. A missing folder gives NoFolder (and true); a folder
        /// without the file gives the defaults; an unreadable file gives InvalidData and false.
        /// </summary>
        public static bool TryLoadScriptDatabaseInfomation(string path, out ScriptDatabaseInformation information, out FolderInformationErrors errors)
        {
            information = new ScriptDatabaseInformation();
            errors = FolderInformationErrors.None;
            if (string.IsNullOrEmpty(path))
            {
                errors = FolderInformationErrors.ProblemWithPath;
                return false;
            }
            if (!Directory.Exists(path))
            {
                errors = FolderInformationErrors.NoFolder;
                return true;
            }
            string file = Path.Combine(path, FileName);
            if (!File.Exists(file)) return true;
            try
            {
                XElement root = XDocument.Load(file).Root;
                information.DefaultCollation = (string)root.Attribute("DefaultCollation");
                information.ServerVersion = (string)root.Attribute("ServerVersion");
                information.ScriptFolderType = (ScriptFolderType)Enum.Parse(typeof(ScriptFolderType), (string)root.Attribute("ScriptFolderType") ?? "Generic");
                return true;
            }
            catch (Exception e) when (e is XmlException || e is ArgumentException)
            {
                errors = FolderInformationErrors.InvalidData;
                return false;
            }
        }
    }
}

namespace ZalriLio.SQLCompare.Engine.ReadFromFolder.DatabaseProject
{
    /// <summary>An SSDT database project (.sqlproj), read for its target server version.</summary>
    public class DataToolsProject
    {
        /// <summary>From the schema provider named in DSP: "...Sql150DatabaseSchemaProvider" gives "Sql150".</summary>
        public string ServerVersion { get; private set; }

        public static bool TryLoadFromFile(FileInfo file, out DataToolsProject project)
        {
            project = null;
            try
            {
                string dsp = XDocument.Load(file.FullName).Descendants().FirstOrDefault(e => e.Name.LocalName == "DSP")?.Value;
                Match m = Regex.Match(dsp ?? "", @"(Sql\w*?\d+)DatabaseSchemaProvider");
                if (!m.Success) return false;
                project = new DataToolsProject { ServerVersion = m.Groups[1].Value };
                return true;
            }
            catch (Exception e) when (e is XmlException || e is IOException)
            {
                return false;
            }
        }
    }
}

namespace ZalriLio.SQLCompare.Logging.Log
{
    /// <summary>The engine's log: warnings go to the trace listeners (standard error by default).</summary>
    public static class Log
    {
        public static Logger Logger { get; } = new Logger();
    }

    public class Logger
    {
        public ComponentLogger GetComponentLogger(string component) => new ComponentLogger(component);
    }

    public class ComponentLogger
    {
        private readonly string component;

        public ComponentLogger(string component)
        {
            this.component = component;
        }

        public void LogWarning(string message) => Trace.TraceWarning(component + ": " + message);

        public void LogWarning(Exception exception, string message) => Trace.TraceWarning(component + ": " + message + " " + exception.Message);
    }
}
