/*
 * Contract for reading a .sqlproj project: validate it, list its script files, read its script
 * database settings and locate its filter file.
 */
using System.Collections.Generic;
using ZalriLio.SQLCompare.Engine.ReadFromFolder;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject
{
    public interface IScaProjectReader
    {
        ScaProjectValidationResult ValidateScaProject(string path);

        IEnumerable<string> GetPoAndOsmFiles(string path);
        ScriptDatabaseInformation ReadScriptDatabaseInformation(string path);
        string GetFilterFilePath(string path);
    }
}
