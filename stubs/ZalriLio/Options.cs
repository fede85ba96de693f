// Stand-in for the schema-compare engine's options: an immutable set of named flags.
using System;
using System.Collections.Generic;
using System.Linq;

namespace ZalriLio.SQLCompare.Engine
{
    public sealed class Options
    {
        private readonly HashSet<string> names;

        private Options(IEnumerable<string> names)
        {
            this.names = new HashSet<string>(names, StringComparer.OrdinalIgnoreCase);
        }

        private Options(string name) : this(new[] { name })
        {
        }

        public static readonly Options None = new Options(new string[0]);
        public static readonly Options Default = None;
        public static readonly Options IgnoreUsers = new Options("IgnoreUsers");
        public static readonly Options IgnoreUserProperties = new Options("IgnoreUserProperties");
        public static readonly Options IgnoreOwners = new Options("IgnoreOwners");
        public static readonly Options IgnorePermissions = new Options("IgnorePermissions");

        /// <summary>These options and the others.</summary>
        public Options Plus(params Options[] others) => new Options(names.Concat(others.SelectMany(o => o.names)));

        public override string ToString() => string.Join(", ", names.OrderBy(n => n, StringComparer.OrdinalIgnoreCase));
    }
}
