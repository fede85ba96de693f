/*
 * Holds an ordered list of migration actions, each pairing a Migration with the SQL text to run
 * for it, and describes each action by its migration's timestamp and order.
 */
using System.Collections.Generic;
using ZalriLio.Migrations.Core.MigrationHistories;

namespace ZalriLio.Migrations.Core.Deployment
{
    /// <summary>The migrations to run on a database, in order.</summary>
    public class MigrationActionPlan
    {
        private readonly List<MigrationAction> m_Actions;

        public MigrationActionPlan(params MigrationAction[] actions)
        {
            // Copies the array, so later edits to the caller's array do not reach the plan.
            // Calling with no arguments gives an empty plan.
            m_Actions = new List<MigrationAction>(actions);
        }

        public IEnumerable<MigrationAction> GetMigrationActionList()
        {
            return m_Actions;
        }
    }

    /// <summary>One migration's script (a single batch).</summary>
    public class MigrationAction
    {
        private readonly Migration m_Migration;
        private readonly string m_Sql;

        public MigrationAction(Migration migration, string sql)
        {
            m_Migration = migration;
            m_Sql = sql;
        }

        public string GetSql()
        {
            return m_Sql;
        }

        public string GetDetailsString()
        {
            // A Timestamp of "T1" with Order 3 gives "Migration T1 (order 3)". A null migration
            // throws here, not in the constructor.
            return string.Format("Migration {0} (order {1})", m_Migration.Timestamp, m_Migration.Order);
        }
    }
}
