/*
 * Turns a map from enum flag to on/off into one combined enum value for each of the three
 * data-compare option types. Each ToOptions overload starts from that type's Default value and
 * folds the map through AggregateFlags. For each entry, the per-type Aggregator casts to int and
 * calls SetFlagValue to set or clear that key's bits.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject.Toml.Internal
{
    internal static class FlagHelpers
    {
        internal static MappingOptions ToOptions(this IDictionary<MappingOptions, bool> valuesMap)
        {
            return AggregateFlags(MappingOptions.Default, valuesMap, Aggregator);
        }
        internal static ComparisonOptions ToOptions(this IDictionary<ComparisonOptions, bool> valuesMap)
        {
            return AggregateFlags(ComparisonOptions.Default, valuesMap, Aggregator);
        }
        internal static SqlOptions ToOptions(this IDictionary<SqlOptions, bool> valuesMap)
        {
            return AggregateFlags(SqlOptions.Default, valuesMap, Aggregator);
        }

        /// <summary>
        /// Applies the aggregator to each entry in the map's enumeration order, so an empty map
        /// returns initialValue unchanged.
        /// </summary>
        private static T AggregateFlags<T>(T initialValue, IDictionary<T, bool> valuesMap, Func<T, KeyValuePair<T, bool>, T> aggregator)
        {
            return valuesMap.Aggregate(initialValue, aggregator);
        }

        private static MappingOptions Aggregator(MappingOptions accumulated, KeyValuePair<MappingOptions, bool> keyValue)
        {
            return (MappingOptions)SetFlagValue((int)accumulated, (int)keyValue.Key, keyValue.Value);
        }
        private static ComparisonOptions Aggregator(ComparisonOptions accumulated, KeyValuePair<ComparisonOptions, bool> keyValue)
        {
            return (ComparisonOptions)SetFlagValue((int)accumulated, (int)keyValue.Key, keyValue.Value);
        }
        private static SqlOptions Aggregator(SqlOptions accumulated, KeyValuePair<SqlOptions, bool> keyValue)
        {
            return (SqlOptions)SetFlagValue((int)accumulated, (int)keyValue.Key, keyValue.Value);
        }

        /// <summary>
        /// True ORs the mask in and false ANDs in its complement, so bits outside the mask are
        /// kept. Example: target 5 (0101) with mask 2 and true gives 7 (0111); target 5 with mask 4
        /// and false gives 1 (0001).
        /// </summary>
        private static int SetFlagValue(int target, int mask, bool value)
        {
            if (value)
                return target | mask;     // bit on
            else
                return target & ~mask;    // bit off

        }
    }
}
