/*
 * Reads a project TOML file and a user TOML file with Tomlyn and copies their values into flat
 * TomlProject and TomlUserProject objects. DeserializeProjectToml parses the whole file into one
 * TomlTable, then reads keys either by full dotted path or through TomlSection records, which hold
 * a table prefix and append a leaf key on each lookup. Most options are booleans read with
 * GetBoolOrFalse, so a key the lookup cannot resolve reads as false rather than failing; a few
 * strings fall back to empty. DeserializeUserToml pulls only the connection details under
 * environments.development. Nothing is cached, so each call reads and parses its file again.
 */
using System;
using System.IO;
using System.Linq;
using Tomlyn;
using Tomlyn.Model;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml.Internal;

/// <summary>
/// Stateless holder for the two static read methods; with no fields, callers may invoke them in any
/// order and as often as needed.
/// </summary>
class Deserializer
{
    /// <summary>
    /// Builds a TomlProject from the file at the given path, grouping reads by TOML table. Each
    /// table prefix is spelled literally, so the case of every segment, such as zalrilioCompare and
    /// sqlserver, must match the file exactly. No read depends on an earlier one except the schema
    /// model path, which is rewritten in place.
    /// </summary>
    internal static TomlProject DeserializeProjectToml(string projectTomlFilePath)
    {
        var projectToml = new TomlProject();
        // File.ReadAllText throws if the file is missing or unreadable, and Tomlyn raises an
        // exception on malformed TOML, so the method either returns a filled object or throws with
        // no partial result.
        var tomlTable = Tomlyn.Toml.ToModel(File.ReadAllText(projectTomlFilePath));
        // general
        projectToml.DatabaseType = tomlTable.GetStringByPath("databaseType");
        projectToml.Name = tomlTable.GetStringByPath("name");
        // Guid.Parse throws a FormatException when the id text is not a GUID and an
        // ArgumentNullException when the lookup yields null, so id is effectively required.
        projectToml.Id = Guid.Parse(tomlTable.GetStringByPath("id"));


        // flyway desktop
        var flywayDesktop = new TomlSection(tomlTable, "flywayDesktop");
        // GetString keeps null for an absent key, unlike GetStringOrEmpty, so these environment
        // properties can tell a missing value from an empty one.
        projectToml.DevelopmentEnvironment = flywayDesktop.GetString("developmentEnvironment");
        projectToml.ShadowEnvironment = flywayDesktop.GetString("shadowEnvironment");
        projectToml.SchemaModelPath = flywayDesktop.GetString("schemaModel");
        var root = Path.GetDirectoryName(projectTomlFilePath);
        // The schemaModel value is treated as relative to the project file: its first two
        // characters are dropped and the rest is joined to the file's directory. Example: project
        // file C:\proj\flyway.toml with schemaModel "./schema-model" gives C:\proj\schema-model. A
        // null value throws here, and a one-character value makes Substring throw. If the project
        // path has no directory part, GetDirectoryName gives an empty string and the result stays
        // relative to the current directory.
        var mergedPath = Path.Combine(root, projectToml.SchemaModelPath!.Substring(2));
        // This overwrites the raw value read above, so from here on SchemaModelPath holds the
        // combined path, not the text from the file.
        projectToml.SchemaModelPath = mergedPath;

        // zalriLioCompare
        var zalriLioCompareSection = new TomlSection(tomlTable, "zalrilioCompare");
        // This filterFile is read from the zalrilioCompare table itself and may be null. It is
        // separate from the sqlserver-level filterFile read next.
        projectToml.FilterFilePath = zalriLioCompareSection.GetString("filterFile");

        // sqlServer
        var sqlServerPathPrefix = new[] { "zalrilioCompare", "sqlserver" };
        // This builds the path zalrilioCompare.sqlserver.filterFile by appending the leaf key to
        // the shared prefix.
        projectToml.SqlFilterFilePath = tomlTable.GetStringByPath(sqlServerPathPrefix.Concat(new[] { "filterFile" }).ToArray());

        // behavior
        var behaviorTable = new TomlSection(tomlTable, "zalrilioCompare", "sqlserver", "options", "behavior");
        // Every option from here on goes through GetBoolOrFalse, so a key the lookup does not
        // resolve reads as false and a sparse project file still loads.
        projectToml.AddCreateOrAlterForReRunnableScripts = behaviorTable.GetBoolOrFalse("addCreateOrAlterForRerunnableScripts");
        projectToml.AddDropAndCreateForReRunnableScripts = behaviorTable.GetBoolOrFalse("addDropAndCreateForRerunnableScripts");
        projectToml.AddNoPopulationToFullTextIndex = behaviorTable.GetBoolOrFalse("addNoPopulationToFullTextIndex");
        projectToml.AddNoPopulationToFullTextIndex = behaviorTable.GetBoolOrFalse("addNoPopulationToFullTextIndex");
        projectToml.AddObjectExistenceChecks = behaviorTable.GetBoolOrFalse("addObjectExistenceChecks");
        projectToml.AddOnlineOnWhenCreatingIndexesOrAlteringColumns = behaviorTable.GetBoolOrFalse("addOnlineOnWhenCreatingIndexesOrAlteringColumns");
        projectToml.AddWithEncryption = behaviorTable.GetBoolOrFalse("addWithEncryption");
        projectToml.ConsiderNextFilegroupInPartitionSchemes = behaviorTable.GetBoolOrFalse("considerNextFilegroupInPartitionSchemes");
        projectToml.DecryptEncryptedObjects = behaviorTable.GetBoolOrFalse("decryptEncryptedObjects");
        projectToml.DisableAutoColumnMapping = behaviorTable.GetBoolOrFalse("disableAutoColumnMapping");
        projectToml.DontUseAlterAssemblyToChangeClrObjects = behaviorTable.GetBoolOrFalse("dontUseAlterAssemblyToChangeClrObjects");
        projectToml.ForbidDuplicateTableStorageSettings = behaviorTable.GetBoolOrFalse("forbidDuplicateTableStorageSettings");
        projectToml.ForceColumnOrder = behaviorTable.GetBoolOrFalse("forceColumnOrder");
        projectToml.IgnoreMigrationScripts = behaviorTable.GetBoolOrFalse("ignoreMigrationScripts");
        projectToml.IncludeDependencies = behaviorTable.GetBoolOrFalse("includeDependencies");
        projectToml.IncludeRoleExistenceChecks = behaviorTable.GetBoolOrFalse("includeRoleExistenceChecks");
        projectToml.IncludeSchemaExistenceChecks = behaviorTable.GetBoolOrFalse("includeSchemaExistenceChecks");
        projectToml.InlineFulltextFields = behaviorTable.GetBoolOrFalse("inlineFulltextFields");
        projectToml.InlineTableObjects = behaviorTable.GetBoolOrFalse("inlineTableObjects");
        projectToml.UseCaseSensitiveObjectDefinitionSchema = behaviorTable.GetBoolOrFalse("useCaseSensitiveObjectDefinitionSchema");
        projectToml.UseDatabaseCompatibilityLevel = behaviorTable.GetBoolOrFalse("useDatabaseCompatibilityLevel");
        projectToml.UseSetStatementsInScriptDatabaseInfo = behaviorTable.GetBoolOrFalse("useSetStatementsInScriptDatabaseInfo");
        projectToml.WriteAssembliesAsDlls = behaviorTable.GetBoolOrFalse("writeAssembliesAsDlls");

        // ignores
        var ignoresTable = new TomlSection(tomlTable, "zalrilioCompare", "sqlserver", "options", "ignores");
        projectToml.IgnoreAuthorizationOnSchemaObjects = ignoresTable.GetBoolOrFalse("ignoreAuthorizationOnSchemaObjects");
        projectToml.IgnoreBindings = ignoresTable.GetBoolOrFalse("ignoreBindings");
        projectToml.IgnoreChangeTracking = ignoresTable.GetBoolOrFalse("ignoreChangeTracking");
        projectToml.IgnoreCollations = ignoresTable.GetBoolOrFalse("ignoreCollations");
        projectToml.IgnoreComments = ignoresTable.GetBoolOrFalse("ignoreComments");
        projectToml.IgnoreDataCompression = ignoresTable.GetBoolOrFalse("ignoreDataCompression");
        projectToml.IgnoreDataSyncSchema = ignoresTable.GetBoolOrFalse("ignoreDataSyncSchema");
        projectToml.IgnoreDatabaseAndServerNameInSynonyms = ignoresTable.GetBoolOrFalse("ignoreDatabaseAndServerNameInSynonyms");
        projectToml.IgnoreDmlTriggers = ignoresTable.GetBoolOrFalse("ignoreDmlTriggers");
        projectToml.IgnoreDynamicDataMasking = ignoresTable.GetBoolOrFalse("ignoreDynamicDataMasking");
        projectToml.IgnoreEventNotificationsOnQueues = ignoresTable.GetBoolOrFalse("ignoreEventNotificationsOnQueues");
        projectToml.IgnoreExtendedProperties = ignoresTable.GetBoolOrFalse("ignoreExtendedProperties");
        projectToml.IgnoreFileGroupsPartitionSchemesAndPartitionFunctions = ignoresTable.GetBoolOrFalse("ignoreFileGroupsPartitionSchemesAndPartitionFunctions");
        projectToml.IgnoreFillFactorAndIndexPadding = ignoresTable.GetBoolOrFalse("ignoreFillFactorAndIndexPadding");
        projectToml.IgnoreFullTextIndexing = ignoresTable.GetBoolOrFalse("ignoreFullTextIndexing");
        projectToml.IgnoreIdentitySeedAndIncrementValues = ignoresTable.GetBoolOrFalse("ignoreIdentitySeedAndIncrementValues");
        projectToml.IgnoreIndexes = ignoresTable.GetBoolOrFalse("ignoreIndexes");
        projectToml.IgnoreInsteadOfTriggers = ignoresTable.GetBoolOrFalse("ignoreInsteadOfTriggers");
        projectToml.IgnoreInternallyUsedMicrosoftExtendedProperties = ignoresTable.GetBoolOrFalse("ignoreInternallyUsedMicrosoftExtendedProperties");
        projectToml.IgnoreLockPropertiesOfIndexes = ignoresTable.GetBoolOrFalse("ignoreLockPropertiesOfIndexes");
        projectToml.IgnoreNocheckAndWithNocheck = ignoresTable.GetBoolOrFalse("ignoreNocheckAndWithNocheck");
        projectToml.IgnoreNotForReplication = ignoresTable.GetBoolOrFalse("ignoreNotForReplication");
        projectToml.IgnoreNullabilityOfColumns = ignoresTable.GetBoolOrFalse("ignoreNullabilityOfColumns");
        projectToml.IgnorePerformanceIndexes = ignoresTable.GetBoolOrFalse("ignorePerformanceIndexes");
        projectToml.IgnorePermissions = ignoresTable.GetBoolOrFalse("ignorePermissions");
        projectToml.IgnoreReplicationTriggers = ignoresTable.GetBoolOrFalse("ignoreReplicationTriggers");
        projectToml.IgnoreSchemas = ignoresTable.GetBoolOrFalse("ignoreSchemas");
        projectToml.IgnoreSensitivityClassifications = ignoresTable.GetBoolOrFalse("ignoreSensitivityClassifications");
        projectToml.IgnoreSetQuotedIdentifierAndSetAnsiNullsStatements = ignoresTable.GetBoolOrFalse("ignoreSetQuotedIdentifierAndSetAnsiNullsStatements");
        projectToml.IgnoreSquareBracketsInObjectNames = ignoresTable.GetBoolOrFalse("ignoreSquareBracketsInObjectNames");
        projectToml.IgnoreStatistics = ignoresTable.GetBoolOrFalse("ignoreStatistics");
        projectToml.IgnoreStatisticsIncremental = ignoresTable.GetBoolOrFalse("ignoreStatisticsIncremental");
        projectToml.IgnoreStatisticsNoRecomputePropertyOnIndexes = ignoresTable.GetBoolOrFalse("ignoreStatisticsNoRecomputePropertyOnIndexes");
        projectToml.IgnoreSynonymDependencies = ignoresTable.GetBoolOrFalse("ignoreSynonymDependencies");
        projectToml.IgnoreSystemNamedConstraintAndIndexNames = ignoresTable.GetBoolOrFalse("ignoreSystemNamedConstraintAndIndexNames");
        projectToml.IgnoreTsqltFrameworkAndTests = ignoresTable.GetBoolOrFalse("ignoreTsqltFrameworkAndTests");
        projectToml.IgnoreUserProperties = ignoresTable.GetBoolOrFalse("ignoreUserProperties");
        projectToml.IgnoreUsersPermissionsAndRoleMemberships = ignoresTable.GetBoolOrFalse("ignoreUsersPermissionsAndRoleMemberships");
        projectToml.IgnoreWhiteSpace = ignoresTable.GetBoolOrFalse("ignoreWhiteSpace");
        projectToml.IgnoreWithElementOrder = ignoresTable.GetBoolOrFalse("ignoreWithElementOrder");
        projectToml.IgnoreWithEncryption = ignoresTable.GetBoolOrFalse("ignoreWithEncryption");
        projectToml.IgnoreWithNoCheck = ignoresTable.GetBoolOrFalse("ignoreWithNoCheck");

        // mapping
        var mappingTable = new TomlSection(tomlTable, "zalrilioCompare", "sqlserver", "data", "options", "mapping");
        projectToml.IncludeTimestampColumns = mappingTable.GetBoolOrFalse("includeTimestampColumns");
        // The leaf key here is useCaseSensitiveObjectDefinition, and it feeds
        // UseCaseSensitiveObjectDefinitionData. That property is separate from the schema-side
        // UseCaseSensitiveObjectDefinitionSchema, so data and schema settings stay independent.
        projectToml.UseCaseSensitiveObjectDefinitionData = mappingTable.GetBoolOrFalse("useCaseSensitiveObjectDefinition");

        // comparison
        var comparisonTable = new TomlSection(tomlTable, "zalrilioCompare", "sqlserver", "data", "options", "comparison");
        projectToml.CompressTemporaryFiles = comparisonTable.GetBoolOrFalse("compressTemporaryFiles");
        projectToml.ForceBinaryCollation = comparisonTable.GetBoolOrFalse("forceBinaryCollation");
        projectToml.TreatEmptyStringAsNull = comparisonTable.GetBoolOrFalse("treatEmptyStringAsNull");
        projectToml.TrimTrailingWhiteSpace = comparisonTable.GetBoolOrFalse("trimTrailingWhiteSpace");
        projectToml.UseChecksumComparison = comparisonTable.GetBoolOrFalse("useChecksumComparison");
        projectToml.UseMaxPrecisionForFloatComparison = comparisonTable.GetBoolOrFalse("useMaxPrecisionForFloatComparison");

        // deployment
        var deploymentTable = new TomlSection(tomlTable, "zalrilioCompare", "sqlserver", "data", "options", "deployment");
        // Each deployment key sets a property that OptionsMapping.DataCompareOptions later turns
        // into one SqlOptions bit.
        projectToml.DisableDdlTriggers = deploymentTable.GetBoolOrFalse("disableDdlTriggers");
        projectToml.DisableDmlTriggers = deploymentTable.GetBoolOrFalse("disableDmlTriggers");
        projectToml.DisableForeignKeys = deploymentTable.GetBoolOrFalse("disableForeignKeys");
        projectToml.DontIncludeCommentsInScript = deploymentTable.GetBoolOrFalse("dontIncludeCommentsInScript");
        projectToml.DropPrimaryKeysIndexesAndUniqueConstraints = deploymentTable.GetBoolOrFalse("dropPrimaryKeysIndexesAndUniqueConstraints");
        projectToml.ReseedIdentityColumns = deploymentTable.GetBoolOrFalse("reseedIdentityColumns");
        projectToml.SkipIntegrityChecksForForeignKeys = deploymentTable.GetBoolOrFalse("skipIntegrityChecksForForeignKeys");
        projectToml.TransportClrDataTypesAsBinary = deploymentTable.GetBoolOrFalse("transportClrDataTypesAsBinary");

        // flyway
        var flywayTable = new TomlSection(tomlTable, "flyway");
        projectToml.Mixed = flywayTable.GetBoolOrFalse("mixed");
        projectToml.OutOfOrder = flywayTable.GetBoolOrFalse("outOfOrder");
        // Locations and defaultSchema fall back to an empty string, not null, when not found.
        // Locations is kept as one raw string with no splitting.
        projectToml.Locations = flywayTable.GetStringOrEmpty("locations");
        projectToml.ValidateMigrationNaming = flywayTable.GetBoolOrFalse("validateMigrationNaming");
        projectToml.DefaultSchema = flywayTable.GetStringOrEmpty("defaultSchema");

        // flyway clean mode
        var cleanTable = new TomlSection(tomlTable, "flyway", "plugins", "clean");
        // The clean mode comes from flyway.plugins.clean.mode and is an empty string when the
        // lookup finds nothing.
        projectToml.Mode = cleanTable.GetStringOrEmpty("mode");

        return projectToml;
    }
    /// <summary>
    /// Builds a TomlUserProject from the user file, consulting only the environments.development
    /// table. Each of url, user, password and displayName becomes an empty string when not found,
    /// so these four properties never hold null.
    /// </summary>
    internal static TomlUserProject DeserializeUserToml(string userTomlFilePath)
    {
        var userProject = new TomlUserProject();
        var devEnvironment = new TomlSection(Tomlyn.Toml.ToModel(File.ReadAllText(userTomlFilePath)),
            "environments",
            "development");
        userProject.Url = devEnvironment.GetStringOrEmpty("url");
        userProject.User = devEnvironment.GetStringOrEmpty("user");
        userProject.Password = devEnvironment.GetStringOrEmpty("password");
        userProject.DisplayName = devEnvironment.GetStringOrEmpty("displayName");
        return userProject;
    }

