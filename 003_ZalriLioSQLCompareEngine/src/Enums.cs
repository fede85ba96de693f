/*
 * Declares the engine's shared enumerations. Two legacy action enums are kept only so that old
 * saved projects can still be read. The rest cover authentication, grouping, view and
 * sync-direction choices, plus three [Flags] sets (ComparisonOptions, SessionSettings, SqlOptions)
 * whose bits are combined with | and tested with & or HasFlag. Most members take implicit values
 * counting up from 0 in declaration order, so that order is part of their integer form. The flag
 * enums build their Default members from other bits, which fixes what a caller gets by passing
 * Default.
 */
using System;
using System.ComponentModel;

namespace ZalriLio.SQLCompare.Engine
{

    #region enum UserAction

#pragma warning disable CS0618
    // On the next major version this can just be removed
    [EditorBrowsable(EditorBrowsableState.Never)]
    [Obsolete("This should only be used when deserializing old SC projects")]
    public enum UserAction
    {
        /// <summary>
        /// Implicit numbering gives None 0 through DeselectObjectType 10. These values are read
        /// back from old projects, so inserting or reordering members would change what existing
        /// data maps to.
        /// </summary>
        None,

        SelectAll,
        SelectItem,
        DeselectAll,
        DeselectItem,
        DeselectGroup,
        SelectGroup,

        MapOwners,
        UnmapOwners,
        SelectObjectType,
        DeselectObjectType,
    }
#pragma warning restore CS0618

    #endregion

    #region enum SelectTableEventAction

    /// <summary>
    /// The type and each member are hidden from editor completion but stay public and usable.
    /// Member values run from 0 to 18 in declaration order.
    /// </summary>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public enum SelectTableEventAction
    {
        [EditorBrowsable(EditorBrowsableState.Never)]
        None,
        [EditorBrowsable(EditorBrowsableState.Never)]
        SelectAll,
        [EditorBrowsable(EditorBrowsableState.Never)]
        SelectItem,
        [EditorBrowsable(EditorBrowsableState.Never)]

        DeselectAll,
        [EditorBrowsable(EditorBrowsableState.Never)]

        DeselectItem,
        [EditorBrowsable(EditorBrowsableState.Never)]

        SelectColumn,
        [EditorBrowsable(EditorBrowsableState.Never)]

        DeselectColumn,
        [EditorBrowsable(EditorBrowsableState.Never)]

        UseKey,
        [EditorBrowsable(EditorBrowsableState.Never)]

        UseCustomKey,
        [EditorBrowsable(EditorBrowsableState.Never)]

        SelectColumnAsKey,
        [EditorBrowsable(EditorBrowsableState.Never)]

        DeselectColumnAsKey,
        [EditorBrowsable(EditorBrowsableState.Never)]

        SetLeftWhereClause,
        [EditorBrowsable(EditorBrowsableState.Never)]

        SetRightWhereClause,
        [EditorBrowsable(EditorBrowsableState.Never)]

        MapTables,
        [EditorBrowsable(EditorBrowsableState.Never)]

        UnmapTables,
        [EditorBrowsable(EditorBrowsableState.Never)]

        MapColumn,
        [EditorBrowsable(EditorBrowsableState.Never)]

        UnmapColumns,
        [EditorBrowsable(EditorBrowsableState.Never)]

        MapOwners,
        [EditorBrowsable(EditorBrowsableState.Never)]

        UnmapOwners
    }

    #endregion

    /// <summary>
    /// WindowsIntegrated is 0 and SqlPassword 1, and the three Entra members follow as 2 to 4. An
    /// uninitialised field of this type therefore means WindowsIntegrated.
    /// </summary>
    public enum AuthenticationType
    {
        WindowsIntegrated,
        SqlPassword,

        //EntraID
        MicrosoftEntraIntegrated,
        MicrosoftEntraPassword,
        MicrosoftEntraWithMfa
    }

