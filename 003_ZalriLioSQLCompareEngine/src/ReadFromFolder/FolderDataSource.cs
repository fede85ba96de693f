/*
 * Represents a comparison data source backed by a scripts folder on disk. Setting Path turns it
 * into a full path and takes the database name from its last segment. RefreshFromPath then loads
 * script database information from that folder and stores the load errors in a flags field.
 * Serialization writes only the path, database name and server name. Deserialization restores the
 * path, reloads from disk, then overwrites the names with the stored ones.
 */
using System;
using System.IO;
using ZalriLio.SQLCompare.Engine.Migrations;
using ZalriLio.Legacy.Serialization;

namespace ZalriLio.SQLCompare.Engine.ReadFromFolder
{
	[Serializable]
	public sealed class FolderDataSource : IDataSource, IZalriLioSerializable, IVersionedDatasource
	{
		string m_DatabaseName = string.Empty;
		string m_PathToFolder;
		string m_ServerName = "Scripts";
		ScriptDatabaseInformation m_Information = new ScriptDatabaseInformation();
		FolderInformationErrors m_Errors;
		/// <summary>
		/// VersionType comes only from SpecificVersion: null or empty gives HEAD, any other text
		/// gives SpecificVersion, and the setter ignores assigned values.
		/// </summary>
		public VersionType VersionType { get => string.IsNullOrEmpty(SpecificVersion) ? VersionType.HEAD : VersionType.SpecificVersion; set { } }

		public string SpecificVersion { get; set; }

		public ScriptsFolderLocation ScriptFolderLocation { get; set; }
		
		public MigrationsV1FolderLocation MigrationsFolderLocation { get; set; }

		public string MigrationsFolderLocationXml { get; set; }
		
		/// <summary>
		/// Do not use.  Only public for serialisation - use ScriptFolderLocation instead. 
		/// </summary>
		public string ScriptFolderLocationXml { get; set; }

		/// <summary>
		/// Each location is replaced only when its XML string is non-empty and the provider
		/// resolves it; otherwise the current value stays.
		/// </summary>
		public void FixUpFolderLocations(ISOCCompareLocationProvider locationProvider)
		{
			if (!string.IsNullOrEmpty(MigrationsFolderLocationXml))
			{
				if (locationProvider.TryGetMigrationsV1FolderLocation(MigrationsFolderLocationXml, out var location))
				{
					MigrationsFolderLocation = location;
				}
			}

			if (!string.IsNullOrEmpty(ScriptFolderLocationXml))
			{
				if (locationProvider.TryGetScriptsFolderLocation(ScriptFolderLocationXml, out var location))
				{
					ScriptFolderLocation = location;
				}
			}
		}

		public FolderDataSource()
		{
				m_PathToFolder = "";
				m_DatabaseName = null;
		}

		public FolderDataSource(ScriptDatabaseInformation information) : this()
		{
			DatabaseInformation = information;
		}

		/// <summary>
		/// This constructor reads the folder at once, so the error flags reflect the load result
		/// rather than the path setter.
		/// </summary>
		public FolderDataSource(string folder)
		{
			Path = folder;
			RefreshFromPath();
		}

		public FolderDataSource(string folder, ScriptDatabaseInformation information) : this(folder)
		{
			// A null argument keeps whatever the folder load produced; a non-null one replaces it
			// and resets the errors.
			if (information != null)
			{
				DatabaseInformation = information;
				//if it worked this time...
				m_Errors = FolderInformationErrors.None;
			}
		}

		public string Path
		{
			get
			{
				return m_PathToFolder;
			}
			set
			{
				if (value == m_PathToFolder)
					return;
				if (string.IsNullOrEmpty(value))
				{
					m_PathToFolder = "";
					m_DatabaseName = null;
					return;
				}
				// The flag stays set even after a successful resolution until the errors are
				// replaced, as RefreshFromPath does.
				m_Errors |= FolderInformationErrors.ProblemWithPath;
				m_PathToFolder = value;
				m_DatabaseName = "Invalid path";
				// If GetFullPath rejects the value, the raw string stays as the path and the name
				// stays "Invalid path"; a path ending in "Scripts" gives the name "Scripts".
				try
				{
					m_PathToFolder = System.IO.Path.GetFullPath(value);
					m_DatabaseName = System.IO.Path.GetFileName(m_PathToFolder);
				}
				catch (ArgumentException)
				{
				}
				catch (PathTooLongException)
				{
				}
				catch (NotSupportedException)
				{
				}
			}
		}

