/*
 * Turns a Flyway TOML project file into its schema model path and its schema and data compare
 * options. Get first checks that the file exists, which throws FileNotFoundException when it does
 * not. It then deserializes the file and maps the result into a TomlInfo.
 */
using System.Linq;
using ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml;
using ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml.Internal;
using Tomlyn;
using Tomlyn.Model;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml
{
    public class TomlProjectLoader
    {
        public TomlInfo Get(string tomlFilePath)
        {
            DiscoverFiles(tomlFilePath);
            var table = Deserializer.DeserializeProjectToml(tomlFilePath);

            return new TomlInfo(table.SchemaModelPath, OptionsMapping.SchemaCompareOptions(table), OptionsMapping.DataCompareOptions(table));
        }

        /// <summary>
        /// Lists every *.toml file in the project file's directory. Names containing "user" in any
        /// case count as user files, and all other names count as project files. When several files
        /// match, the one listed last is kept.
        /// </summary>
        private (string projectFilePath, string userFilePath) DiscoverFiles(string tomlFilePath)
        {
            if (!System.IO.File.Exists(tomlFilePath))
            {
                throw new System.IO.FileNotFoundException("Project file not found", tomlFilePath);
            }

            var tomlFiles = System.IO.Directory.GetFiles(
                System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(tomlFilePath)),
                "*.toml");

            string? projectContent = null;
            string? userContent = null;

            foreach (var file in tomlFiles)
            {
                // The name is lowercased so that "User.toml" and "flyway.user.toml" are both
                // matched.
                var fileName = System.IO.Path.GetFileName(file).ToLower();

                if (fileName.Contains("user"))
                {
                    userContent = file;
                    continue;
                }

                projectContent = file;
            }

            return (projectContent, userContent);
        }

        /// <summary>
        /// Immutable result of Get, holding the schema model path and both sets of compare options.
        /// </summary>
        public record TomlInfo(
            string SchemaModelPath,
            Options SchemaCompareOptions,
            EngineDataCompareOptions EngineDataCompareOptions);
    }
}
