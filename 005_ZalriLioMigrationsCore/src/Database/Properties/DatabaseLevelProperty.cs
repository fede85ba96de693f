/*
 * Describes one on/off database option. It holds the sys.databases column used to read the option,
 * the ALTER DATABASE name used to set it, and the lowest server version that has it. Equality
 * compares all three fields, so properties and the values holding them can be compared and used as
 * keys.
 */
using System;
using ZalriLio.Shared.SQL.Server;

namespace ZalriLio.Migrations.Core.Database.Properties
{
    class DatabaseLevelProperty
    {
        public string SysDatabaseColumnName { get; private set; }
        public string AlterDatabaseOptionName { get; private set; }

        public SQLVersion MinSqlVersion { get; private set; }

        /// <summary>
        /// The column name is built from the stem, so "ansi_nulls" becomes is_ansi_nulls_on. With a
        /// null alterDatabaseOptionName, the stem itself is the option name, so that property is
        /// set with ansi_nulls.
        /// </summary>
        public DatabaseLevelProperty(string sysDatabaseColumnNameWithoutIsOn, string alterDatabaseOptionName = null, SQLVersion minSqlVersion = SQLVersion.SQL_2000)
        {
            MinSqlVersion = minSqlVersion;
            SysDatabaseColumnName = "is_" + sysDatabaseColumnNameWithoutIsOn + "_on";
            AlterDatabaseOptionName = alterDatabaseOptionName ?? sysDatabaseColumnNameWithoutIsOn;
        }

        protected bool Equals(DatabaseLevelProperty other)
        {
            return string.Equals(SysDatabaseColumnName, other.SysDatabaseColumnName) && string.Equals(AlterDatabaseOptionName, other.AlterDatabaseOptionName) && MinSqlVersion == other.MinSqlVersion;
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            // The exact type check means an instance of a derived type never equals an instance of
            // the base type.
            if (obj.GetType() != GetType()) return false;
    
            return Equals((DatabaseLevelProperty) obj);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                int hashCode = SysDatabaseColumnName.GetHashCode();
                // Multiplying by 397 and XOR-ing mixes the three fields. The unchecked block makes
                // overflow wrap instead of throwing.
                hashCode = ((hashCode*397) ^ AlterDatabaseOptionName.GetHashCode());
                hashCode = ((hashCode*397) ^ (int) MinSqlVersion);
                return hashCode;
            }
        }

        public static bool operator ==(DatabaseLevelProperty left, DatabaseLevelProperty right)
        {
            // Calls the static object.Equals, which handles null on either side before it reaches
            // the override.
            return Equals(left, right);
        }

        public static bool operator !=(DatabaseLevelProperty left, DatabaseLevelProperty right)
        {
            return !Equals(left, right);
        }
    }
}
