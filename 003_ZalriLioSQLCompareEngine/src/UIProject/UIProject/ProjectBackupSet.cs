/*
 * Stores the header details of one backup set and reads and writes them as named fields through
 * the legacy serializer, implementing IBackupSet over the loaded values. The details are names,
 * start date, type, GUIDs, log sequence numbers, size and two flags. Deserialize fills the
 * properties from the formatter, and Serialize writes them back in the version 5 layout, with
 * GUIDs as strings and unsigned numbers cast to signed integers.
 */
using System;
using ZalriLio.BackupReaderInterfaces;
using ZalriLio.Legacy.Serialization;


namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject;

internal class ProjectBackupSet : IBackupSet, IZalriLioSerializable
{
    /// <summary>
    /// Stored as GUID strings and parsed back with new Guid, which throws on a null or malformed
    /// value.
    /// </summary>
    private Guid m_BindingID;
    private Guid m_DifferentialBaseGuid;
    private Guid m_FamilyID;
    private uint m_RaidSequenceNumber;

    public ProjectBackupSet()
    {
    }

    public string CheckpointLsn { get; private set; }
    public string FullBackupLsn { get; private set; }

    /// <summary>
    /// The Encrypted field is present only from version 4 and Incomplete only from version 5; with
    /// older data both stay false.
    /// </summary>
    public bool Deserialize(int versionId, ISerializeFormatter formatter)
    {
        Name = formatter.ReadString("BackupSetName");
        DatabaseName = formatter.ReadString("DatabaseName");
        ServerName = formatter.ReadString("ServerName");
        StartDate = formatter.ReadDateTime("StartDate");
        BackupType = (BackupType) formatter.ReadInt("BackupType");
        var tmp = formatter.ReadString("BindingID");
        m_BindingID = new Guid(tmp);
        tmp = formatter.ReadString("DifferentialBaseGuid");
        m_DifferentialBaseGuid = new Guid(tmp);
        tmp = formatter.ReadString("FamilyID");
        m_FamilyID = new Guid(tmp);
        // Written as a long but read with ReadInt and then cast to uint.
        m_RaidSequenceNumber = (uint) formatter.ReadInt("RaidSequenceNumber");
        FirstLsn = formatter.ReadString("FirstLsn");
        LastLsn = formatter.ReadString("LastLsn");
        CheckpointLsn = formatter.ReadString("CheckpointLsn");
        FullBackupLsn = formatter.ReadString("FullLsn");
        // With unchecked conversions, the long round-trips all 64 bits, so a size above
        // long.MaxValue is stored as a negative number and reads back as the same ulong.
        Size = (ulong) formatter.ReadInt64("Size");
        Encrypted = false;
        if (versionId >= 4)
        {
            Encrypted = formatter.ReadBool("Encrypted");
        }
        if (versionId >= 5)
        {
            IsIncomplete = formatter.ReadBool("Incomplete");
        }
        // Reports the current version 5, because Serialize always writes every field that
        // version expects.
        Version = 5;
        return true;
    }

    public void Serialize(ISerializeFormatter formatter)
    {
        formatter.Write("BackupSetName", Name);
        formatter.Write("DatabaseName", DatabaseName);
        formatter.Write("ServerName", ServerName);
        formatter.Write("StartDate", StartDate);
        formatter.Write("BackupType", (int) BackupType);
        formatter.Write("BindingID", m_BindingID.ToString());
        formatter.Write("DifferentialBaseGuid", m_DifferentialBaseGuid.ToString());
        formatter.Write("FamilyID", m_FamilyID.ToString());
        formatter.Write("RaidSequenceNumber", (long) m_RaidSequenceNumber);
        formatter.Write("FirstLsn", FirstLsn);
        formatter.Write("LastLsn", LastLsn);
        formatter.Write("CheckpointLsn", CheckpointLsn);
        formatter.Write("FullLsn", FullBackupLsn);
        formatter.Write("Size", (long) Size);
        formatter.Write("Encrypted", Encrypted);
        formatter.Write("Incomplete", IsIncomplete);
    }

    public bool Encrypted { get; set; }

    public bool IsIncomplete { get; set; }

    public int Version { get; private set; } = 5;

    public bool CanHandle
    {
        // True only for the Database and Log backup types when not encrypted; an encrypted Log
        // backup, for example, gives false.
        get { return (BackupType == BackupType.Database || BackupType == BackupType.Log) && !Encrypted; }
    }

    public string DatabaseName { get; private set; }
    public string ServerName { get; private set; }
    public DateTime StartDate { get; private set; }
    public DateTime EndDate { get; private set; }
    public BackupType BackupType { get; private set; }
    public string FirstLsn { get; private set; }
    public string LastLsn { get; private set; }
    public ulong Size { get; private set; }
    public string Name { get; private set; }
}
