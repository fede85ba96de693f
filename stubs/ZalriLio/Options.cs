// Stand-in for the schema-compare engine's options: an immutable set of named flags. The text
// form (project files) is the names separated by commas; the old 64-bit form has one bit per
// named option, in the order declared here (bit 0 = AddDatabaseUseStatement).
using System;
using System.Collections.Generic;
using System.Linq;

namespace ZalriLio.SQLCompare.Engine
{
    public class UnknownOptionException : Exception
    {
        public UnknownOptionException(string option) : base("Unknown option '" + option + "'.")
        {
        }
    }

    public sealed class Options
    {
        private static readonly List<string> s_Named = new List<string>();
        private readonly HashSet<string> names;

        private Options(IEnumerable<string> names)
        {
            this.names = new HashSet<string>(names, StringComparer.OrdinalIgnoreCase);
        }

        private static Options Named(string name)
        {
            s_Named.Add(name);
            return new Options(new[] { name });
        }

        public static readonly Options None = new Options(new string[0]);
        /// <summary>
        /// In this stub Default is the same empty set as None, while in the engine it holds the
        /// options that are on by default.
        /// </summary>
        public static readonly Options Default = None;
        public static readonly Options AddDatabaseUseStatement = Named("AddDatabaseUseStatement");
        public static readonly Options AddNoPopulation = Named("AddNoPopulation");
        public static readonly Options AddOnlineOn = Named("AddOnlineOn");
        public static readonly Options AddWithEncryption = Named("AddWithEncryption");
        public static readonly Options CaseSensitiveObjectDefinition = Named("CaseSensitiveObjectDefinition");
        public static readonly Options ConsiderNextFilegroupInPartitionSchemes = Named("ConsiderNextFilegroupInPartitionSchemes");
        public static readonly Options CreateOrAlterInsteadOfAlter = Named("CreateOrAlterInsteadOfAlter");
        public static readonly Options DecryptPost2kEncryptedObjects = Named("DecryptPost2kEncryptedObjects");
        public static readonly Options DisableAndReenableDdlTriggers = Named("DisableAndReenableDdlTriggers");
        public static readonly Options DoNotOutputCommentHeader = Named("DoNotOutputCommentHeader");
        public static readonly Options DropAndCreateInsteadOfAlter = Named("DropAndCreateInsteadOfAlter");
        public static readonly Options ForbidDuplicateTableStorageSettings = Named("ForbidDuplicateTableStorageSettings");
        public static readonly Options ForceColumnOrder = Named("ForceColumnOrder");
        public static readonly Options ForceSyncScriptGeneration = Named("ForceSyncScriptGeneration");
        public static readonly Options IgnoreBindings = Named("IgnoreBindings");
        public static readonly Options IgnoreChangeTracking = Named("IgnoreChangeTracking");
        public static readonly Options IgnoreCollations = Named("IgnoreCollations");
        public static readonly Options IgnoreComments = Named("IgnoreComments");
        public static readonly Options IgnoreDataCompression = Named("IgnoreDataCompression");
        public static readonly Options IgnoreDataSyncSchema = Named("IgnoreDataSyncSchema");
        public static readonly Options IgnoreDatabaseAndServerName = Named("IgnoreDatabaseAndServerName");
        public static readonly Options IgnoreDynamicDataMasking = Named("IgnoreDynamicDataMasking");
        public static readonly Options IgnoreExtendedProperties = Named("IgnoreExtendedProperties");
        public static readonly Options IgnoreFileGroups = Named("IgnoreFileGroups");
        public static readonly Options IgnoreFillFactor = Named("IgnoreFillFactor");
        public static readonly Options IgnoreFullTextIndexing = Named("IgnoreFullTextIndexing");
        public static readonly Options IgnoreIdentitySeedAndIncrement = Named("IgnoreIdentitySeedAndIncrement");
        public static readonly Options IgnoreIndexLockProperties = Named("IgnoreIndexLockProperties");
        public static readonly Options IgnoreIndexes = Named("IgnoreIndexes");
        public static readonly Options IgnoreInsteadOfTriggers = Named("IgnoreInsteadOfTriggers");
        public static readonly Options IgnoreInternallyUsedMicrosoftExtendedProperties = Named("IgnoreInternallyUsedMicrosoftExtendedProperties");
        public static readonly Options IgnoreMigrationScripts = Named("IgnoreMigrationScripts");
        public static readonly Options IgnoreNocheckAndWithNocheck = Named("IgnoreNocheckAndWithNocheck");
        public static readonly Options IgnoreNotForReplication = Named("IgnoreNotForReplication");
        public static readonly Options IgnoreNullability = Named("IgnoreNullability");
        public static readonly Options IgnoreOwners = Named("IgnoreOwners");
        public static readonly Options IgnorePerformanceIndexes = Named("IgnorePerformanceIndexes");
        public static readonly Options IgnorePermissions = Named("IgnorePermissions");
        public static readonly Options IgnoreQueueEventNotifications = Named("IgnoreQueueEventNotifications");
        public static readonly Options IgnoreQuotedIdentifiersAndAnsiNullSettings = Named("IgnoreQuotedIdentifiersAndAnsiNullSettings");
        public static readonly Options IgnoreReplicationTriggers = Named("IgnoreReplicationTriggers");
        public static readonly Options IgnoreSchemaObjectAuthorization = Named("IgnoreSchemaObjectAuthorization");
        public static readonly Options IgnoreSensitivityClassification = Named("IgnoreSensitivityClassification");
        public static readonly Options IgnoreSquareBrackets = Named("IgnoreSquareBrackets");
        public static readonly Options IgnoreStatistics = Named("IgnoreStatistics");
        public static readonly Options IgnoreStatisticsIncremental = Named("IgnoreStatisticsIncremental");
        public static readonly Options IgnoreStatisticsNorecompute = Named("IgnoreStatisticsNorecompute");
        public static readonly Options IgnoreSynonymDependencies = Named("IgnoreSynonymDependencies");
        public static readonly Options IgnoreSystemNamedConstraintNames = Named("IgnoreSystemNamedConstraintNames");
        public static readonly Options IgnoreTSQLT = Named("IgnoreTSQLT");
        public static readonly Options IgnoreTriggers = Named("IgnoreTriggers");
        public static readonly Options IgnoreUserProperties = Named("IgnoreUserProperties");
        public static readonly Options IgnoreUsers = Named("IgnoreUsers");
        public static readonly Options IgnoreWhiteSpace = Named("IgnoreWhiteSpace");
        public static readonly Options IgnoreWithElementOrder = Named("IgnoreWithElementOrder");
        public static readonly Options IgnoreWithEncryption = Named("IgnoreWithEncryption");
        public static readonly Options IgnoreWithNocheck = Named("IgnoreWithNocheck");
        public static readonly Options IncludeDependencies = Named("IncludeDependencies");
        public static readonly Options InlineFulltextFields = Named("InlineFulltextFields");
        public static readonly Options InlineTableObjects = Named("InlineTableObjects");
        public static readonly Options NoAutoColumnMapping = Named("NoAutoColumnMapping");
        public static readonly Options NoSQLPlumbing = Named("NoSQLPlumbing");
        public static readonly Options ObjectExistenceChecks = Named("ObjectExistenceChecks");
        public static readonly Options RoleExistenceChecks = Named("RoleExistenceChecks");
        public static readonly Options SchemaExistenceChecks = Named("SchemaExistenceChecks");
        public static readonly Options UseClrUdtToStringForClrMigration = Named("UseClrUdtToStringForClrMigration");
        public static readonly Options UseCompatibilityLevel = Named("UseCompatibilityLevel");
        public static readonly Options UseMigrationsV2 = Named("UseMigrationsV2");
        public static readonly Options UseSetStatementsInScriptDatabaseInfo = Named("UseSetStatementsInScriptDatabaseInfo");
        public static readonly Options WriteAssembliesAsDlls = Named("WriteAssembliesAsDlls");

