using ZalriLio.Migrations.Core.MigrationHistories;

namespace ZalriLio.Migrations.Core.MigrationsSources
{
    /// <summary>
    /// Provides a source with a permanently empty migration history and no persistence.
    /// </summary>
    public class NullMigrationsSource : IMigrationsSource
    {
        public NullMigrationsSource()
        {
            MigrationHistory = new MigrationHistory();
        }

        public MigrationHistory MigrationHistory { get; private set; }
    }
}
