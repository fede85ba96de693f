/*
 * Adds editing operations to a migrations source, each saving the history after its change.
 */
using ZalriLio.Migrations.Core.MigrationHistories;

namespace ZalriLio.Migrations.Core.MigrationsSources
{
    public interface IEditableMigrationsSource : IMigrationsSource
    {
        void AppendMigrationAndSave(Migration migration);
        void DeleteMigrationAndSave(string timestamp);
        void UpdateOrAppendMigrationAndSave(Migration migration);
        void SaveMigrationHistory();
    }
}
