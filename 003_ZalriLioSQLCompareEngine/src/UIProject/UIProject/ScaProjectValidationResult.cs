/*
 * Immutable outcome of project validation, built only through the three factory methods because
 * the constructor is private. An error result has no warnings and is invalid. Success and warning
 * results both have a null Error, so IsValidProject is true for both, and callers read Warnings to
 * tell them apart.
 */
using System.Collections.Generic;
using System.Linq;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject
{
    public class ScaProjectValidationResult
    {
        public enum ProjectError
        {
            FileNotFound,
            NotAnScaProject
        }

        public enum ProjectWarning
        {
            ProgrammableObjectsDisabled,
            OfflineSchemaModelDisabled
        }

        private ScaProjectValidationResult(ProjectError? error, IEnumerable<ProjectWarning> warnings)
        {
            Error = error;
            Warnings = warnings;
        }

        public ProjectError? Error { get; }
        public IEnumerable<ProjectWarning> Warnings { get; }
        public bool IsValidProject => !Error.HasValue;

        public static ScaProjectValidationResult WithSuccess()
        {
            return new ScaProjectValidationResult(null, Enumerable.Empty<ProjectWarning>());
        }

        public static ScaProjectValidationResult WithWarnings(IEnumerable<ProjectWarning> warnings)
        {
            return new ScaProjectValidationResult(null, warnings);
        }

        public static ScaProjectValidationResult WithError(ProjectError error)
        {
            return new ScaProjectValidationResult(error, Enumerable.Empty<ProjectWarning>());
        }
    }
}
