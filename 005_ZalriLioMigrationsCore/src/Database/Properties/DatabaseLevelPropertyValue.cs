/*
 * Pairs a DatabaseLevelProperty with an on/off value read from a source database. It turns the
 * pair into the ALTER DATABASE statement that applies that value to another database. Equality and
 * hashing cover both the property and the value.
 */
namespace ZalriLio.Migrations.Core.Database.Properties
{
    class DatabaseLevelPropertyValue
    {
        public DatabaseLevelPropertyValue(DatabaseLevelProperty property, bool value)
        {
            Property = property;
            Value = value;
        }

        public DatabaseLevelProperty Property { get; private set; }
        public bool Value { get; private set; }

        protected bool Equals(DatabaseLevelPropertyValue other)
        {
            // Property must be non-null here and in GetHashCode, since both dereference it.
            return Property.Equals(other.Property) && Value.Equals(other.Value);
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            if (obj.GetType() != GetType()) return false;
    
            return Equals((DatabaseLevelPropertyValue) obj);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                return (Property.GetHashCode()*397) ^ Value.GetHashCode();
            }
        }

        public static bool operator ==(DatabaseLevelPropertyValue left, DatabaseLevelPropertyValue right)
        {
            return Equals(left, right);
        }

        public static bool operator !=(DatabaseLevelPropertyValue left, DatabaseLevelPropertyValue right)
        {
            return !Equals(left, right);
        }

        /// <summary>
        /// Example: ansi_nulls with true for database Db1 gives "ALTER DATABASE [Db1] SET
        /// ansi_nulls ON". The database name is bracketed, while the option name and value are
        /// inserted as they are.
        /// </summary>
        public string GetSetterSql(string database)
        {
            return string.Format("ALTER DATABASE [{0}] SET {1} {2}", database, Property.AlterDatabaseOptionName, ValueString);
        }

        string ValueString
        {
            get
            {
                return (Value ? "ON" : "OFF");
            }
        }

        /// <summary>
        /// Shows the option name and ON or OFF, such as "AUTO_CREATE_STATISTICS: OFF".
        /// </summary>
        public override string ToString()
        {
            return string.Format("{0}: {1}", Property.AlterDatabaseOptionName, ValueString);
        }
    }
}
