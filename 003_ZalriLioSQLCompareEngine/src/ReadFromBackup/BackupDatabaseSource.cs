using System;
using System.Collections.Generic;
using System.Linq;
using ZalriLio.BackupReaderInterfaces;
using ZalriLio.Legacy.Serialization;
using ZalriLio.SQLCompare.Engine.UIProject.UIProject;

namespace ZalriLio.SQLCompare.Engine.ReadFromBackup
{
    /// <summary>
    ///   A database data source that comes from a backup
    /// </summary>
    [Serializable]
    public sealed class BackupDatabaseSource : IDataSource, IZalriLioSerializable
    {
        private List<string> m_Files;
        private List<string> m_Passwords;
        private IBackupSet m_BackupSet;
        private bool m_IgnoreWrongPasswords = true;
        private string m_LastDatabaseName = "";
        private string m_LastServerName = "";

        /// <summary>
        ///   Initializes a new instance of the <see cref = "BackupDatabaseSource" /> class.
        /// </summary>
        public BackupDatabaseSource()
        {
            m_Files = new List<string>();
            m_Passwords = new List<string>();
            m_BackupSet = null;
            m_IgnoreWrongPasswords = true;
        }

        /// <summary>
        ///   Initializes a new instance of the <see cref = "BackupDatabaseSource" /> class.
        /// </summary>
        internal BackupDatabaseSource(BackupDatabaseSource source)
        {
            // The lists are copied, but the IBackupSet instance is shared with the source.
            m_Files = new List<string>(source.m_Files);
            m_Passwords = new List<string>(source.m_Passwords);
            m_BackupSet = source.BackupSet;
            m_IgnoreWrongPasswords = source.m_IgnoreWrongPasswords;
        }

        /// <summary>
        /// Constructs a BackupDatabaseSource using the provided information, ignoring password errors
        /// </summary>
        /// <param name="files"></param>
        /// <param name="passwords"></param>
        /// <param name="backupSet"></param>
        public BackupDatabaseSource(IEnumerable<string> files, IEnumerable<string> passwords, IBackupSet backupSet)
        {
            // The sequences are copied into new lists, so later changes to the caller's
            // collections do not reach this source.
            m_Files = new List<string>(files);
            m_Passwords = new List<string>(passwords);
            m_BackupSet = backupSet;
            m_IgnoreWrongPasswords = true;
        }

        /// <summary>
        ///   Gets or sets the files.
        /// </summary>
        /// <value>The files.</value>
        public List<string> Files
        {
            get => m_Files;
            set => m_Files = value;
        }

        /// <summary>
        ///   Gets or sets the passwords.
        /// </summary>
        /// <value>The passwords.</value>
        public List<string> Passwords
        {
            get => m_Passwords;
            set => m_Passwords = value;
        }

        /// <summary>
        /// Gets or sets a flag to ignore wrong passwords, 
        /// so that they are not required to open the backup
        /// </summary>
        public bool IgnoreWrongPasswords
        {
            get => m_IgnoreWrongPasswords;
            set => m_IgnoreWrongPasswords = value;
        }

        /// <summary>
        ///   If the server that contains this source is case sensitive
        /// </summary>
        public bool IsCaseSensitive => BackupSetDatabase.IsCaseSensitive(ToConnectionProperties());

        /// <summary>
        /// Represents the source, which allows us to query the Compatibility Level for the database from
        /// the backup.
        /// </summary>
        public IBackupSet BackupSet
        {
            get => m_BackupSet;
            set => m_BackupSet = value;
        }

        /// <summary>
        ///   The server name.
        /// </summary>
        public string LastServerName
        {
            get => m_LastServerName;
            // Once a backup set is selected, assignments are ignored and the last stored name is
            // kept.
            set { if (m_BackupSet == null) { m_LastServerName = value; } }
        }

        /// <summary>
        ///   The database name.
        /// </summary>
        public string LastDatabaseName
        {
            get => m_LastDatabaseName;
            // Ignored while a backup set is selected, like LastServerName.
            set { if (m_BackupSet == null) { m_LastDatabaseName = value; } }
        }

