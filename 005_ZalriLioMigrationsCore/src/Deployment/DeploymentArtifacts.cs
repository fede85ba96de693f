/*
 * Holds generated SQL text with the file name it should be saved under, and writes it into a given
 * folder.
 */
using System.IO;

namespace ZalriLio.Migrations.Core.Deployment
{
    public class DeploymentArtifacts
    {
        public string SqlData { get; private set;}

        public string FileName { get; private set; }

        public DeploymentArtifacts(string sqlData, string fileName)
        {
            SqlData = sqlData;
            FileName = fileName;
        }

        /// <summary>
        /// Creates the folder and any missing parent folders first. A file of the same name in that
        /// folder is overwritten.
        /// </summary>
        public void WriteToFolder(DirectoryInfo outputFolderPath)
        {
            Directory.CreateDirectory(outputFolderPath.FullName);
            File.WriteAllText(Path.Combine(outputFolderPath.FullName, FileName), SqlData);
        }
    }
}
