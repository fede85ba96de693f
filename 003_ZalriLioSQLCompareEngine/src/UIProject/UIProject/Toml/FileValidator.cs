/*
 * Checks that a Flyway project path is a TOML file that exists.
 */
using System;
using System.IO;
using Tomlyn.Model;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml
{
    public static class FileValidator
    {
        public static FileValidationResult ValidateFlywayProject(string path)
        {
            // Existence is tested before the extension, so a missing "x.txt" is reported as
            // FileNotFound.
            if (string.IsNullOrEmpty(path) || !File.Exists(path))
            {
                return FileValidationResult.WithError(FileValidationResult.FileError.FileNotFound);
            }

            // Only the suffix is compared, ignoring case, so "Flyway.TOML" passes. The content is
            // not parsed.
            if (!path.EndsWith(".toml", StringComparison.OrdinalIgnoreCase))
            {
                return FileValidationResult.WithError(FileValidationResult.FileError.NotATomlFile);
            }

            return FileValidationResult.WithSuccess();
        }
    }
}