        /// <summary>
        ///   Equal checks to see if the returned data source different to either this, or of the same type, i.e. same database/server
        /// </summary>
        public bool IsDifferentSource(IDataSource newDataSource)
        {
            var compareTo = newDataSource as BackupDatabaseSource;
            if (compareTo == null)
            {
                return true;
            }

            // Checking the count first keeps the indexed lookup below within range.
            if (compareTo.m_Files.Count != m_Files.Count)
            {
                return true;
            }

            // Files are matched by position, so the same files in another order count as a
            // different source. Passwords and the ignore flag are not compared.
            if (m_Files.Where((string t, int i) => t != compareTo.m_Files[i]).Any())
            {
                return true;
            }
            // Two null backup sets count as the same; otherwise the other source's set decides
            // equality through Equals.
            if (compareTo.m_BackupSet == null)
            {
                if (m_BackupSet != null)
                {
                    return true;
                }
            }
            else if (!compareTo.m_BackupSet.Equals(m_BackupSet))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        ///   Clone creates a new instance of a Data Source
        /// </summary>
        /// <remarks>
        ///   returns the IDataSource as a new instance.
        /// </remarks>
        public IDataSource Clone()
        {
            return new BackupDatabaseSource(this);
        }

        /// <summary>
        ///   Deserialise the IZalriLioSerializable object
        /// </summary>
        /// <param name = "versionId">Version of the object</param>
        /// <param name = "formatter">Serialisation formatter parser</param>
        /// <returns>
        ///   false if unsupported version
        /// </returns>
        public bool Deserialize(int versionId, ISerializeFormatter formatter)
        {
            // The type must be registered before ReadObject so that the "BackupSet" entry is read
            // as a ProjectBackupSet.
            formatter.AddType("BackupSet", typeof(ProjectBackupSet));
            if (versionId == 1)
            {
                // Any files already held are replaced, not appended to.
                m_Files = new List<string>();
                foreach (string str in formatter.ReadList("Files"))
                {
                    m_Files.Add(str);
                }
                // Gives null if the stored object is not an IBackupSet.
                m_BackupSet = formatter.ReadObject("BackupSet") as IBackupSet;
                return true;
            }
            // Any other version leaves every field unchanged.
            return false;
        }

        /// <summary>
        ///   Serialise the IZalriLioSerializable object
        /// </summary>
        /// <param name = "formatter">Serialisation formatter parser</param>
        public void Serialize(ISerializeFormatter formatter)
        {
            // With no backup set, the type is still registered, as ProjectBackupSet at version 1,
            // so the written entry keeps the same shape.
            Type backupSetType = m_BackupSet != null
                                     ? m_BackupSet.GetType()
                                     : typeof (ProjectBackupSet);
            formatter.AddType("BackupSet", backupSetType);
            // Only the files and the backup set are written. Passwords and IgnoreWrongPasswords
            // are not saved in the project.
            formatter.Write("Files", m_Files.ForLegacyNonGenericSerialization());
            // A non-null backup set must implement IZalriLioSerializable, or this cast throws.
            formatter.Write("BackupSet", backupSetType, m_BackupSet, m_BackupSet == null ? 1 : ((IZalriLioSerializable)BackupSet).Version);
        }

        /// <summary>
        ///   The server name for the <see cref = "IDataSource" />.
        /// </summary>
        public string ServerName
        {
            // Without a backup set this gives null, while DatabaseName gives placeholder text. The
            // setters discard values.
            get { return m_BackupSet != null ? m_BackupSet.ServerName : null; }
            set { }
        }

        /// <summary>
        ///   The database name for the <see cref = "IDataSource" />.
        /// </summary>
        public string DatabaseName
        {
            get { return m_BackupSet != null ? m_BackupSet.DatabaseName : "No backup set selected"; }
            set { }
        }

        /// <summary>
        ///   Is this Data Source writable
        /// </summary>
        public bool IsWriteable => false;

        /// <summary>
        ///   The version of the IDatasource
        /// </summary>
        public int Version => 1;

        /// <summary>
        ///   If the Data Source is valid.
        /// </summary>
        public bool IsValid => (m_Files != null) && (m_Files.Count > 0) && m_BackupSet != null;

        public string FurId => "backup";

        /// <summary>
        ///   This is a static "IsPasswordRequired" that constructs a ConnectionProperties using 
        ///   the expected set of parameters, before calling IsPasswordRequired on the 
        ///   BackupSetDatabase class.
        /// </summary>
        /// <param name = "filePaths"></param>
        /// <returns></returns>
        public static bool IsPasswordRequired(IList<string> filePaths) 
        {
            // An empty list is rejected with the same ArgumentNullException as a null one.
            if (filePaths == null || filePaths.Count == 0)
            {
                throw new ArgumentNullException("filePaths", "filePaths is not set.");
            }

            // It is checked with no passwords and no backup set, and wrong passwords are not
            // ignored.
            return BackupSetDatabase.IsPasswordRequired(ConnectionProperties.ForBackup(filePaths, null, null, false));
        }

        /// <summary>
        /// Converts the Data Source to a ConnectionProperties object for use with a BackupSetDatabase
        /// </summary>
        /// <returns></returns>
        public ConnectionProperties ToConnectionProperties()
        {
            return ConnectionProperties.ForBackup(m_Files, m_Passwords, m_BackupSet, m_IgnoreWrongPasswords);
        }
    }
}
