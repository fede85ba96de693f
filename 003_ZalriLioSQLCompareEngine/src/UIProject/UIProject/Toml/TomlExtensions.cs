/*
 * Read typed values from a parsed TOML table by a dotted key path. Every Get method walks the path
 * once and returns null when a key is missing or a value has the wrong type. Each Require method
 * wraps its Get method and throws SettingException, naming the joined path. Merge concatenates two
 * table arrays into a new one.
 */
using System;
using System.Linq;
using Tomlyn.Model;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml
{
    internal static class TomlExtensions
    {
        /// <summary>
        /// Descends one key at a time. For ("flyway", "url") it returns table["flyway"]["url"]. It
        /// returns null when a key is absent or a step reaches a non-table value. An empty path
        /// returns the table itself.
        /// </summary>
        private static object GetObjectByPath(this TomlTable table, params string[] path)
        {
            object result = table;
            foreach (var key in path)
            {
                if (result is not TomlTable t || !t.TryGetValue(key, out result))
                {
                    return null;
                }
            }

            return result;
        }

        public static string GetStringByPath(this TomlTable table, params string[] path)
        {
            return table.GetObjectByPath(path) as string;
        }

        public static TomlTable GetTableByPath(this TomlTable table, params string[] path)
        {
            return table.GetObjectByPath(path) as TomlTable;
        }

        public static TomlTableArray GetTableArrayByPath(this TomlTable table, params string[] path)
        {
            return table.GetObjectByPath(path) as TomlTableArray;
        }

        public static bool? GetBoolByPath(this TomlTable table, params string[] path)
        {
            return table.GetObjectByPath(path) is bool b ? b : null;
        }

        /// <summary>
        /// Only a boxed long matches, so a floating-point value or a numeric string yields null.
        /// </summary>
        public static long? GetNumberByPath(this TomlTable table, params string[] path)
        {
            return table.GetObjectByPath(path) is long value ? value : null;
        }

        /// <summary>
        /// Parsing ignores case, so "inline" matches a member named Inline. Enum.TryParse also
        /// accepts numeric strings such as "1".
        /// </summary>
        public static T? GetEnumByPath<T>(this TomlTable table, params string[] path) where T : struct, Enum
        {
            return table.GetObjectByPath(path) is string s && Enum.TryParse(s, true, out T result) ? result : null;
        }

        /// <summary>
        /// Leaves both inputs unchanged. The result holds the same table instances, those of arrayA
        /// first and then those of arrayB.
        /// </summary>
        public static TomlTableArray Merge(this TomlTableArray arrayA, TomlTableArray arrayB)
        {
            var newContainer = new TomlTableArray();
            foreach (var item in arrayA.Concat(arrayB))
            {
                newContainer.Add(item);
            }
            return newContainer;
        }

        /// <summary>
        /// A missing "a.b" key throws with the message "String is missing or invalid: a.b".
        /// </summary>
        public static string RequireStringByPath(this TomlTable table, params string[] path)
        {
            return table.GetStringByPath(path) ?? throw new SettingException("String is missing or invalid", string.Join(".", path));
        }

        public static TomlTable RequireTableByPath(this TomlTable table, params string[] path)
        {
            return table.GetTableByPath(path) ?? throw new SettingException("Table is missing or invalid", string.Join(".", path));
        }

        public static TomlTableArray RequireTableArrayByPath(this TomlTable table, params string[] path)
        {
            return table.GetTableArrayByPath(path) ?? throw new SettingException("Table Array is missing or invalid", string.Join(".", path));
        }

        public static bool RequireBoolByPath(this TomlTable table, params string[] path)
        {
            return table.GetBoolByPath(path) ?? throw new SettingException("Boolean is missing or invalid", string.Join(".", path));
        }

        public static long RequireNumberByPath(this TomlTable table, params string[] path)
        {
            return table.GetNumberByPath(path) ?? throw new SettingException("Number is missing or invalid", string.Join(".", path));
        }

        public static T RequireEnumByPath<T>(this TomlTable table, params string[] path) where T : struct, Enum
        {
            return table.GetEnumByPath<T>(path) ?? throw new SettingException("T is missing or invalid", string.Join(".", path));
        }
    }
}
