/*
 * Converts a deserialized TomlProject into the engine's option values: one Options value for
 * schema comparison and one EngineDataCompareOptions for data comparison. Schema options are
 * chained from Options.Default through SetOption, which acts only when a setting is true. Data
 * options are built as three dictionaries from flag to bool and collapsed by
 * FlagHelpers.ToOptions, where a false entry clears its bit. A false setting can therefore switch
 * off a data default but leaves a schema option already present in Options.Default untouched.
 */
using System.Collections.Generic;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml.Internal;

internal static class OptionsMapping
{
    /// <summary>
    /// Pairs each TomlProject property with an Options member, one call per pair. The pairing is
    /// fixed by this chain, not by matching names, and several names differ:
    /// DisableAutoColumnMapping sets NoAutoColumnMapping and IgnoreDmlTriggers sets IgnoreTriggers.
    /// A property added to TomlProject has no effect on schema comparison until a call is added
    /// here.
    /// </summary>
    internal static Options SchemaCompareOptions(TomlProject tomlProject)
    {
        // Each SetOption receives the value returned by the previous call, so the result is
        // Options.Default combined through Plus with every option whose setting is true.
        return Options.Default
            .SetOption(Options.CreateOrAlterInsteadOfAlter, tomlProject.AddCreateOrAlterForReRunnableScripts)
            .SetOption(Options.DropAndCreateInsteadOfAlter, tomlProject.AddDropAndCreateForReRunnableScripts)
            .SetOption(Options.AddNoPopulation, tomlProject.AddNoPopulationToFullTextIndex)
            .SetOption(Options.ObjectExistenceChecks, tomlProject.AddObjectExistenceChecks)
            .SetOption(Options.AddOnlineOn, tomlProject.AddOnlineOnWhenCreatingIndexesOrAlteringColumns)
            .SetOption(Options.AddWithEncryption, tomlProject.AddWithEncryption)
            .SetOption(Options.ConsiderNextFilegroupInPartitionSchemes, tomlProject.ConsiderNextFilegroupInPartitionSchemes)
            .SetOption(Options.DecryptPost2kEncryptedObjects, tomlProject.DecryptEncryptedObjects)
            .SetOption(Options.NoAutoColumnMapping, tomlProject.DisableAutoColumnMapping)
            .SetOption(Options.UseClrUdtToStringForClrMigration, tomlProject.DontUseAlterAssemblyToChangeClrObjects)
            .SetOption(Options.ForbidDuplicateTableStorageSettings, tomlProject.ForbidDuplicateTableStorageSettings)
            .SetOption(Options.ForceColumnOrder, tomlProject.ForceColumnOrder)
            .SetOption(Options.IgnoreMigrationScripts, tomlProject.IgnoreMigrationScripts)
            .SetOption(Options.IncludeDependencies, tomlProject.IncludeDependencies)
            .SetOption(Options.RoleExistenceChecks, tomlProject.IncludeRoleExistenceChecks)
            .SetOption(Options.SchemaExistenceChecks, tomlProject.IncludeSchemaExistenceChecks)
            .SetOption(Options.InlineFulltextFields, tomlProject.InlineFulltextFields)
            .SetOption(Options.InlineTableObjects, tomlProject.InlineTableObjects)
            .SetOption(Options.CaseSensitiveObjectDefinition, tomlProject.UseCaseSensitiveObjectDefinitionSchema)
            .SetOption(Options.UseCompatibilityLevel, tomlProject.UseDatabaseCompatibilityLevel)
            .SetOption(Options.UseSetStatementsInScriptDatabaseInfo, tomlProject.UseSetStatementsInScriptDatabaseInfo)
            .SetOption(Options.WriteAssembliesAsDlls, tomlProject.WriteAssembliesAsDlls)
            .SetOption(Options.IgnoreSchemaObjectAuthorization, tomlProject.IgnoreAuthorizationOnSchemaObjects)
            .SetOption(Options.IgnoreBindings, tomlProject.IgnoreBindings)
            .SetOption(Options.IgnoreChangeTracking, tomlProject.IgnoreChangeTracking)
            .SetOption(Options.IgnoreCollations, tomlProject.IgnoreCollations)
            .SetOption(Options.IgnoreComments, tomlProject.IgnoreComments)
            .SetOption(Options.IgnoreDataCompression, tomlProject.IgnoreDataCompression)
            .SetOption(Options.IgnoreDataSyncSchema, tomlProject.IgnoreDataSyncSchema)
            .SetOption(Options.IgnoreDatabaseAndServerName, tomlProject.IgnoreDatabaseAndServerNameInSynonyms)
            .SetOption(Options.IgnoreTriggers, tomlProject.IgnoreDmlTriggers)
            .SetOption(Options.IgnoreDynamicDataMasking, tomlProject.IgnoreDynamicDataMasking)
            .SetOption(Options.IgnoreQueueEventNotifications, tomlProject.IgnoreEventNotificationsOnQueues)
            .SetOption(Options.IgnoreExtendedProperties, tomlProject.IgnoreExtendedProperties)
            .SetOption(Options.IgnoreFileGroups, tomlProject.IgnoreFileGroupsPartitionSchemesAndPartitionFunctions)
            .SetOption(Options.IgnoreFillFactor, tomlProject.IgnoreFillFactorAndIndexPadding)
            .SetOption(Options.IgnoreFullTextIndexing, tomlProject.IgnoreFullTextIndexing)
            .SetOption(Options.IgnoreIdentitySeedAndIncrement, tomlProject.IgnoreIdentitySeedAndIncrementValues)
            .SetOption(Options.IgnoreIndexes, tomlProject.IgnoreIndexes)
            .SetOption(Options.IgnoreInsteadOfTriggers, tomlProject.IgnoreInsteadOfTriggers)
            .SetOption(Options.IgnoreInternallyUsedMicrosoftExtendedProperties, tomlProject.IgnoreInternallyUsedMicrosoftExtendedProperties)
            .SetOption(Options.IgnoreIndexLockProperties, tomlProject.IgnoreLockPropertiesOfIndexes)
            .SetOption(Options.IgnoreNocheckAndWithNocheck, tomlProject.IgnoreNocheckAndWithNocheck)
            .SetOption(Options.IgnoreNotForReplication, tomlProject.IgnoreNotForReplication)
            .SetOption(Options.IgnoreNullability, tomlProject.IgnoreNullabilityOfColumns)
            .SetOption(Options.IgnorePerformanceIndexes, tomlProject.IgnorePerformanceIndexes)
            .SetOption(Options.IgnorePermissions, tomlProject.IgnorePermissions)
            .SetOption(Options.IgnoreReplicationTriggers, tomlProject.IgnoreReplicationTriggers)
            .SetOption(Options.IgnoreSensitivityClassification, tomlProject.IgnoreSensitivityClassifications)
            .SetOption(Options.IgnoreQuotedIdentifiersAndAnsiNullSettings, tomlProject.IgnoreSetQuotedIdentifierAndSetAnsiNullsStatements)
            .SetOption(Options.IgnoreSquareBrackets, tomlProject.IgnoreSquareBracketsInObjectNames)
            .SetOption(Options.IgnoreStatistics, tomlProject.IgnoreStatistics)
            .SetOption(Options.IgnoreStatisticsIncremental, tomlProject.IgnoreStatisticsIncremental)
            .SetOption(Options.IgnoreStatisticsNorecompute, tomlProject.IgnoreStatisticsNoRecomputePropertyOnIndexes)
            .SetOption(Options.IgnoreSynonymDependencies, tomlProject.IgnoreSynonymDependencies)
            .SetOption(Options.IgnoreSystemNamedConstraintNames, tomlProject.IgnoreSystemNamedConstraintAndIndexNames)
            .SetOption(Options.IgnoreTSQLT, tomlProject.IgnoreTsqltFrameworkAndTests)
            .SetOption(Options.IgnoreUserProperties, tomlProject.IgnoreUserProperties)
            .SetOption(Options.IgnoreUsers, tomlProject.IgnoreUsersPermissionsAndRoleMemberships)
            .SetOption(Options.IgnoreWhiteSpace, tomlProject.IgnoreWhiteSpace)
            .SetOption(Options.IgnoreWithElementOrder, tomlProject.IgnoreWithElementOrder)
            .SetOption(Options.IgnoreWithEncryption, tomlProject.IgnoreWithEncryption)
            .SetOption(Options.IgnoreWithNocheck, tomlProject.IgnoreWithNoCheck);
    }
    /// <summary>
    /// Extension used for the chaining in SchemaCompareOptions. When enabled is false it returns
    /// currentOptions unchanged, so it cannot turn off an option that is already present.
    /// </summary>
    private static Options SetOption(this Options currentOptions, Options option, bool enabled)
    {
        return enabled ?  currentOptions.Plus(option) : currentOptions;
    }