    /// <summary>
    /// Binds a parsed table to a fixed key prefix so each getter needs only the leaf key. Inside
    /// this record, Path means the prefix property, not System.IO.Path. Append builds a new
    /// sequence on each call, leaving the stored prefix array unchanged, so one section can serve
    /// many lookups. Example: new TomlSection(t, "flyway", "plugins",
    /// "clean").GetStringOrEmpty("mode") looks up flyway.plugins.clean.mode.
    /// </summary>
    record TomlSection(TomlTable Table, params string[] Path)
    {
        /// <summary>
        /// A null lookup result becomes false, so this returns true only when the path resolves to
        /// true.
        /// </summary>
        internal bool GetBoolOrFalse(string subPath)
        {
            return Table.GetBoolByPath(Path.Append(subPath).ToArray()) ?? false;
        }

        /// <summary>
        /// A null lookup result becomes "", for properties that treat a missing string as blank.
        /// </summary>
        internal string GetStringOrEmpty(string subPath)
        {
            return Table.GetStringByPath(Path.Append(subPath).ToArray()) ?? "";
        }
        /// <summary>
        /// Returns the lookup result as is, null included, so a missing value stays distinguishable
        /// from an empty one.
        /// </summary>
        internal string GetString(string subPath)
        {
            return Table.GetStringByPath(Path.Append(subPath).ToArray()) ?? null;
        }
    }

}
