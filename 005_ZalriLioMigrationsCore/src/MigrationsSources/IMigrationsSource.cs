/*
 * Exposes the migration history that a source provides.
 */
using ZalriLio.Migrations.Core.MigrationHistories;

namespace ZalriLio.Migrations.Core.MigrationsSources
{
    public interface IMigrationsSource
    {
        MigrationHistory MigrationHistory { get; }
    }
}
