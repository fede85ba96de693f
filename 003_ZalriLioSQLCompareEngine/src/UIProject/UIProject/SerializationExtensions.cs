using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject
{
    internal static class SerializationExtensions
    {
        // The old legacy serialization methods can only read non-generic IList,
        // so that they are compatible with multiple different .NET and C# versions.
        // This converts a modern generic list into a non-generic list to be compatible
        // whilst still converting to List<object> at deserialization for convenience.
        internal static IList ForLegacyNonGenericSerialization<T>(this List<T> list)
        {
            // Each element is boxed into a new List<object>, so changes to the result do not
            // affect the source list.
            return list.Cast<object>().ToList();
        }
    }
}
