// Stand-in for SQL Server: databases as SQLite files, the catalog views and stored procedures the
// parts use, and the table rebuilds that SQLite needs for ALTER TABLE constraints and columns.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    public class SqlError : Exception
    {
        public int Number;
        public byte Severity;
        public SqlError(int number, string message, byte severity = 16) : base(message) { Number = number; Severity = severity; }
    }

    public class Var
    {
        public object Value;
        public SqlType Type;
    }

    /// <summary>The server: its data folder (one SQLite file a database), logins and options.</summary>
    public class Server
    {
        public string DataDir;
        public Dictionary<string, string> Logins = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public Server(string dataDir)
        {
            DataDir = Path.GetFullPath(dataDir);
            Directory.CreateDirectory(DataDir);
            using (var s = new Scope(this, "master")) { }
        }

        public string PathOf(string db) => Path.Combine(DataDir, db + ".db");

        public List<string> Databases()
        {
            // Only master and the .db files in the folder are listed, so tempdb, model and msdb,
            // which SQL Server always has, never appear.
            var names = Directory.GetFiles(DataDir, "*.db").Select(Path.GetFileNameWithoutExtension).Where(n => !n.Equals("master", StringComparison.OrdinalIgnoreCase)).OrderBy(n => n, StringComparer.OrdinalIgnoreCase).ToList();
            names.Insert(0, "master");
            return names;
        }

        /// <summary>The database's name as stored, or null when there is none of that name.</summary>
        public string Resolve(string db) => Databases().FirstOrDefault(n => n.Equals(db, StringComparison.OrdinalIgnoreCase));
    }

    /// <summary>One open database with the variables of the batch or procedure running in it.</summary>
    public class Scope : IDisposable
    {
        public readonly Server Server;
        public readonly string Db;
        public readonly SqliteConnection Conn;
        public Dictionary<string, Var> Vars = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
        private readonly HashSet<string> views = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        private readonly HashSet<string> attached = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

        private static string NotInternal(string alias = "") => alias + "name NOT LIKE 'sqlite!_%' ESCAPE '!' AND " + alias + "name NOT LIKE '!_!_%' ESCAPE '!'";

        public Scope(Server server, string db)
        {
            Server = server;
            Db = db;
            Conn = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = server.PathOf(db), Pooling = false, DefaultTimeout = 30 }.ToString());
            Conn.Open();
            Exec("PRAGMA busy_timeout = 10000");
            Exec("CREATE TABLE IF NOT EXISTS __procs (name TEXT PRIMARY KEY COLLATE NOCASE, params TEXT, body TEXT)");
            Exec("CREATE TABLE IF NOT EXISTS __identity (tbl TEXT COLLATE NOCASE, col TEXT COLLATE NOCASE, seed INTEGER, incr INTEGER)");
            Exec("CREATE TABLE IF NOT EXISTS __schemas (name TEXT PRIMARY KEY COLLATE NOCASE)");
            if (db.Equals("master", StringComparison.OrdinalIgnoreCase))
            {
                Exec("CREATE TABLE IF NOT EXISTS __configure (name TEXT PRIMARY KEY COLLATE NOCASE, value INTEGER)");
                Exec("CREATE TABLE IF NOT EXISTS __dboptions (db TEXT COLLATE NOCASE, name TEXT COLLATE NOCASE, value INTEGER, PRIMARY KEY (db, name))");
            }
            Functions.Register(Conn);
        }

        public void Dispose() { Conn.Dispose(); }

        private SqliteCommand Command(string sql, (string, object)[] args)
        {
            var cmd = Conn.CreateCommand();
            cmd.CommandText = sql;
            foreach (var (n, v) in args) cmd.Parameters.AddWithValue(n, v ?? DBNull.Value);
            return cmd;
        }

        public void Exec(string sql, params (string, object)[] args)
        {
            using var cmd = Command(sql, args);
            cmd.ExecuteNonQuery();
        }

        public object Scalar(string sql, params (string, object)[] args)
        {
            using var cmd = Command(sql, args);
            object o = cmd.ExecuteScalar();
            return o is DBNull ? null : o;
        }

        public List<object[]> Rows(string sql, params (string, object)[] args)
        {
            using var cmd = Command(sql, args);
            using var r = cmd.ExecuteReader();
            return ReadRows(r);
        }

        /// <summary>The remaining rows of a reader, with NULL as null.</summary>
        public static List<object[]> ReadRows(SqliteDataReader r)
        {
            var rows = new List<object[]>();
            while (r.Read()) { var row = new object[r.FieldCount]; r.GetValues(row); rows.Add(row.Select(x => x is DBNull ? null : x).ToArray()); }
            return rows;
        }

        /// <summary>A name db.dbo.obj: the object in this database, or in another one attached.</summary>
        public string ObjectIn(string db, string obj)
        {
            string found = Server.Resolve(db);
            if (found == null) throw new SqlError(911, "Database '" + db + "' does not exist. Make sure that the name is entered correctly.");
            bool catalog = obj.Equals("sysobjects", StringComparison.OrdinalIgnoreCase) || obj.Equals("syscolumns", StringComparison.OrdinalIgnoreCase);
            if (found.Equals(Db, StringComparison.OrdinalIgnoreCase))
                return catalog ? CatalogView(obj.ToLowerInvariant(), null) : Translator.Quote(obj);
            if (attached.Add(found)) Exec("ATTACH DATABASE @p AS " + Translator.Quote(found), ("@p", Server.PathOf(found)));
            return catalog ? CatalogView(obj.ToLowerInvariant(), found) : Translator.Quote(found) + "." + Translator.Quote(obj);
        }

        /// <summary>The temporary view that stands for a catalog view of this or an attached database.</summary>
        public string CatalogView(string name, string schema)
        {
            string s = schema == null ? "main" : Translator.Quote(schema);
            string view = schema == null ? name : schema + "." + name;
            string db = (schema ?? Db).Replace("'", "''");
            if (name == "sys.databases")
            {
                Exec("CREATE TEMP TABLE IF NOT EXISTS \"sys.databases\" (name TEXT, database_id INTEGER, create_date datetime, compatibility_level INTEGER, collation_name TEXT, state_desc TEXT, " +
                     string.Join(", ", DatabaseOptions.Select(o => "is_" + o + "_on bit")) + ")");
                Exec("DELETE FROM temp.\"sys.databases\"");
                var set = new Dictionary<string, long>(StringComparer.OrdinalIgnoreCase);
                using (var master = new Scope(Server, "master"))
                    foreach (var row in master.Rows("SELECT db, name, value FROM __dboptions"))
                        set[row[0] + "/" + row[1]] = (long)row[2];
                int id = 1;
                // In this stub database_id is the database's position in the sorted list, so ids
                // shift when a database is created or dropped; in SQL Server a database keeps its
                // id. Compatibility level, collation and state are the same fixed values for every
                // database here.
                foreach (string d in Server.Databases())
                    Exec("INSERT INTO temp.\"sys.databases\" VALUES (@n, @i, @c, 110, 'Latin1_General_CI_AS', 'ONLINE', " + string.Join(", ", DatabaseOptions.Select(o => "@" + o)) + ")",
                        new[] { ("@n", (object)d), ("@i", id++), ("@c", Values.DateText(File.GetCreationTime(Server.PathOf(d)))) }
                            .Concat(DatabaseOptions.Select(o => ("@" + o, (object)(set.TryGetValue(d + "/" + o, out long v) ? v : o.StartsWith("auto_create") || o == "auto_update_stats" ? 1L : 0L)))).ToArray());
                return "temp.\"sys.databases\"";
            }
            if (name == "sys.syslogins")
            {
                Exec("CREATE TEMP TABLE IF NOT EXISTS \"sys.syslogins\" (name TEXT, loginname TEXT, sid BLOB)");
                Exec("DELETE FROM temp.\"sys.syslogins\"");
                foreach (string login in Server.Logins.Keys)
                    Exec("INSERT INTO temp.\"sys.syslogins\" VALUES (@n, @n, @s)", ("@n", login),
                        ("@s", login.Equals("sa", StringComparison.OrdinalIgnoreCase) ? new byte[] { 1 } : System.Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes(login))));
                return "temp.\"sys.syslogins\"";
            }
            if (!views.Contains(view))
            {
                string select;
                switch (name)
                {
                    case "sysobjects":
                        // Inline functions are kept as views, so here they show as views with
                        // xtype V, not as the inline-function type SQL Server gives them.
                        select = "SELECT rowid AS id, name, CASE type WHEN 'view' THEN 'V' ELSE 'U' END AS xtype, CASE type WHEN 'view' THEN 'V' ELSE 'U' END AS type, 1 AS uid FROM " + s + ".sqlite_master WHERE type IN ('table', 'view') AND " + NotInternal() +
                                 " UNION ALL SELECT 1000000 + rowid, name, 'P', 'P', 1 FROM " + s + ".__procs";
                        break;
                    case "syscolumns":
                        select = "SELECT m.rowid AS id, p.name AS name, TSQL_XTYPE(p.type) AS xtype, TSQL_XTYPE(p.type) AS xusertype, TSQL_LENGTH(p.type) AS length, p.cid + 1 AS colid, 1 - p.\"notnull\" AS isnullable FROM " + s + ".sqlite_master m JOIN pragma_table_info(m.name, '" + (schema ?? "main").Replace("'", "''") + "') p WHERE m.type IN ('table', 'view') AND " + NotInternal("m.");
                        break;
                    case "INFORMATION_SCHEMA.TABLES":
                        // Every object is reported in schema dbo, even a function kept as a view
                        // named s.f. SQL Server lists no inline functions in
                        // INFORMATION_SCHEMA.TABLES and reports each object's real schema.
                        select = "SELECT '" + db + "' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, CASE type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END AS TABLE_TYPE FROM " + s + ".sqlite_master WHERE type IN ('table', 'view') AND " + NotInternal();
                        break;
                    case "INFORMATION_SCHEMA.COLUMNS":
                        select = "SELECT '" + db + "' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, m.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION, p.dflt_value AS COLUMN_DEFAULT, " +
                                 "CASE p.\"notnull\" WHEN 1 THEN 'NO' ELSE 'YES' END AS IS_NULLABLE, TSQL_BASETYPE(p.type) AS DATA_TYPE, TSQL_CHARLEN(p.type) AS CHARACTER_MAXIMUM_LENGTH, " +
                                 "TSQL_PRECISION(p.type) AS NUMERIC_PRECISION, TSQL_SCALE(p.type) AS NUMERIC_SCALE FROM " + s + ".sqlite_master m JOIN pragma_table_info(m.name, '" + (schema ?? "main").Replace("'", "''") + "') p WHERE m.type IN ('table', 'view') AND " + NotInternal("m.");
                        break;
                    case "INFORMATION_SCHEMA.TABLE_CONSTRAINTS":
                        // Only primary keys are listed. Each is named from its CONSTRAINT clause,
                        // or as PK_ followed by the table name. SQL Server also lists UNIQUE,
                        // FOREIGN KEY and CHECK constraints and gives an unnamed key a generated
                        // name.
                        select = "SELECT '" + db + "' AS CONSTRAINT_CATALOG, 'dbo' AS CONSTRAINT_SCHEMA, TSQL_PKNAME(m.sql, m.name) AS CONSTRAINT_NAME, 'dbo' AS TABLE_SCHEMA, m.name AS TABLE_NAME, 'PRIMARY KEY' AS CONSTRAINT_TYPE FROM " + s + ".sqlite_master m " +
                                 "WHERE m.type = 'table' AND " + NotInternal("m.") + " AND EXISTS (SELECT 1 FROM pragma_table_info(m.name, '" + (schema ?? "main").Replace("'", "''") + "') p WHERE p.pk > 0)";
                        break;
                    case "INFORMATION_SCHEMA.KEY_COLUMN_USAGE":
                        select = "SELECT '" + db + "' AS CONSTRAINT_CATALOG, 'dbo' AS CONSTRAINT_SCHEMA, TSQL_PKNAME(m.sql, m.name) AS CONSTRAINT_NAME, 'dbo' AS TABLE_SCHEMA, m.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.pk AS ORDINAL_POSITION FROM " + s + ".sqlite_master m " +
                                 "JOIN pragma_table_info(m.name, '" + (schema ?? "main").Replace("'", "''") + "') p WHERE m.type = 'table' AND p.pk > 0 AND " + NotInternal("m.");
                        break;
                    case "sys.schemas":
                        select = "SELECT 'dbo' AS name, 1 AS schema_id, 1 AS principal_id UNION ALL SELECT 'guest', 2, 2 UNION ALL SELECT 'INFORMATION_SCHEMA', 3, 3 UNION ALL SELECT 'sys', 4, 4 " +
                                 "UNION ALL SELECT name, 4 + rowid, 1 FROM " + s + ".__schemas";
                        break;
                    case "INFORMATION_SCHEMA.ROUTINES":
                        // ROUTINE_DEFINITION holds only the stored body after AS, while SQL Server
                        // gives the whole CREATE PROCEDURE text; functions kept as views are not
                        // listed at all.
                        select = "SELECT '" + db + "' AS ROUTINE_CATALOG, 'dbo' AS ROUTINE_SCHEMA, name AS ROUTINE_NAME, 'PROCEDURE' AS ROUTINE_TYPE, body AS ROUTINE_DEFINITION FROM " + s + ".__procs";
                        break;
                    default:
                        throw new SqlError(208, "Invalid object name '" + name + "'.");
                }
                Exec("CREATE TEMP VIEW IF NOT EXISTS " + Translator.Quote(view) + " AS " + select);
                views.Add(view);
            }
            return "temp." + Translator.Quote(view);
        }

        /// <summary>The on/off options of a database that sys.databases shows as is_&lt;option&gt;_on.</summary>
        public static readonly string[] DatabaseOptions =
        {
            "ansi_null_default", "ansi_nulls", "ansi_padding", "ansi_warnings", "arithabort", "auto_close", "auto_create_stats", "auto_shrink",
            "auto_update_stats_async", "auto_update_stats", "concat_null_yields_null", "cursor_close_on_commit", "date_correlation", "db_chaining",
            "honor_broker_priority", "numeric_roundabort", "quoted_identifier", "read_committed_snapshot", "recursive_triggers",
            "transform_noise_words", "trustworthy", "change_tracking"
        };

        /// <summary>An object name as SQLite keeps it: [dbo].[t] is t, [s].[f] is "s.f".</summary>
        public static string ObjectName(string text)
        {
            var parts = Lexer.Tokenize(text).Where(t => t.IsName).Select(t => t.Name).ToList();
            if (parts.Count > 1 && parts[parts.Count - 2].Equals("dbo", StringComparison.OrdinalIgnoreCase)) return parts.Last();
            return string.Join(".", parts.Skip(Math.Max(0, parts.Count - 2)));
        }

        public bool ObjectExists(string name) =>
            Scalar("SELECT 1 FROM sqlite_master WHERE type IN ('table', 'view') AND name = @n COLLATE NOCASE", ("@n", name)) != null;

        /// <summary>The declared type of a column of one of the tables a statement names.</summary>
        public SqlType ColumnType(List<Tok> toks, string column)
        {
            for (int i = 0; i < toks.Count; i++)
            {
                if (!(toks[i].Is("FROM") || toks[i].Is("UPDATE") || toks[i].Is("INTO") || toks[i].Is("JOIN"))) continue;
                int j = Translator.NextWord(toks, i);
                if (j < 0 || !toks[j].IsName) continue;
                while (j + 2 < toks.Count && toks[j + 1].Text == "." && toks[j + 2].IsName) j += 2;
                string decl = DeclaredType(toks[j].Name, column);
                if (decl != null) return SqlType.FromDecl(decl);
            }
            return null;
        }

        public string DeclaredType(string table, string column)
        {
            foreach (var row in Rows("SELECT name, type FROM pragma_table_info(@t)", ("@t", table)))
                if (string.Equals((string)row[0], column, StringComparison.OrdinalIgnoreCase)) return (string)row[1];
            return null;
        }

        public string TableName(string table)
        {
            return (string)Scalar("SELECT name FROM sqlite_master WHERE type = 'table' AND name = @t COLLATE NOCASE", ("@t", table));
        }

        /// <summary>Emulates an IDENTITY column: a trigger numbers rows inserted without a value.</summary>
        public void CreateIdentityTrigger(string table, string col, long seed, long incr)
        {
            string t = Translator.Quote(table), c = Translator.Quote(col);
            Exec("DROP TRIGGER IF EXISTS " + Translator.Quote("__identity_" + table));
            // Each new value is MAX of the column plus the increment, so numbers of deleted top
            // rows are reused; for example with seed 1 and increment 1, rows 1, 2, 3, deleting 3
            // and inserting gives 3 again where SQL Server gives 4.
            Exec("CREATE TRIGGER " + Translator.Quote("__identity_" + table) + " AFTER INSERT ON " + t + " WHEN NEW." + c + " IS NULL BEGIN UPDATE " + t + " SET " + c +
                 " = (SELECT IFNULL(MAX(" + c + ") + " + incr + ", " + seed + ") FROM " + t + ") WHERE rowid = NEW.rowid; END");
        }

        public string IdentityColumn(string table) => (string)Scalar("SELECT col FROM __identity WHERE tbl = @t", ("@t", table));

        /// <summary>Rebuilds a table from its CREATE statement with changed column and constraint
        /// definitions, keeping its rows, indexes and identity.</summary>
        public void Rebuild(string table, Func<List<List<Tok>>, List<List<Tok>>> change)
        {
            string name = TableName(table) ?? throw new SqlError(4902, "Cannot find the object \"" + table + "\" because it does not exist or you do not have permissions.");
            string sql = (string)Scalar("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @t", ("@t", name));
            var toks = Lexer.Tokenize(sql);
            int open = toks.FindIndex(t => t.Text == "(");
            int close = Translator.MatchParen(toks, open);
            var defs = SplitTopLevel(toks.GetRange(open + 1, close - open - 1));
            var oldCols = defs.Where(IsColumnDef).Select(d => d.First(t => t.Kind != TK.WS).Name).ToList();
            var newDefs = change(defs);
            var newCols = newDefs.Where(IsColumnDef).Select(d => d.First(t => t.Kind != TK.WS).Name).ToList();
            var keep = oldCols.Where(c => newCols.Contains(c, StringComparer.OrdinalIgnoreCase)).Select(Translator.Quote).ToList();
            var indexes = Rows("SELECT sql FROM sqlite_master WHERE type = 'index' AND tbl_name = @t AND sql IS NOT NULL", ("@t", name)).Select(r => (string)r[0]).ToList();
            string identity = IdentityColumn(name);
            var identityRow = identity == null ? null : Rows("SELECT seed, incr FROM __identity WHERE tbl = @t", ("@t", name))[0];
            Exec("BEGIN");
            try
            {
                Exec("CREATE TABLE \"__rebuild\" (" + string.Join(",", newDefs.Select(Lexer.Text)) + ")");
                Exec("INSERT INTO \"__rebuild\" (" + string.Join(", ", keep) + ") SELECT " + string.Join(", ", keep) + " FROM " + Translator.Quote(name));
                Exec("DROP TABLE " + Translator.Quote(name));
                Exec("ALTER TABLE \"__rebuild\" RENAME TO " + Translator.Quote(name));
                // An index that names a removed column is silently not recreated, whereas SQL
                // Server refuses to drop a column that an index depends on.
                foreach (string index in indexes)
                    if (Lexer.Tokenize(index).Where(t => t.IsName).All(t => !oldCols.Contains(t.Name, StringComparer.OrdinalIgnoreCase) || newCols.Contains(t.Name, StringComparer.OrdinalIgnoreCase)))
                        Exec(index);
                if (identity != null && newCols.Contains(identity, StringComparer.OrdinalIgnoreCase))
                    CreateIdentityTrigger(name, identity, (long)identityRow[0], (long)identityRow[1]);
                else if (identity != null)
                    Exec("DELETE FROM __identity WHERE tbl = @t", ("@t", name));
                Exec("COMMIT");
            }
            catch
            {
                Exec("ROLLBACK");
                throw;
            }
        }

        private static readonly string[] ConstraintWords = { "CONSTRAINT", "PRIMARY", "UNIQUE", "CHECK", "FOREIGN" };

        public static bool IsColumnDef(List<Tok> def)
        {
            Tok first = def.FirstOrDefault(t => t.Kind != TK.WS);
            return first != null && !(first.Kind == TK.Word && ConstraintWords.Any(w => first.Is(w)));
        }

        public static List<List<Tok>> SplitTopLevel(List<Tok> toks)
        {
            var parts = new List<List<Tok>> { new List<Tok>() };
            int depth = 0;
            foreach (Tok t in toks)
            {
                if (t.Text == "(") depth++;
                if (t.Text == ")") depth--;
                if (depth == 0 && t.Text == ",") { parts.Add(new List<Tok>()); continue; }
                parts[parts.Count - 1].Add(t);
            }
            return parts.Where(p => p.Any(t => t.Kind != TK.WS)).ToList();
        }

        /// <summary>Removes the constraint of that name from a column or table definition; a table
        /// constraint goes whole. Returns false when the definition does not hold it.</summary>
        public static bool RemoveConstraint(List<List<Tok>> defs, string constraint)
        {
            for (int d = 0; d < defs.Count; d++)
            {
                var def = defs[d];
                for (int i = 0; i < def.Count; i++)
                {
                    if (!def[i].Is("CONSTRAINT")) continue;
                    int n = Translator.NextWord(def, i);
                    if (!def[n].Name.Equals(constraint, StringComparison.OrdinalIgnoreCase)) continue;
                    if (!IsColumnDef(def)) { defs.RemoveAt(d); return true; }
                    int end = Translator.NextWord(def, n);
                    if (def[end].Is("DEFAULT"))
                    {
                        end = Translator.NextWord(def, end);
                        if (def[end].Text == "-" || def[end].Text == "+") end = Translator.NextWord(def, end);
                        if (def[end].Text == "(") end = Translator.MatchParen(def, end);
                    }
                    else
                    {
                        while (end + 1 < def.Count && !(def[end + 1].Kind == TK.Word && new[] { "CONSTRAINT", "NOT", "NULL", "DEFAULT", "COLLATE", "CHECK", "REFERENCES" }.Any(w => def[end + 1].Is(w))))
                            end++;
                    }
                    def.RemoveRange(i, end - i + 1);
                    return true;
                }
            }
            return false;
        }
    }

    /// <summary>The T-SQL functions that SQLite lacks, registered on every connection.</summary>
    public static class Functions
    {
        private static readonly Dictionary<string, int> XTypes = new Dictionary<string, int>
        {
            ["bigint"] = 127, ["smallint"] = 52, ["tinyint"] = 48, ["int"] = 56, ["integer"] = 56, ["bit"] = 104, ["smallmoney"] = 122, ["money"] = 60,
            ["decimal"] = 106, ["numeric"] = 108, ["float"] = 62, ["real"] = 59, ["smalldatetime"] = 58, ["datetime"] = 61, ["date"] = 40,
            ["nvarchar"] = 231, ["varchar"] = 167, ["nchar"] = 239, ["char"] = 175, ["ntext"] = 99, ["text"] = 35,
            ["varbinary"] = 165, ["binary"] = 173, ["image"] = 34, ["uniqueidentifier"] = 36,
        };

        private static string BaseType(string decl) => (decl ?? "").Split('(')[0].Trim().ToLowerInvariant();

        /// <summary>Precision (part 0) or scale (part 1) of a decimal or numeric type; null for others.</summary>
        private static long? Numeric(string decl, int part, long missing)
        {
            string b = BaseType(decl);
            if (b != "decimal" && b != "numeric") return null;
            string[] sizes = decl.Contains("(") ? decl.Split('(', ')')[1].Split(',') : new string[0];
            return sizes.Length > part ? long.Parse(sizes[part].Trim()) : missing;
        }

        public static void Register(SqliteConnection conn)
        {
            conn.CreateFunction("TSQL_XTYPE", (string decl) => XTypes.TryGetValue(BaseType(decl), out int x) ? x : 0);
            conn.CreateFunction("TSQL_LENGTH", (string decl) =>
            {
                string b = BaseType(decl);
                int open = (decl ?? "").IndexOf('(');
                int size = open > 0 && int.TryParse(decl.Substring(open + 1).Split(',', ')')[0], out int n) ? n : -1;
                if (b.Contains("char") || b.Contains("binary")) return size < 0 ? -1 : b.StartsWith("n") ? size * 2 : size;
                return b switch { "bigint" => 8, "int" or "integer" => 4, "smallint" => 2, "tinyint" or "bit" => 1, "money" or "float" or "datetime" => 8, "decimal" or "numeric" => 9, _ => 16 };
            });
            conn.CreateFunction("TSQL_BASETYPE", (string decl) => BaseType(decl));
            conn.CreateFunction("TSQL_CHARLEN", (string decl) =>
            {
                string b = BaseType(decl);
                if (!b.Contains("char") && !b.Contains("binary")) return (long?)null;
                string size = decl.Contains("(") ? decl.Split('(', ')')[1].Trim() : "1";
                return size.Equals("max", StringComparison.OrdinalIgnoreCase) ? -1 : long.Parse(size);
            });
            conn.CreateFunction("TSQL_PRECISION", (string decl) => Numeric(decl, 0, 18));
            conn.CreateFunction("TSQL_SCALE", (string decl) => Numeric(decl, 1, 0));
            conn.CreateFunction("TSQL_PKNAME", (string sql, string table) =>
            {
                var toks = Lexer.Tokenize(sql ?? "").Where(t => t.Kind != TK.WS).ToList();
                int at = toks.FindIndex(t => t.Is("PRIMARY"));
                return at >= 2 && toks[at - 2].Is("CONSTRAINT") ? toks[at - 1].Name : "PK_" + table;
            });
            conn.CreateFunction("TSQL_CHARINDEX", (string find, string s) => s == null || find == null ? (long?)null : s.IndexOf(find, StringComparison.OrdinalIgnoreCase) + 1);
            conn.CreateFunction("TSQL_LEFT", (string s, long n) => s == null ? null : s.Substring(0, (int)Math.Min(n, s.Length)));
            conn.CreateFunction("TSQL_RIGHT", (string s, long n) => s == null ? null : s.Substring(s.Length - (int)Math.Min(n, s.Length)));
            // There is no length limit here; SQL Server returns NULL when the input is longer than
            // 128 characters.
            conn.CreateFunction("TSQL_QUOTENAME", (string s) => s == null ? null : "[" + s.Replace("]", "]]") + "]");
            // Only a few properties get fixed text; every other property gives null, including
            // ones such as Collation that SQL Server answers.
            conn.CreateFunction("TSQL_SERVERPROPERTY", (string p) => p == null ? null : p.Equals("ProductVersion", StringComparison.OrdinalIgnoreCase) ? "11.0.3128.0" :
                p.Equals("ServerName", StringComparison.OrdinalIgnoreCase) || p.Equals("MachineName", StringComparison.OrdinalIgnoreCase) ? "STANDIN" :
                p.Equals("Edition", StringComparison.OrdinalIgnoreCase) ? "Developer Edition (stand-in)" : null);
            conn.CreateFunction("TSQL_NEWID", () => Guid.NewGuid().ToString().ToUpperInvariant(), false);
            conn.CreateFunction("TSQL_DATETIME", (object v) => v == null ? null : Values.DateText(Values.ToDateTime(v)));
        }
    }
}
