/*
 * Represents a read-only comparison source identified by a project file path, and stores that path
 * with its database and server names as version 1 serialized fields. Two instances count as the
 * same source only when their paths match, and IsValid asks the project reader to validate the
 * path each time it is read.
 */
using ZalriLio.Legacy.Serialization;


namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject;

public class ScaDataSource : IDataSource, IZalriLioSerializable
{
    private readonly IScaProjectReader m_ScaProjectReader;

    public string ServerName { get; set; } = "SCA Project";
    public string DatabaseName { get; set; } = "";

    public int Version
    {
        get { return 1; }
    }

    /// <summary>
    /// Leaves ProjectFilePath null until Deserialize fills it.
    /// </summary>
    public ScaDataSource()
    {
        m_ScaProjectReader = new ScaProjectReader();
    }

    public ScaDataSource(IScaProjectReader scaProjectReader, string projectFilePath)
    {
        ProjectFilePath = projectFilePath;
        m_ScaProjectReader = scaProjectReader;
    }

    public string ProjectFilePath { get; private set; }

    /// <summary>
    /// Only version 1 is read; any other version returns false without reading a field.
    /// </summary>
    public bool Deserialize(int versionId, ISerializeFormatter formatter)
    {
        if (versionId == 1)
        {
            ProjectFilePath = formatter.ReadString("ProjectFilePath");
            DatabaseName = formatter.ReadString("DatabaseName");
            ServerName = formatter.ReadString("ServerName");
            return true;
        }
        return false;
    }

    public void Serialize(ISerializeFormatter formatter)
    {
        formatter.Write("ProjectFilePath", ProjectFilePath);
        formatter.Write("DatabaseName", DatabaseName);
        formatter.Write("ServerName", ServerName);
    }

    public bool IsWriteable
    {
        get { return false; }
    }

    /// <summary>
    /// True for any source of another type or with another path; the server and database names are
    /// ignored.
    /// </summary>
    public bool IsDifferentSource(IDataSource newDataSource)
    {
        var ds = newDataSource as ScaDataSource;
        return ds == null || ds.ProjectFilePath != ProjectFilePath;
    }

    /// <summary>
    /// The copy shares this instance's reader rather than creating a new one.
    /// </summary>
    public IDataSource Clone()
    {
        return new ScaDataSource(m_ScaProjectReader, ProjectFilePath)
        {
            ServerName = ServerName,
            DatabaseName = DatabaseName
        };
    }

    public bool IsValid
    {
        // Not cached: each read validates the project file again through the reader.
        get { return m_ScaProjectReader.ValidateScaProject(ProjectFilePath).IsValidProject; }
    }

    public string FurId
    {
        get { return "sca"; }
    }
}
