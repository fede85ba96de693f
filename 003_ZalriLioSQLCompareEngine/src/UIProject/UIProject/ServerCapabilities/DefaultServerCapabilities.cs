/*
 * Supplies fixed backup capability values chosen by one constructor flag. Normally this is version
 * 7, installed, with a SimpleBackup license; for a live Azure database it is version 0, not
 * installed, with the license Missing. DefaultBackupFolder always returns an empty string, and
 * Dispose does nothing.
 */
using System;
using ZalriLio.SQLCompare.Engine.Deployment;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject.ServerCapabilities
{
    public class DefaultServerCapabilities : IServerBackupCapabilities, IDisposable
    {
        public DefaultServerCapabilities(bool liveAzureDb=false)
        {
            SqlBackupVersion = liveAzureDb ? 0 : 7;
            IsSqlBackupInstalled = !liveAzureDb;
            SqlBackupLicenseType = liveAzureDb ? SqlBackupLicenseType.Missing : SqlBackupLicenseType.SimpleBackup;
        }

        public int SqlBackupVersion { get; }
        public bool IsSqlBackupInstalled { get; }
        public SqlBackupLicenseType SqlBackupLicenseType { get; }
        public string DefaultBackupFolder(BackupProvider provider)
        {
            return String.Empty;
        }

        public void Dispose()
        {
        }
    }
}