		/// <summary>
		/// Gets/sets the database information.
		/// </summary>
		public ScriptDatabaseInformation DatabaseInformation
		{
			get
			{
				return m_Information;
			}
			set
			{
				if (value != null)
				{
					// The property keeps the result of Clone rather than the caller's instance.
					m_Information = value.Clone();
					//if it worked this time...
					m_Errors = FolderInformationErrors.None;
				}
				else
				{
					m_Information = new ScriptDatabaseInformation();
					m_Errors |= FolderInformationErrors.InvalidData;
				}
			}
		}

		public bool IsDifferentSource(IDataSource newDataSource)
		{
			var folderDataSource = newDataSource as FolderDataSource;
			if (folderDataSource == null)
				return true;

			// The paths are compared with ordinal, case-sensitive equality, so "C:\A" and "c:\a"
			// count as different sources.
			return !folderDataSource.m_PathToFolder.Equals(m_PathToFolder);
		}

		public IDataSource Clone()
		{
			// The constructor reloads from disk, then the initializer overwrites the names, errors
			// and locations with this instance's values.
			var returner = new FolderDataSource(m_PathToFolder, m_Information.Clone())
			{
				m_DatabaseName = m_DatabaseName,
				m_ServerName = m_ServerName,
				m_Errors = m_Errors,
				ScriptFolderLocation = ScriptFolderLocation,
				MigrationsFolderLocation = MigrationsFolderLocation,
				SpecificVersion = SpecificVersion
			};
			return returner;
		}

		public bool IsValid => !string.IsNullOrEmpty(Path) && !string.IsNullOrEmpty(DatabaseName) && !string.IsNullOrEmpty(ServerName);

		public string FurId => "folder";

		public bool Deserialize(int versionId, ISerializeFormatter formatter)
		{
			switch (versionId)
			{
				case 1:
					DeserializeCommon(formatter);
					return true;

				case 2:
					DeserializeCommon(formatter);
					return true;

				default:
					return false;
			}
		}

		/// <summary>
		/// The path is read first because its setter and the refresh overwrite DatabaseName; the
		/// stored names are applied afterward so they take precedence.
		/// </summary>
		void DeserializeCommon(ISerializeFormatter formatter)
		{
			Path = formatter.ReadString("Path");
			RefreshFromPath();
			DatabaseName = formatter.ReadString("DatabaseName");
			ServerName = formatter.ReadString("ServerName");
		}

		public void Serialize(ISerializeFormatter formatter)
		{
			formatter.Write("Path", Path);
			formatter.Write("DatabaseName", DatabaseName);
			formatter.Write("ServerName", ServerName);
		}

		public string ServerName
		{
			get
			{
				return m_ServerName;
			}
			set
			{
				m_ServerName = value;
			}
		}

		public string DatabaseName
		{
			get
			{
				return m_DatabaseName;
			}
			set
			{
				m_DatabaseName = value;
			}
		}

		public bool IsWriteable => true;

		/// <summary>
		/// Version 2 is reported when the information has a server version number; Deserialize
		/// treats both versions the same.
		/// </summary>
		public int Version => (DatabaseInformation.ServerVersionNumber == null) ? 1 : 2;

		public FolderInformationErrors Errors
		{
			get { return m_Errors; }
			set { m_Errors = value; }
		}

		public void RefreshFromPath()
		{
			m_Errors = RefreshDatabaseInformation();
		}

		FolderInformationErrors RefreshDatabaseInformation()
		{
			FolderInformationErrors errors;
			ScriptDatabaseInformation information;
			// The information is applied only when loading succeeds and the folder exists; the
			// errors are returned in every case.
			if (ScriptDatabaseInformation.TryLoadScriptDatabaseInfomation(Path, out information, out errors))
			{
				if (!errors.HasFlag(FolderInformationErrors.NoFolder))
				{
					DatabaseInformation = information;
				}
			}
			return errors;
		}
	}
}
