/*
 * Describes a Flyway project by the path to its TOML project file, plus a server name and a
 * database name. It saves and restores those three strings, compares them with another source, and
 * copies them. It converts to a folder source by reading the project file to find its schema model
 * path.
 */
using System;
using ZalriLio.Legacy.Serialization;
using ZalriLio.SQLCompare.Engine;
using ZalriLio.SQLCompare.Engine.ReadFromFolder;
using ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject
{
    public class FlywayDataSource : IDataSource, IZalriLioSerializable
    {
        public int Version => 1;
        public string FurId => "FlywayProject";
        public string ServerName { get; set; } = string.Empty;

        public string DatabaseName { get; set; } = string.Empty;

        /// <summary>
        /// Computed only once, in the constructor, from the path given there.
        /// </summary>
        public bool IsValid { get; }
        public string ProjectFilePath { get; private set; }

        public FlywayDataSource(string projectFilePath)
        {
            ProjectFilePath = projectFilePath;
            IsValid = FileValidator.ValidateFlywayProject(projectFilePath).IsValid;
        }

        /// <summary>
        /// Only version 1 is read. Any other version returns false and leaves the properties
        /// unchanged.
        /// </summary>
        public bool Deserialize(int versionId, ISerializeFormatter formatter)
        {
            if (versionId == 1)
            {
                ProjectFilePath = formatter.ReadString("ProjectFilePath");
                ServerName = formatter.ReadString("ServerName");
                DatabaseName = formatter.ReadString("DatabaseName");
                return true;
            }
            return false;
        }

        public void Serialize(ISerializeFormatter formatter)
        {
            formatter.Write("ProjectFilePath", ProjectFilePath);
            formatter.Write("ServerName", ServerName);
            formatter.Write("DatabaseName", DatabaseName);
        }

        /// <summary>
        /// Returns true when the other source is not a FlywayDataSource, or when any of the three
        /// strings differs by ordinal comparison.
        /// </summary>
        public bool IsDifferentSource(IDataSource newDataSource)
        {
            return newDataSource is not FlywayDataSource flywayDataSource
                || flywayDataSource.ServerName != ServerName
                || flywayDataSource.DatabaseName != DatabaseName
                || flywayDataSource.ProjectFilePath != ProjectFilePath;
        }

        /// <summary>
        /// The copy is built through the constructor, so IsValid is checked again against the file
        /// system and not copied.
        /// </summary>
        public IDataSource Clone()
        {
            return new FlywayDataSource(ProjectFilePath)
            {
                ServerName = ServerName,
                DatabaseName = DatabaseName
            };
        }
        
        /// <summary>
        /// Parses the TOML project through TomlProjectLoader.Get and keeps only SchemaModelPath. It
        /// throws FileNotFoundException when ProjectFilePath does not exist.
        /// </summary>
        public FolderDataSource ToFolderDataSource()
        {
            var tomlLoader = new TomlProjectLoader();
            var project = tomlLoader.Get(ProjectFilePath);
            return new FolderDataSource(project.SchemaModelPath);
        }
    }
}