        /// <summary>These options and the others.</summary>
        public Options Plus(params Options[] others) => new Options(names.Concat(others.SelectMany(o => o.names)));

        /// <summary>The options set here and not in other, leaving out those to ignore.</summary>
        public Options Except(Options other, params Options[] ignore) =>
            new Options(names.Where(n => !other.names.Contains(n) && !ignore.Any(i => i.names.Contains(n))));

        public bool AreAnyEnabled(Options options) => options.names.Any(names.Contains);

        public bool AreAllEnabled(Options options) => options.names.All(names.Contains);

        /// <summary>These options with the given ones turned on or off.</summary>
        public Options SetOptions(Options options, bool enabled) =>
            enabled ? Plus(options) : new Options(names.Where(n => !options.names.Contains(n)));

        public static Options FromString(string text)
        {
            var result = new List<string>();
            foreach (string part in (text ?? "").Split(','))
            {
                string name = part.Trim();
                if (name.Length == 0) continue;
                string known = s_Named.FirstOrDefault(n => n.Equals(name, StringComparison.OrdinalIgnoreCase)) ?? throw new UnknownOptionException(name);
                result.Add(known);
            }
            return new Options(result);
        }

        public static Options FromOldOptionsLong(long bits) =>
            new Options(s_Named.Where((name, i) => i < 64 && (bits & (1L << i)) != 0));

        public override string ToString() => string.Join(", ", s_Named.Where(names.Contains));

        public override bool Equals(object obj) => obj is Options other && other.names.SetEquals(names);

        public override int GetHashCode() => names.Aggregate(0, (h, n) => h ^ StringComparer.OrdinalIgnoreCase.GetHashCode(n));

        public static bool operator ==(Options a, Options b) => ReferenceEquals(a, b) || (a is object && a.Equals(b));

        public static bool operator !=(Options a, Options b) => !(a == b);
    }
}
