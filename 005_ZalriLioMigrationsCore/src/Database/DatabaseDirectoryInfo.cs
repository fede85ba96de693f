/*
 * Wraps a DirectoryInfo in a settable property, so a database directory can be passed around as
 * its own type.
 */
using System.IO;

namespace ZalriLio.Migrations.Core.Database
{
    public class DatabaseDirectoryInfo
    {
        public DirectoryInfo DirectoryInfo { get; set; }

        public DatabaseDirectoryInfo(DirectoryInfo directory)
        {
            DirectoryInfo = directory;
        }
    }
}