    /// <summary>
    /// Builds the data-compare options from three groups of settings. Unlike SetOption, every
    /// listed entry is applied both ways, starting from each enum's Default: true sets its bit and
    /// false clears it. Bits not listed keep their default state.
    /// </summary>
    internal static EngineDataCompareOptions DataCompareOptions(TomlProject tomlProject)
    {
        // Example: with IncludeTimestampColumns true and UseCaseSensitiveObjectDefinitionData
        // false, the result is MappingOptions.Default with the timestamp bit set and the
        // case-sensitive bit cleared.
        var mappingOptions = new Dictionary<MappingOptions, bool>()
        {
            [MappingOptions.IncludeTimestampColumns] = tomlProject.IncludeTimestampColumns,
            [MappingOptions.CaseSensitiveObjectDefinition] = tomlProject.UseCaseSensitiveObjectDefinitionData
        }.ToOptions();

        // Six comparison flags; TrimTrailingWhiteSpace feeds TrimTrailingSpaces and
        // UseMaxPrecisionForFloatComparison feeds UseFullPrecisionForComparison.
        var comparisonkOptions = new Dictionary<ComparisonOptions, bool>()
        {
            [ComparisonOptions.CompressTemporaryFiles] = tomlProject.CompressTemporaryFiles,
            [ComparisonOptions.ForceBinaryCollation] = tomlProject.ForceBinaryCollation,
            [ComparisonOptions.TreatEmptyStringAsNull] = tomlProject.TreatEmptyStringAsNull,
            [ComparisonOptions.TrimTrailingSpaces] = tomlProject.TrimTrailingWhiteSpace,
            [ComparisonOptions.UseChecksumComparison] = tomlProject.UseChecksumComparison,
            [ComparisonOptions.UseFullPrecisionForComparison] = tomlProject.UseMaxPrecisionForFloatComparison
        }.ToOptions();

        // Deployment settings become SqlOptions bits. The DML setting goes to DisableTriggers and
        // the DDL setting to DDLTriggerDisable, so the two trigger settings stay separate.
        var sqlOptions = new Dictionary<SqlOptions, bool>()
        {
            [SqlOptions.DisableTriggers] = tomlProject.DisableDmlTriggers,
            [SqlOptions.DDLTriggerDisable] = tomlProject.DisableDdlTriggers,
            [SqlOptions.DisableKeys] = tomlProject.DisableForeignKeys,
            [SqlOptions.DontOutputComments] = tomlProject.DontIncludeCommentsInScript,
            [SqlOptions.DropConstraintsAndIndexes] = tomlProject.DropPrimaryKeysIndexesAndUniqueConstraints,
            [SqlOptions.ReseedIdentity] = tomlProject.ReseedIdentityColumns,
            [SqlOptions.SkipFkChecks] = tomlProject.SkipIntegrityChecksForForeignKeys,
            [SqlOptions.TransportCLRBinary] = tomlProject.TransportClrDataTypesAsBinary
        }.ToOptions();
        // The three combined values are passed in the order mapping, comparison, SQL.
        return new EngineDataCompareOptions(mappingOptions, comparisonkOptions, sqlOptions);
    }
}
