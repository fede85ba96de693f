/*
 * Backs an editable migration history with a scripts folder on disk. The constructor loads the
 * history once from the folder's function file, or starts empty when none is found, and later
 * edits work on that in-memory copy. Each edit method changes the history and then saves at once.
 * Saving first creates the schema script if it is missing and then rewrites the history file.
 */
using System.IO;
using ZalriLio.Migrations.Core.MigrationHistories;

namespace ZalriLio.Migrations.Core.MigrationsSources
{
    public class ScriptsFolderMigrationsSource : IEditableMigrationsSource
    {
        private readonly DirectoryInfo m_DirectoryInfo;
        private readonly MigrationHistory m_MigrationHistory;
        private readonly ZalriLioExtendedProperties m_ZalriLioExtendedProperties = new ZalriLioExtendedProperties();
        private readonly ZalriLioSchema m_ZalriLioSchema = new ZalriLioSchema();

        public ScriptsFolderMigrationsSource(DirectoryInfo directoryInfo)
        {
            m_DirectoryInfo = directoryInfo;
            // Changes made to the file after construction are not reloaded, because the history is
            // read only here.
            m_MigrationHistory = m_ZalriLioExtendedProperties.ReadMigrationHistory(m_DirectoryInfo) ?? new MigrationHistory();
        }

        public MigrationHistory MigrationHistory
        {
            get { return m_MigrationHistory; }
        }

        public void AppendMigrationAndSave(Migration migration)
        {
            m_MigrationHistory.AppendMigration(migration);
            SaveMigrationHistory();
        }

        public void DeleteMigrationAndSave(string timestamp)
        {
            m_MigrationHistory.RemoveMigration(timestamp);
            SaveMigrationHistory();
        }

        public void UpdateOrAppendMigrationAndSave(Migration migration)
        {
            m_MigrationHistory.UpdateOrAppendMigration(migration);
            SaveMigrationHistory();
        }

        public void SaveMigrationHistory()
        {
            // The schema script is written before the history so that the folder contains the
            // ZalriLio schema on which the history function depends.
            if (!m_ZalriLioSchema.ExistsIn(m_DirectoryInfo)) m_ZalriLioSchema.CreateIn(m_DirectoryInfo);
            m_ZalriLioExtendedProperties.WriteMigrationHistory(m_MigrationHistory, m_DirectoryInfo);
        }
    }
}
