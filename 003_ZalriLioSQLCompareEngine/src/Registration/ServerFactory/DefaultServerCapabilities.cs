/*
 * Answers backup capability queries with fixed values for sources that are not live databases:
 * backup version 7, installed, and a paid licence.
 */
using ZalriLio.SQLCompare.Engine.Deployment;

namespace ZalriLio.SQLCompare.Engine.Registration.ServerFactory
{
    internal class DefaultServerCapabilities : IServerBackupCapabilities
    {
        #region IServerBackupCapabilities Members

        public int SqlBackupVersion
        {
            get { return 7; }
        }

        public bool IsSqlBackupInstalled
        {
            get { return true; }
        }

        public SqlBackupLicenseType SqlBackupLicenseType
        {
            get { return SqlBackupLicenseType.Paid; }
        }

        public string DefaultBackupFolder(BackupProvider provider)
        {
            // The provider is ignored, so every provider gets an empty folder rather than null.
            return string.Empty;
        }

        #endregion
    }
}