    public enum DataCompareGroupingStyle
    {
        /// <summary>
        /// Instructs the results to be grouped by Identical Records, 
        /// Records Only In One, 
        /// Records Only In Two and 
        /// Different Records.
        /// </summary>
        Comparison,

        /// <summary>
        /// Instructs the results to be grouped by only Tables.
        /// </summary>
        Flat
    }

    /// <summary>
    /// Stored in a byte: the four bars take 0 to 3 and Max is 4, one past the last bar, so it
    /// equals the number of real bars.
    /// </summary>
    public enum GroupingBars : byte
    {
        OnlyInOne,
        OnlyInTwo,
        Different,
        Identical,
        Max
    }

    public enum GroupingStyle
    {
        Comparison, ObjectType, Flat
    }

    [Flags]
    public enum ComparisonOptions
    {
        /// <summary>
        /// Default and None share 0, so they are the same value, and HasFlag with either is true
        /// for every value. Each other member is a distinct bit, e.g. TrimTrailingSpaces |
        /// TreatEmptyStringAsNull gives 0x11.
        /// </summary>
        Default = 0x0,
        None = 0x0,
        TrimTrailingSpaces = 0x00000001,
        ForceBinaryCollation = 0x00000002,
        UseChecksumComparison = 0x00000004,
        CompressTemporaryFiles = 0x8,
        TreatEmptyStringAsNull = 0x10,
        UseFullPrecisionForComparison = 0x20
    }

    [Flags]
    public enum SessionSettings
    {
        None = 0,
        IncludeIdenticalRecords = 0x1,
        IncludeDifferentRecords = 0x2,
        IncludeRecordsInOne = 0x4,
        IncludeRecordsInTwo = 0x8,

        /// <summary>
        /// AllIncludes sets the four low bits, 0x1|0x2|0x4|0x8 = 0xF. Default equals it, so a
        /// default session keeps every record category but neither reader bit.
        /// </summary>
        AllIncludes = IncludeIdenticalRecords |
                IncludeDifferentRecords |
                IncludeRecordsInOne |
                IncludeRecordsInTwo,

        /// <summary>
        /// The reader bits sit above the include bits, so they can be added without disturbing
        /// them, e.g. Default | UseDotNETSQLDataReader = 0x1F.
        /// </summary>
        UseDotNETSQLDataReader = 0x10,

        UseLargeBlobSQLDataReader = 0x20,

        Default = AllIncludes
    }

    [Flags]
    public enum SqlOptions
    {
        /// <summary>
        /// Default is declared before the bits it uses, which C# allows. It evaluates to 0x08 |
        /// 0x02 = 0x0A, so passing Default turns on the comment header and DisableKeys and leaves
        /// every other option off.
        /// </summary>
        Default = OutputCommentHeader | DisableKeys,

        None = 0,
        DisableTriggers = 0x01,
        DisableKeys = 0x02,
        DropConstraintsAndIndexes = 0x04,

        OutputCommentHeader = 0x08,
        DontUseTransactions = 0x10,

        TransportCLRBinary = 0x20,

        DDLTriggerDisable = 0x40,

        DontOutputComments = 0x80,

        ReseedIdentity = 0x100,

        SkipFkChecks = 0x400,

        AddDatabaseUseStatement = 0x800,
    }

    public enum SynchronizationDirection
    {
        /// <summary>
        /// Synchronizes the source object so it is the same as the 
        /// destination object.
        /// </summary>
        From1To2,

        /// <summary>
        /// Synchronizes the destination object so it is the same as 
        /// the source object.
        /// </summary>
        From2To1
    }

    /// <summary>
    /// Values are pinned explicitly and stored in a byte, so they stay fixed even if members are
    /// reordered.
    /// </summary>
    public enum ViewMode : byte
    {
        None=0,
        TypeOfDifference=1,
        TypeOfObject=2
    }
}
