/*
 * Keeps an ordered, in-memory list of migrations that round-trips through indented JSON as an
 * array of Migration objects. Appending assigns each new entry an Order one past the current
 * maximum, while the update, remove and lookup operations identify entries by Timestamp. Two
 * histories are equal when they hold the same number of migrations and every one of them is also
 * found in the other, regardless of list position.
 */
using System.Collections.Generic;
using System.Linq;
using Newtonsoft.Json;

namespace ZalriLio.Migrations.Core.MigrationHistories
{
    public class MigrationHistory
    {
        private readonly List<Migration> m_Migrations;

        public MigrationHistory(params Migration[] migrations)
        {
            m_Migrations = new List<Migration>(migrations);
        }

        public static string ZalriLioExtendedPropertyName
        {
            get { return "MigrationHistory"; }
        }

        public int MigrationCount
        {
            get { return m_Migrations.Count; }
        }

        public IEnumerable<Migration> Migrations
        {
            get { return m_Migrations; }
        }

        public void AppendMigration(Migration migration)
        {
            // The new Order is the highest existing Order plus one, not the count: with orders 0,
            // 1 and 4 the appended migration gets 5, and in an empty history it gets 0.
            migration.Order = m_Migrations.Count > 0 ? m_Migrations.Max(m => m.Order) + 1 : 0;
            m_Migrations.Add(migration);
        }

        public void UpdateOrAppendMigration(Migration migration)
        {
            // When no entry has this Timestamp, it is appended first, so the lookup below always
            // finds an index.
            if (m_Migrations.All(m => m.Timestamp != migration.Timestamp)) AppendMigration(migration);

            // The match is replaced at the same index, which keeps its list position; the
            // replacement keeps whatever Order it already carries, because Order is only
            // reassigned on a plain append.
            var index = m_Migrations.FindIndex(m => m.Timestamp == migration.Timestamp);
            m_Migrations.RemoveAt(index);
            m_Migrations.Insert(index, migration);
        }

        public string Serialize()
        {
            return JsonConvert.SerializeObject(Migrations.ToArray(), Formatting.Indented);
        }

        public static MigrationHistory Deserialize(string json)
        {
            var migrations = JsonConvert.DeserializeObject<Migration[]>(json);
            return new MigrationHistory(migrations);
        }

        public void RemoveMigration(string timestamp)
        {
            m_Migrations.RemoveAll(migration => migration.Timestamp == timestamp);
        }

        protected bool Equals(MigrationHistory other)
        {
            var migrationCount = m_Migrations.Count();
            // Intersect compares with Migration's own equality and ignores list order, so the same
            // migrations in a different sequence still count as equal.
            return migrationCount == other.m_Migrations.Count() &&
                   m_Migrations.Intersect(other.m_Migrations).Count() == migrationCount;
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            if (obj.GetType() != GetType()) return false;
            return Equals((MigrationHistory) obj);
        }

        public override int GetHashCode()
        {
            return m_Migrations != null ? m_Migrations.GetHashCode() : 0;
        }

        public static bool operator ==(MigrationHistory left, MigrationHistory right)
        {
            // The static object.Equals returns true when both are null and false when only one is,
            // and otherwise calls the override above.
            return Equals(left, right);
        }

        public static bool operator !=(MigrationHistory left, MigrationHistory right)
        {
            return !Equals(left, right);
        }
    }
}
