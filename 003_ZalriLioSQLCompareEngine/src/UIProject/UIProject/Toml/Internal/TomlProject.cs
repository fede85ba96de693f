/*
 * Holds the values of a project's TOML file, and of a user's TOML file, as plain settable
 * properties with no constructor and no checks. A value that is never set keeps its default: false
 * for each bool, null for each string. Flags that sound related or opposed are independent
 * properties, so any combination can be stored.
 */
using System;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml.Internal;

/// <summary>
/// The settings of a project TOML file, as Deserializer reads them.
/// </summary>
internal class TomlProject
{
    /// <summary>
    /// Held as free text rather than an enum; this class accepts any value, including null.
    /// </summary>
    public string DatabaseType { get; set; }
    public string Name { get; set; }
    /// <summary>
    /// Stays an all-default Guid when never set; nothing here generates one.
    /// </summary>
    public Guid Id { get; set; }
    public string DevelopmentEnvironment { get; set; }
    public string ShadowEnvironment { get; set; }
    /// <summary>
    /// This path and the two filter paths are stored exactly as given. Nothing here checks that
    /// they exist or resolves relative paths.
    /// </summary>
    public string SchemaModelPath { get; set; }
    public string FilterFilePath { get; set; }
    public string SqlFilterFilePath { get; set; }
    /// <summary>
    /// This flag and AddDropAndCreateForReRunnableScripts are set separately, and nothing in this
    /// class keeps them exclusive, so both can be true at once.
    /// </summary>
    public bool AddCreateOrAlterForReRunnableScripts { get; set; }
    public bool AddDropAndCreateForReRunnableScripts { get; set; }
    public bool AddNoPopulationToFullTextIndex { get; set; }
    public bool AddObjectExistenceChecks { get; set; }
    public bool AddOnlineOnWhenCreatingIndexesOrAlteringColumns { get; set; }
    /// <summary>
    /// Independent of IgnoreWithEncryption further down; the two can hold any pair of values.
    /// </summary>
    public bool AddWithEncryption { get; set; }
    public bool ConsiderNextFilegroupInPartitionSchemes { get; set; }
    public bool DecryptEncryptedObjects { get; set; }
    public bool DisableAutoColumnMapping { get; set; }
    public bool DontUseAlterAssemblyToChangeClrObjects { get; set; }
    public bool ForbidDuplicateTableStorageSettings { get; set; }
    public bool ForceColumnOrder { get; set; }
    public bool IgnoreMigrationScripts { get; set; }
    public bool IncludeDependencies { get; set; }
    public bool IncludeRoleExistenceChecks { get; set; }
    public bool IncludeSchemaExistenceChecks { get; set; }
    public bool InlineFulltextFields { get; set; }
    public bool InlineTableObjects { get; set; }
    public bool UseCaseSensitiveObjectDefinitionSchema { get; set; }
    public bool UseDatabaseCompatibilityLevel { get; set; }
    public bool UseSetStatementsInScriptDatabaseInfo { get; set; }
    public bool WriteAssembliesAsDlls { get; set; }
    public bool IgnoreAuthorizationOnSchemaObjects { get; set; }
    public bool IgnoreBindings { get; set; }
    public bool IgnoreChangeTracking { get; set; }
    public bool IgnoreCollations { get; set; }
    public bool IgnoreComments { get; set; }
    public bool IgnoreDataCompression { get; set; }
    public bool IgnoreDataSyncSchema { get; set; }
    public bool IgnoreDatabaseAndServerNameInSynonyms { get; set; }
    /// <summary>
    /// A separate flag from DisableDmlTriggers below; setting one leaves the other unchanged.
    /// </summary>
    public bool IgnoreDmlTriggers { get; set; }
    public bool IgnoreDynamicDataMasking { get; set; }
    public bool IgnoreEventNotificationsOnQueues { get; set; }
    public bool IgnoreExtendedProperties { get; set; }
    public bool IgnoreFileGroupsPartitionSchemesAndPartitionFunctions { get; set; }
    public bool IgnoreFillFactorAndIndexPadding { get; set; }
    public bool IgnoreFullTextIndexing { get; set; }
    public bool IgnoreIdentitySeedAndIncrementValues { get; set; }
    /// <summary>
    /// IgnoreIndexes and IgnorePerformanceIndexes are separate flags, and neither implies the other
    /// here.
    /// </summary>
    public bool IgnoreIndexes { get; set; }
    public bool IgnoreInsteadOfTriggers { get; set; }
    public bool IgnoreInternallyUsedMicrosoftExtendedProperties { get; set; }
    public bool IgnoreLockPropertiesOfIndexes { get; set; }
    public bool IgnoreNocheckAndWithNocheck { get; set; }
    public bool IgnoreNotForReplication { get; set; }
    public bool IgnoreNullabilityOfColumns { get; set; }
    public bool IgnorePerformanceIndexes { get; set; }
    public bool IgnorePermissions { get; set; }
    public bool IgnoreReplicationTriggers { get; set; }
    public bool IgnoreSchemas { get; set; }
    public bool IgnoreSensitivityClassifications { get; set; }
    public bool IgnoreSetQuotedIdentifierAndSetAnsiNullsStatements { get; set; }
    public bool IgnoreSquareBracketsInObjectNames { get; set; }
    /// <summary>
    /// This flag and the two other statistics flags below are independent of one another.
    /// </summary>
    public bool IgnoreStatistics { get; set; }
    public bool IgnoreStatisticsIncremental { get; set; }
    public bool IgnoreStatisticsNoRecomputePropertyOnIndexes { get; set; }
    public bool IgnoreSynonymDependencies { get; set; }
    public bool IgnoreSystemNamedConstraintAndIndexNames { get; set; }
    public bool IgnoreTsqltFrameworkAndTests { get; set; }
    public bool IgnoreUserProperties { get; set; }
    public bool IgnoreUsersPermissionsAndRoleMemberships { get; set; }
    public bool IgnoreWhiteSpace { get; set; }
    public bool IgnoreWithElementOrder { get; set; }
    public bool IgnoreWithEncryption { get; set; }
    public bool IgnoreWithNoCheck { get; set; }
    public bool IncludeTimestampColumns { get; set; }
    public bool UseCaseSensitiveObjectDefinitionData { get; set; }
    public bool CompressTemporaryFiles { get; set; }
    public bool ForceBinaryCollation { get; set; }
    public bool TreatEmptyStringAsNull { get; set; }
    public bool TrimTrailingWhiteSpace { get; set; }
    public bool UseChecksumComparison { get; set; }
    public bool UseMaxPrecisionForFloatComparison { get; set; }
    /// <summary>
    /// DDL and DML triggers each have their own flag, so one can be set without the other.
    /// </summary>
    public bool DisableDdlTriggers { get; set; }
    public bool DisableDmlTriggers { get; set; }
    public bool DisableForeignKeys { get; set; }
    public bool DontIncludeCommentsInScript { get; set; }
    public bool DropPrimaryKeysIndexesAndUniqueConstraints { get; set; }
    public bool ReseedIdentityColumns { get; set; }
    public bool SkipIntegrityChecksForForeignKeys { get; set; }
    public bool TransportClrDataTypesAsBinary { get; set; }
    public bool Mixed { get; set; }
    public bool OutOfOrder { get; set; }
    /// <summary>
    /// Held as a single string rather than a list; this class does no splitting into separate
    /// locations.
    /// </summary>
    public string Locations { get; set; }
    public bool ValidateMigrationNaming { get; set; }
    /// <summary>
    /// Null when unset; no default schema is filled in here.
    /// </summary>
    public string DefaultSchema { get; set; }
    /// <summary>
    /// Free text like DatabaseType, with no set of allowed values enforced in this class.
    /// </summary>
    public string Mode { get; set; }
}

/// <summary>
/// The development environment of a user TOML file, as Deserializer reads it.
/// </summary>
internal class TomlUserProject
{
    public string Url { get; set; }
    public string User { get; set; }
    /// <summary>
    /// Kept as the plain string that was read; this class applies no encoding or masking.
    /// </summary>
    public string Password { get; set; }
    public string DisplayName { get; set; }
}
