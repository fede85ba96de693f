// Stand-in for SQL Server: translates the T-SQL that the suite's parts send into SQLite.
//
// Statement shapes handled, with the part that sends them:
//   SELECT ... FROM t [INNER|LEFT JOIN ...] WHERE c = @p            006, 007, 008, 011, 014 (sp_executesql)
//   SELECT COUNT(*) FROM (SELECT TOP 100 * FROM t ...) T1, TOP n      007, 008 (TOP becomes LIMIT)
//   SELECT name = CASE ... END (a select item named by assignment)    007, 008
//   ISNULL(a, b), CASE WHEN ... END, GETDATE(), LEN(), CONVERT(), CAST 007, 008, 013
//   INSERT INTO t (cols) VALUES (@p0, ...)                         012
//   UPDATE t SET c = @v WHERE Codigo = @codigo, DELETE ... WHERE     010, 011
//   TRUNCATE TABLE t; SET IDENTITY_INSERT t ON|OFF                   012
//   [db].[dbo].[t], db.dbo.sysobjects, dbo.t                        010, 013
//   sysobjects / syscolumns with xtype codes (U, 56 int, 60 money)   013
//   Information_Schema.ROUTINES / TABLES / COLUMNS / TABLE_CONSTRAINTS /
//   KEY_COLUMN_USAGE, sys.databases                                  010, 013 (ZalriLio), 005
//   ALTER TABLE [dbo].t ADD c type NULL | DROP COLUMN c | ALTER COLUMN c type NULL   013
//   ALTER TABLE t ADD CONSTRAINT DF DEFAULT ('') FOR c               013
//   ALTER TABLE t DROP CONSTRAINT c | DROP PK_x                      013
//   CONVERT(VARCHAR, money) giving 125.00, REPLACE(...)              013
//   sp_rename 'T', 'N' | 'T.c', 'n', 'COLUMN' | @Origen, @Destino     013
//   sp_helpdb [@dbname], sp_updatestats, sp_configure, RECONFIGURE   013, 010, 011
//   [db].[dbo].[proc] and "proc @a, @b" calls of customer procedures 010, 006
//   BACKUP DATABASE, DBCC CHECKDB, ALTER INDEX ... REBUILD,
//   UPDATE STATISTICS (in the customer procedures that 010 calls)     010
//   CREATE/DROP DATABASE, CREATE TABLE with T-SQL types and IDENTITY,
//   CREATE PROCEDURE with parameters and a body ending in RETURN n    tests and set-up
//   IF [NOT] EXISTS (...) / IF expr, BEGIN ... END, ELSE; DECLARE/SET  005
//   CREATE/ALTER DATABASE ... SET option ON|OFF, ALTER AUTHORIZATION,
//   sys.databases option columns, sys.schemas, sys.syslogins, 0x01,
//   CREATE SCHEMA, CREATE/DROP FUNCTION s.f() RETURNS TABLE AS RETURN SELECT,
//   OBJECT_ID('s.f'), SERVERPROPERTY('ProductVersion'), QUOTENAME()  005
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>
    /// Turns a T-SQL batch into SQLite text in three steps: Lexer.Tokenize cuts it into tokens that
    /// keep their whitespace, Lexer.Split groups those tokens into statements, and
    /// Translator.Rewrite walks one statement's tokens and writes SQLite text, mapping names
    /// through the Scope the Translator was built with.
    /// </summary>
    public enum TK { WS, Word, QIdent, Str, Num, Var, Sym }

    public class Tok
    {
        public TK Kind;
        public string Text;
        public Tok(TK kind, string text) { Kind = kind; Text = text; }

        /// <summary>The identifier's name without brackets or quotes.</summary>
        public string Name => Kind == TK.QIdent ? Text.Substring(1, Text.Length - 2).Replace("]]", "]").Replace("\"\"", "\"") : Text;
        public bool Is(string word) => Kind == TK.Word && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase);
        public bool IsName => Kind == TK.Word || Kind == TK.QIdent;
        /// <summary>The value of a string literal.</summary>
        public string StrValue => Text.Substring(Text.IndexOf('\'') + 1, Text.Length - Text.IndexOf('\'') - 2).Replace("''", "'");
        public override string ToString() => Text;
    }

    public static class Lexer
    {
        public static List<Tok> Tokenize(string sql)
        {
            var list = new List<Tok>();
            int i = 0;
            while (i < sql.Length)
            {
                char c = sql[i];
                int start = i;
                if (char.IsWhiteSpace(c))
                {
                    while (i < sql.Length && char.IsWhiteSpace(sql[i])) i++;
                    list.Add(new Tok(TK.WS, sql.Substring(start, i - start)));
                }
                else if (c == '-' && i + 1 < sql.Length && sql[i + 1] == '-')
                {
                    while (i < sql.Length && sql[i] != '\n') i++;
                    list.Add(new Tok(TK.WS, " "));
                }
                else if (c == '/' && i + 1 < sql.Length && sql[i + 1] == '*')
                {
                    int end = sql.IndexOf("*/", i + 2, StringComparison.Ordinal);
                    i = end < 0 ? sql.Length : end + 2;
                    list.Add(new Tok(TK.WS, " "));
                }
                else if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < sql.Length && sql[i + 1] == '\''))
                {
                    i = sql.IndexOf('\'', i) + 1;
                    while (i < sql.Length)
                    {
                        if (sql[i] == '\'' && i + 1 < sql.Length && sql[i + 1] == '\'') i += 2;
                        else if (sql[i] == '\'') break;
                        else i++;
                    }
                    i++;
                    // An unclosed string literal runs to the end of the batch without error here,
                    // whereas SQL Server rejects the batch with an unclosed quotation mark error.
                    list.Add(new Tok(TK.Str, sql.Substring(start, Math.Min(i, sql.Length) - start)));
                }
                else if (c == '[' || c == '"')
                {
                    char close = c == '[' ? ']' : '"';
                    i++;
                    while (i < sql.Length)
                    {
                        if (sql[i] == close && i + 1 < sql.Length && sql[i + 1] == close) i += 2;
                        else if (sql[i] == close) break;
                        else i++;
                    }
                    i++;
                    list.Add(new Tok(TK.QIdent, sql.Substring(start, Math.Min(i, sql.Length) - start)));
                }
                else if (c == '@')
                {
                    i++;
                    while (i < sql.Length && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '@' || sql[i] == '#' || sql[i] == '$')) i++;
                    list.Add(new Tok(TK.Var, sql.Substring(start, i - start)));
                }
                else if (c == '0' && i + 1 < sql.Length && (sql[i + 1] == 'x' || sql[i + 1] == 'X'))
                {
                    i += 2;
                    while (i < sql.Length && Uri.IsHexDigit(sql[i])) i++;
                    list.Add(new Tok(TK.Num, sql.Substring(start, i - start)));
                }
                else if (char.IsDigit(c) || (c == '.' && i + 1 < sql.Length && char.IsDigit(sql[i + 1])))
                {
                    while (i < sql.Length && (char.IsDigit(sql[i]) || sql[i] == '.')) i++;
                    if (i < sql.Length && (sql[i] == 'e' || sql[i] == 'E')) { i++; if (i < sql.Length && (sql[i] == '+' || sql[i] == '-')) i++; while (i < sql.Length && char.IsDigit(sql[i])) i++; }
                    list.Add(new Tok(TK.Num, sql.Substring(start, i - start)));
                }
                else if (char.IsLetter(c) || c == '_' || c == '#')
                {
                    while (i < sql.Length && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '#' || sql[i] == '$')) i++;
                    list.Add(new Tok(TK.Word, sql.Substring(start, i - start)));
                }
                else
                {
                    string two = i + 1 < sql.Length ? sql.Substring(i, 2) : "";
                    if (two == "<>" || two == "<=" || two == ">=" || two == "!=" || two == "::") i += 2; else i++;
                    list.Add(new Tok(TK.Sym, sql.Substring(start, i - start)));
                }
            }
            return list;
        }

        private static readonly HashSet<string> LineStarters = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "INSERT", "UPDATE", "DELETE", "EXEC", "EXECUTE", "DECLARE", "RETURN", "PRINT", "CREATE", "DROP", "ALTER", "TRUNCATE", "BACKUP", "DBCC", "USE", "RECONFIGURE" };

        /// <summary>Splits a batch into statements at top-level semicolons and at lines that start
        /// with a statement keyword. A CREATE PROCEDURE takes the whole batch, as in SQL Server.</summary>
        public static List<List<Tok>> Split(List<Tok> toks)
        {
            var result = new List<List<Tok>>();
            var words = toks.Where(t => t.Kind != TK.WS).ToList();
            if (words.Count > 1 && words[0].Is("CREATE") && (words[1].Is("PROC") || words[1].Is("PROCEDURE") || words[1].Is("FUNCTION")))
            {
                result.Add(toks);
                return result;
            }
            var current = new List<Tok>();
            int depth = 0;
            for (int i = 0; i < toks.Count; i++)
            {
                Tok t = toks[i];
                if (t.Text == "(" || t.Is("CASE") || (t.Is("BEGIN") && !NextWordIs(toks, i, "TRAN", "TRANSACTION"))) depth++;
                if (t.Text == ")" || t.Is("END")) depth--;
                bool lineStart = i > 0 && toks[i - 1].Kind == TK.WS && toks[i - 1].Text.Contains('\n');
                if (depth == 0 && t.Text == ";")
                {
                    Flush(result, ref current);
                    continue;
                }
                if (depth == 0 && lineStart && LineStarters.Contains(t.Text) && t.Kind == TK.Word && current.Any(x => x.Kind != TK.WS))
                    Flush(result, ref current);
                // "DECLARE @v INT SET @v = ... IF @v > 1 EXEC(...)" on one line: SET, IF and EXEC
                // start a statement after a DECLARE or SET.
                else if (depth == 0 && t.Kind == TK.Word && (t.Is("SET") || t.Is("IF") || t.Is("EXEC") || t.Is("EXECUTE")) &&
                         current.FirstOrDefault(x => x.Kind != TK.WS) is Tok head && (head.Is("DECLARE") || head.Is("SET")))
                    Flush(result, ref current);
                current.Add(t);
            }
            Flush(result, ref current);
            return result;
        }

        private static bool NextWordIs(List<Tok> toks, int i, params string[] words)
        {
            for (int j = i + 1; j < toks.Count; j++)
                if (toks[j].Kind != TK.WS) return words.Any(w => toks[j].Is(w));
            return false;
        }

        private static void Flush(List<List<Tok>> result, ref List<Tok> current)
        {
            if (current.Any(x => x.Kind != TK.WS)) result.Add(current);
            current = new List<Tok>();
        }

        public static string Text(IEnumerable<Tok> toks) => string.Concat(toks.Select(t => t.Text));
    }

    /// <summary>Rewrites one DML or DDL statement, token by token, into SQLite's dialect.</summary>
    public class Translator
    {
        private readonly Scope scope;
        public Translator(Scope scope) { this.scope = scope; }

        public static string Quote(string name) => "\"" + name.Replace("\"", "\"\"") + "\"";

        /// <summary>
        /// LEN maps to SQLite's LENGTH, which counts trailing spaces that SQL Server's LEN leaves
        /// out. ISNULL maps to IFNULL, which does not convert the result to the first argument's
        /// type as SQL Server does.
        /// </summary>
        private static readonly Dictionary<string, string> Functions = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            ["ISNULL"] = "IFNULL", ["LEN"] = "LENGTH", ["SUBSTRING"] = "SUBSTR",
            ["CHARINDEX"] = "TSQL_CHARINDEX", ["LEFT"] = "TSQL_LEFT", ["RIGHT"] = "TSQL_RIGHT", ["NEWID"] = "TSQL_NEWID",
            ["QUOTENAME"] = "TSQL_QUOTENAME", ["SERVERPROPERTY"] = "TSQL_SERVERPROPERTY",
        };

        private static readonly Dictionary<string, string> SystemVariables = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            ["@@ROWCOUNT"] = "changes()", ["@@IDENTITY"] = "last_insert_rowid()", ["@@VERSION"] = "'Microsoft SQL Server (stand-in on SQLite)'",
            ["@@SERVERNAME"] = "'STANDIN'", ["@@SPID"] = "51", ["@@ERROR"] = "0",
        };

        /// <summary>T-SQL's select items "name = expr" become "expr AS name".</summary>
        private static List<Tok> AliasAssignments(List<Tok> toks)
        {
            for (int i = 0; i < toks.Count; i++)
            {
                if (!toks[i].Is("SELECT")) continue;
                int depth = 0, end = toks.Count;
                for (int j = i + 1; j < toks.Count && end == toks.Count; j++)
                {
                    if (toks[j].Text == "(") depth++;
                    else if (toks[j].Text == ")" && depth-- == 0) end = j;
                    else if (depth == 0 && (toks[j].Is("FROM") || toks[j].Is("WHERE") || toks[j].Is("UNION") || toks[j].Is("ORDER") || toks[j].Is("GROUP"))) end = j;
                }
                var items = Scope.SplitTopLevel(toks.GetRange(i + 1, end - i - 1));
                if (!items.Any(IsAssignment)) continue;
                var list = new List<Tok>();
                foreach (var item in items)
                {
                    if (list.Count > 0) list.Add(new Tok(TK.Sym, ","));
                    if (!IsAssignment(item)) { list.AddRange(item); continue; }
                    int eq = item.FindIndex(t => t.Text == "=");
                    list.Add(new Tok(TK.WS, " "));
                    list.AddRange(item.Skip(eq + 1));
                    list.AddRange(Lexer.Tokenize(" AS "));
                    list.Add(item.First(t => t.Kind != TK.WS));
                    list.Add(new Tok(TK.WS, " "));
                }
                toks = toks.Take(i + 1).Concat(list).Concat(toks.Skip(end)).ToList();
            }
            return toks;
        }

        private static bool IsAssignment(List<Tok> item)
        {
            var words = item.Where(t => t.Kind != TK.WS).ToList();
            return words.Count > 2 && words[0].IsName && words[1].Text == "=";
        }

        public string Rewrite(List<Tok> input)
        {
            var toks = AliasAssignments(input.ToList());
            var output = new StringBuilder();
            var limits = new Dictionary<int, string>();
            int depth = 0;
            for (int i = 0; i < toks.Count; i++)
            {
                Tok t = toks[i];
                if (t.Text == "(") depth++;
                if (t.Text == ")")
                {
                    if (limits.TryGetValue(depth, out string lim)) { output.Append(" LIMIT " + lim + " "); limits.Remove(depth); }
                    depth--;
                }
                if (t.Kind == TK.Str) { output.Append(t.Text[0] == '\'' ? t.Text : t.Text.Substring(1)); continue; }
                if (t.Is("SELECT"))
                {
                    output.Append(t.Text);
                    int j = NextWord(toks, i);
                    if (j > 0 && toks[j].Is("DISTINCT")) { output.Append(" DISTINCT"); i = j; j = NextWord(toks, i); }
                    if (j > 0 && toks[j].Is("TOP"))
                    {
                        int k = NextWord(toks, j);
                        if (toks[k].Text == "(") { limits[depth] = Lexer.Text(toks.Skip(k + 1).TakeWhile(x => x.Text != ")")); k = toks.FindIndex(k, x => x.Text == ")"); }
                        else limits[depth] = toks[k].Text;
                        i = k;
                    }
                    continue;
                }
                // A WITH (NOLOCK) hint is dropped and has no effect on how the read is done; SQL
                // Server reads with read-uncommitted isolation under this hint.
                if (t.Is("WITH") && NextText(toks, i) == "(" && toks.Skip(i + 1).Where(x => x.Kind != TK.WS).Skip(1).FirstOrDefault()?.Is("NOLOCK") == true)
                {
                    i = toks.FindIndex(i, x => x.Text == ")");
                    continue;
                }
                if (t.IsName && NextText(toks, i) == "(" && t.Kind == TK.Word)
                {
                    if (t.Is("CONVERT") || t.Is("CAST")) { i = Convert(toks, i, output); continue; }
                    if (t.Is("OBJECT_ID") && toks[NextWord(toks, NextWord(toks, i))].Kind == TK.Str)
                    {
                        int arg = NextWord(toks, NextWord(toks, i));
                        string name = Scope.ObjectName(toks[arg].StrValue).Replace("'", "''");
                        output.Append("(SELECT id FROM (SELECT rowid AS id FROM sqlite_master WHERE type IN ('table', 'view') AND name = '" + name + "' COLLATE NOCASE " +
                                      "UNION ALL SELECT 1000000 + rowid FROM __procs WHERE name = '" + name + "') LIMIT 1)");
                        i = NextWord(toks, arg);
                        continue;
                    }
                    // GETDATE() yields local time as text with fractional seconds, and any tokens
                    // up to the first closing parenthesis are skipped; SQL Server returns a
                    // datetime value.
                    if (t.Is("GETDATE")) { output.Append("strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime')"); i = toks.FindIndex(i, x => x.Text == ")"); continue; }
                    if (Functions.TryGetValue(t.Text, out string fn)) { output.Append(fn); continue; }
                }
                if (t.IsName)
                {
                    i = Name(toks, i, output);
                    continue;
                }
                if (t.Kind == TK.Num && t.Text.StartsWith("0x", StringComparison.OrdinalIgnoreCase)) { output.Append("X'" + t.Text.Substring(2) + "'"); continue; }
                // A plus sign becomes string concatenation only when a string literal stands right
                // beside it, so two text columns added together are summed numerically by SQLite,
                // while SQL Server concatenates them by type.
                if (t.Kind == TK.Sym && t.Text == "+" && IsStringOperand(toks, i)) { output.Append("||"); continue; }
                if (t.Kind == TK.Var && SystemVariables.TryGetValue(t.Text, out string sysvar)) { output.Append(sysvar); continue; }
                output.Append(t.Text);
            }
            if (limits.TryGetValue(0, out string last)) output.Append(" LIMIT " + last);
            return output.ToString();
        }

        private static bool IsStringOperand(List<Tok> toks, int i)
        {
            int before = i - 1; while (before >= 0 && toks[before].Kind == TK.WS) before--;
            int after = i + 1; while (after < toks.Count && toks[after].Kind == TK.WS) after++;
            return (before >= 0 && toks[before].Kind == TK.Str) || (after < toks.Count && toks[after].Kind == TK.Str);
        }

        public static int NextWord(List<Tok> toks, int i)
        {
            for (int j = i + 1; j < toks.Count; j++) if (toks[j].Kind != TK.WS) return j;
            return -1;
        }

        private static string NextText(List<Tok> toks, int i) { int j = NextWord(toks, i); return j < 0 ? null : toks[j].Text; }

        /// <summary>Multi-part names: db.dbo.obj, db..obj, dbo.obj, INFORMATION_SCHEMA.X, sys.x.</summary>
        private int Name(List<Tok> toks, int i, StringBuilder output)
        {
            var parts = new List<string> { toks[i].Name };
            int j = i;
            while (j + 2 < toks.Count && toks[j + 1].Text == "." && (toks[j + 2].IsName || toks[j + 2].Text == "." || toks[j + 2].Text == "*"))
            {
                if (toks[j + 2].Text == ".") { parts.Add(""); j += 1; continue; }
                parts.Add(toks[j + 2].Name);
                j += 2;
            }
            if (parts.Count >= 3)
            {
                string db = parts[parts.Count - 3], obj = parts[parts.Count - 1];
                output.Append(scope.ObjectIn(db, obj));
                return j;
            }
            if (parts.Count == 2 && parts[0].Equals("dbo", StringComparison.OrdinalIgnoreCase))
            {
                output.Append(Quote(parts[1]));
                return j;
            }
            if (parts.Count == 2 && (parts[0].Equals("INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase) || parts[0].Equals("sys", StringComparison.OrdinalIgnoreCase)))
            {
                output.Append(scope.CatalogView(parts[0].ToLowerInvariant() == "sys" ? "sys." + parts[1].ToLowerInvariant() : "INFORMATION_SCHEMA." + parts[1].ToUpperInvariant(), null));
                return j;
            }
            if (parts.Count == 2 && scope.ObjectExists(parts[0] + "." + parts[1]))
            {
                output.Append(Quote(parts[0] + "." + parts[1]));
                int open = NextWord(toks, j);
                if (open > 0 && toks[open].Text == "(" && NextText(toks, open) == ")") j = NextWord(toks, open);
                return j;
            }
            if (parts.Count == 1 && toks[i].Kind == TK.Word)
            {
                if (toks[i].Is("sysobjects") || toks[i].Is("syscolumns")) { output.Append(scope.CatalogView(toks[i].Text.ToLowerInvariant(), null)); return j; }
                output.Append(toks[i].Text);
                return j;
            }
            output.Append(string.Join(".", parts.Select(p => p == "*" ? p : Quote(p))));
            return j;
        }

        /// <summary>CONVERT(type, expr[, style]) and CAST(expr AS type): a money column converted to
        /// text keeps two decimals, as SQL Server writes it.</summary>
        private int Convert(List<Tok> toks, int i, StringBuilder output)
        {
            int open = NextWord(toks, i);
            int close = MatchParen(toks, open);
            var inner = toks.GetRange(open + 1, close - open - 1);
            List<Tok> typeToks, expr;
            if (toks[i].Is("CAST"))
            {
                int asAt = LastTopLevel(inner, "AS");
                expr = inner.Take(asAt).ToList();
                typeToks = inner.Skip(asAt + 1).ToList();
            }
            else
            {
                int comma = inner.FindIndex(x => x.Text == ",");
                typeToks = inner.Take(comma).ToList();
                // Any third CONVERT argument, the style, is dropped, so styles that change date or
                // number formatting in SQL Server have no effect here.
                int style = TopLevelComma(inner, comma + 1);
                expr = inner.Skip(comma + 1).Take((style < 0 ? inner.Count : style) - comma - 1).ToList();
            }
            string type = Lexer.Text(typeToks).Trim().ToLowerInvariant();
            string e = Rewrite(expr);
            if (type.Contains("char") || type.Contains("text"))
            {
                var exprWords = expr.Where(x => x.Kind != TK.WS).ToList();
                SqlType colType = exprWords.Count == 1 && exprWords[0].IsName ? scope.ColumnType(toks, exprWords[0].Name) : null;
                if (colType != null && colType.T == SqlT.Money) output.Append("printf('%.2f', " + e + ")");
                else if (colType != null && colType.T == SqlT.Decimal) output.Append("printf('%." + colType.Scale + "f', " + e + ")");
                else output.Append("CAST(" + e + " AS TEXT)");
            }
            else if (type.Contains("int") || type.StartsWith("bit")) output.Append("CAST(" + e + " AS INTEGER)");
            else if (type.Contains("date")) output.Append("TSQL_DATETIME(" + e + ")");
            else output.Append("CAST(" + e + " AS REAL)");
            return close;
        }

        public static int MatchParen(List<Tok> toks, int open)
        {
            int depth = 0;
            for (int k = open; k < toks.Count; k++)
            {
                if (toks[k].Text == "(") depth++;
                if (toks[k].Text == ")" && --depth == 0) return k;
            }
            throw new SqlError(102, "Incorrect syntax near '('.");
        }

        private static int LastTopLevel(List<Tok> toks, string word)
        {
            int depth = 0, found = -1;
            for (int k = 0; k < toks.Count; k++)
            {
                if (toks[k].Text == "(") depth++;
                if (toks[k].Text == ")") depth--;
                if (depth == 0 && toks[k].Is(word)) found = k;
            }
            return found;
        }

        private static int TopLevelComma(List<Tok> toks, int from)
        {
            int depth = 0;
            for (int k = from; k < toks.Count; k++)
            {
                if (toks[k].Text == "(") depth++;
                if (toks[k].Text == ")") depth--;
                if (depth == 0 && toks[k].Text == ",") return k;
            }
            return -1;
        }
    }
}
