// Stand-in for SQL Server: one client connection: PRELOGIN, LOGIN7, SQL batches, RPC requests,
// and the execution of each T-SQL statement against the current database.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    public class Arg
    {
        public string Name;
        public object Value;
        public SqlType Type;
        public bool Output;
        public string TargetVar;
    }

    public class Session
    {
        private readonly Server server;
        private readonly Stream stream;
        private readonly TdsWriter w = new TdsWriter();
        private string loginDb, user;
        private Scope current;
        private readonly HashSet<string> identityInsert = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        private bool noCount;

        private class ReturnSignal : Exception { public int Status; }

        public Session(Server server, TcpClient client)
        {
            this.server = server;
            stream = client.GetStream();
        }

        public void Run()
        {
            var reader = new TdsReader(stream);
            try
            {
                while (reader.ReadMessage(out byte type, out byte status, out byte[] payload))
                {
                    if ((status & 0x08) != 0 && current != null) Reset();
                    switch (type)
                    {
                        case 0x12: PreLogin(); break;
                        case 0x10: if (!Login(payload)) return; break;
                        case 0x01: Batch(payload); break;
                        case 0x03: Rpc(payload); break;
                        case 0x06: w.Done(0xFD, 0x20, 0, 0); w.Send(stream); break;
                        default:
                            w.Message(true, 40000, 1, 16, "Request type 0x" + type.ToString("X2") + " is not supported by the stand-in.");
                            w.Done(0xFD, TdsWriter.DoneError, 0, 0);
                            w.Send(stream);
                            break;
                    }
                }
            }
            catch (IOException) { }
            finally { current?.Dispose(); }
        }

        private void Reset()
        {
            identityInsert.Clear();
            noCount = false;
            if (!current.Db.Equals(loginDb, StringComparison.OrdinalIgnoreCase)) { current.Dispose(); current = new Scope(server, loginDb); }
        }

        private void PreLogin()
        {
            byte[] data = { 0x00, 0x00, 0x1A, 0x00, 0x06, 0x01, 0x00, 0x20, 0x00, 0x01, 0x02, 0x00, 0x21, 0x00, 0x01, 0x03, 0x00, 0x22, 0x00, 0x00, 0x04, 0x00, 0x22, 0x00, 0x01, 0xFF,
                            11, 0, 0x0C, 0x38, 0, 0, 0x02, 0x00, 0x00 };
            w.Raw(data);
            w.Send(stream);
        }

        private static string LoginString(byte[] p, int at, bool password = false)
        {
            int offset = BitConverter.ToUInt16(p, at), length = BitConverter.ToUInt16(p, at + 2);
            byte[] b = new byte[length * 2];
            Array.Copy(p, offset, b, 0, b.Length);
            if (password)
                for (int i = 0; i < b.Length; i++) { int x = b[i] ^ 0xA5; b[i] = (byte)(((x << 4) | (x >> 4)) & 0xFF); }
            return Encoding.Unicode.GetString(b);
        }

        private bool Login(byte[] p)
        {
            int packetSize = BitConverter.ToInt32(p, 8);
            bool integrated = (p[25] & 0x80) != 0;
            user = LoginString(p, 40);
            string password = LoginString(p, 44, true);
            string db = LoginString(p, 68);
            // Integrated authentication is always refused here; only a login listed in the logins
            // table with a matching password gets in.
            if (integrated)
                return Refuse(18452, "Login failed. The login is from an untrusted domain and cannot be used with Integrated authentication.");
            if (!server.Logins.TryGetValue(user, out string expected) || expected != password)
                return Refuse(18456, "Login failed for user '" + user + "'.");
            loginDb = db == "" ? "master" : server.Resolve(db);
            if (loginDb == null)
            {
                w.Message(true, 4060, 1, 11, "Cannot open database \"" + db + "\" requested by the login. The login failed.");
                return Refuse(18456, "Login failed for user '" + user + "'.");
            }
            current = new Scope(server, loginDb);
            w.EnvChange(1, loginDb, "master");
            w.Message(false, 5701, 2, 0, "Changed database context to '" + loginDb + "'.");
            w.EnvCollation();
            w.EnvChange(2, "us_english", "");
            w.Message(false, 5703, 1, 0, "Changed language setting to us_english.");
            w.LoginAck();
            if (packetSize >= 512 && packetSize <= 32767) w.PacketSize = packetSize;
            w.EnvChange(4, w.PacketSize.ToString(), "4096");
            w.Done(0xFD, 0, 0, 0);
            w.Send(stream);
            return true;
        }

        private bool Refuse(int number, string message)
        {
            w.Message(true, number, 1, 14, message);
            w.Done(0xFD, TdsWriter.DoneError, 0, 0);
            w.Send(stream);
            return false;
        }

        private void Batch(byte[] payload)
        {
            var r = new PayloadReader(payload);
            r.SkipAllHeaders();
            string sql = Encoding.Unicode.GetString(payload, r.Pos, payload.Length - r.Pos);
            current.Vars = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
            try
            {
                // The first failing statement ends the whole batch here, while SQL Server goes on
                // with the next statement after most statement-level errors, such as a duplicate
                // key or a NULL into a NOT NULL column.
                RunBatch(current, sql, false);
                w.Done(0xFD, 0, 0, 0);
            }
            catch (Exception e)
            {
                Error(e);
                w.Done(0xFD, TdsWriter.DoneError, 0, 0);
            }
            w.Send(stream);
        }

        private void Rpc(byte[] payload)
        {
            var r = new PayloadReader(payload);
            r.SkipAllHeaders();
            ushort nameLen = r.UShort();
            // Only sp_executesql is recognised by procedure id; other system procedures sent by
            // id, such as sp_prepare, end as procedures that cannot be found.
            string proc = nameLen == 0xFFFF ? (r.UShort() == 10 ? "sp_executesql" : "?") : r.Unicode(nameLen);
            r.UShort();
            var args = new List<Arg>();
            while (!r.AtEnd && payload[r.Pos] != 0x80 && payload[r.Pos] != 0xFF)
            {
                RpcParam p = r.Param();
                args.Add(new Arg { Name = p.Name == "" ? null : p.Name, Value = p.Value, Type = p.Type, Output = p.Output });
            }
            try
            {
                var parts = Lexer.Tokenize(proc).Where(t => t.IsName).Select(t => t.Name).ToList();
                string db = parts.Count >= 3 ? parts[parts.Count - 3] : null;
                var outputs = new Dictionary<string, object>();
                int status = Call(current, db, parts.Last(), args, outputs);
                w.ReturnStatus(status);
                int ordinal = 0;
                foreach (Arg a in args)
                {
                    if (a.Output) w.ReturnValue(ordinal, a.Name ?? "", a.Type, outputs.TryGetValue(a.Name ?? "", out object v) ? v : a.Value);
                    ordinal++;
                }
                w.Done(0xFE, 0, 0, 0);
            }
            catch (Exception e)
            {
                Error(e);
                w.Done(0xFE, TdsWriter.DoneError, 0, 0);
            }
            w.Send(stream);
        }

        private void Error(Exception e)
        {
            SqlError err = e as SqlError ?? Map(e);
            w.Message(true, err.Number, 1, err.Severity, err.Message);
        }

        /// <summary>SQLite's errors as SQL Server reports them.</summary>
        private static SqlError Map(Exception e)
        {
            string m = e is SqliteException && e.Message.Contains('\'') ? e.Message.Substring(e.Message.IndexOf('\'') + 1, e.Message.LastIndexOf('\'') - e.Message.IndexOf('\'') - 1) : e.Message;
            string after(string key) => m.Substring(m.IndexOf(key) + key.Length).Trim().TrimEnd('.');
            if (m.Contains("no such table:")) return new SqlError(208, "Invalid object name '" + after("no such table:").Replace("main.", "") + "'.");
            if (m.Contains("no such column:")) return new SqlError(207, "Invalid column name '" + after("no such column:").Split('.').Last() + "'.");
            if (m.Contains("has no column named")) return new SqlError(207, "Invalid column name '" + after("has no column named") + "'.");
            // Every UNIQUE failure is reported as a PRIMARY KEY violation. SQL Server instead
            // names a UNIQUE KEY constraint when one is broken, and reports a duplicate in a
            // unique index as error 2601.
            if (m.Contains("UNIQUE constraint failed")) return new SqlError(2627, "Violation of PRIMARY KEY constraint. Cannot insert duplicate key in object 'dbo." + after("failed:").Split('.')[0] + "'.", 14);
            if (m.Contains("NOT NULL constraint failed"))
            {
                string[] tc = after("failed:").Split('.');
                return new SqlError(515, "Cannot insert the value NULL into column '" + tc.Last() + "', table '" + tc[0] + "'; column does not allow nulls.");
            }
            if (m.Contains("syntax error")) return new SqlError(102, "Incorrect syntax near " + (m.Contains("near \"") ? "'" + m.Split('"')[1] + "'" : "the end of the statement") + ".", 15);
            if (m.Contains("already exists")) return new SqlError(2714, "There is already an object named " + m.Split(' ').Reverse().Skip(2).First() + " in the database.");
            return new SqlError(50000, m);
        }

        /// <summary>Runs the statements of a batch or a procedure body; RETURN ends a procedure.</summary>
        private void RunBatch(Scope scope, string sql, bool inProc)
        {
            var statements = Lexer.Split(Lexer.Tokenize(sql));
            for (int i = 0; i < statements.Count; i++)
                Statement(scope, statements[i], inProc, i == 0);
        }

        private static readonly HashSet<string> Keywords = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "TRUNCATE", "SET", "DECLARE", "RETURN", "PRINT", "EXEC", "EXECUTE",
            "BACKUP", "DBCC", "USE", "RECONFIGURE", "BEGIN", "COMMIT", "ROLLBACK", "WITH", "IF", "WHILE",
        };

        private void Done(bool inProc, long? rows, bool select = false)
        {
            ushort status = (ushort)(TdsWriter.DoneMore | (rows.HasValue && !noCount ? TdsWriter.DoneCount : 0));
            w.Done(inProc ? (byte)0xFF : (byte)0xFD, status, select ? (ushort)0xC1 : (ushort)0, rows ?? 0);
        }

        private void Statement(Scope scope, List<Tok> toks, bool inProc, bool first)
        {
            var words = toks.Where(t => t.Kind != TK.WS).ToList();
            Tok w0 = words[0];
            string k0 = w0.Text.ToUpperInvariant();
            string k1 = words.Count > 1 ? words[1].Text.ToUpperInvariant() : "";

            if (first && w0.IsName && !Keywords.Contains(w0.Text))
            {
                Exec(scope, words, 0, inProc);
                return;
            }
            switch (k0)
            {
                case "USE":
                    {
                        string db = server.Resolve(words[1].Name) ?? throw new SqlError(911, "Database '" + words[1].Name + "' does not exist. Make sure that the name is entered correctly.");
                        if (scope != current) throw new SqlError(154, "a USE database statement is not allowed in a procedure, function or trigger.", 15);
                        string old = current.Db;
                        current.Dispose();
                        current = new Scope(server, db);
                        current.Vars = scope.Vars;
                        w.EnvChange(1, db, old);
                        w.Message(false, 5701, 1, 0, "Changed database context to '" + db + "'.");
                        Done(inProc, null);
                        return;
                    }
                case "EXEC":
                case "EXECUTE":
                    Exec(scope, words, 1, inProc);
                    return;
                case "RETURN":
                    // Outside a procedure nothing catches this signal until Batch, which reports
                    // it as an error, whereas in SQL Server RETURN simply ends the batch.
                    throw new ReturnSignal { Status = words.Count > 1 ? Convert.ToInt32(Evaluate(scope, toks.SkipWhile(t => !t.Is("RETURN")).Skip(1).ToList())) : 0 };
                case "DECLARE":
                    foreach (var part in Scope.SplitTopLevel(toks.SkipWhile(t => !t.Is("DECLARE")).Skip(1).ToList()))
                    {
                        var pw = part.Where(t => t.Kind != TK.WS).ToList();
                        int eq = part.FindIndex(t => t.Text == "=");
                        var v = new Var { Type = SqlType.FromDecl(Lexer.Text(part.SkipWhile(t => t.Kind != TK.Var).Skip(1).TakeWhile(t => t.Text != "=")).Trim().Replace("AS ", "")) };
                        if (eq >= 0) v.Value = Values.Coerce(Evaluate(scope, part.Skip(eq + 1).ToList()), v.Type);
                        scope.Vars[pw[0].Text] = v;
                    }
                    return;
                case "PRINT":
                    w.Message(false, 0, 1, 0, Values.ToText(Evaluate(scope, toks.SkipWhile(t => !t.Is("PRINT")).Skip(1).ToList())));
                    return;
                case "SET":
                    if (words[1].Kind == TK.Var)
                    {
                        int eq = toks.FindIndex(t => t.Text == "=");
                        Var v = Variable(scope, words[1].Text);
                        v.Value = Values.Coerce(Evaluate(scope, toks.Skip(eq + 1).ToList()), v.Type);
                        return;
                    }
                    if (k1 == "IDENTITY_INSERT")
                    {
                        string table = scope.TableName(words.Skip(2).Last(t => t.IsName && !t.Is("ON") && !t.Is("OFF")).Name) ?? throw new SqlError(208, "Invalid object name '" + words[2].Name + "'.");
                        if (scope.IdentityColumn(table) == null) throw new SqlError(8106, "Table '" + table + "' does not have the identity property. Cannot perform SET operation.");
                        if (words.Last().Is("ON")) identityInsert.Add(table); else identityInsert.Remove(table);
                    }
                    // Other SET options, such as XACT_ABORT or ANSI_NULLS, are accepted and
                    // ignored here, while SQL Server applies them.
                    if (k1 == "NOCOUNT") noCount = words.Last().Is("ON");
                    return;
                case "RECONFIGURE":
                    // Does nothing here; sp_configure already reports the stored value as both
                    // config and run value.
                    return;
                case "BEGIN":
                    // These statements go straight to SQLite, where a second BEGIN inside an open
                    // transaction fails; SQL Server nests transactions by raising @@TRANCOUNT.
                    // Transaction names are ignored.
                    scope.Exec("BEGIN");
                    return;
                case "COMMIT":
                    scope.Exec("COMMIT");
                    return;
                case "ROLLBACK":
                    scope.Exec("ROLLBACK");
                    return;
                case "TRUNCATE":
                    // TRUNCATE is rewritten as DELETE, so a row count is reported, which SQL
                    // Server does not do for TRUNCATE TABLE.
                    Run(scope, Lexer.Tokenize("DELETE FROM ").Concat(toks.SkipWhile(t => !t.Is("TABLE")).Skip(1)).ToList(), inProc, false);
                    return;
                case "BACKUP":
                    Backup(scope, toks, inProc);
                    return;
                case "DBCC":
                    CheckDb(scope, words, inProc);
                    return;
                case "IF":
                    If(scope, toks, inProc);
                    return;
                case "CREATE":
                    if (k1 == "DATABASE")
                    {
                        if (server.Resolve(words[2].Name) != null) throw new SqlError(1801, "Database '" + words[2].Name + "' already exists. Choose a different database name.");
                        // Creates an empty SQLite file. Of all the options, only TRUSTWORTHY ON is
                        // kept; file, size and collation clauses are ignored.
                        using (new Scope(server, words[2].Name)) { }
                        int trustworthy = words.FindIndex(t => t.Is("TRUSTWORTHY"));
                        if (trustworthy > 0 && words[trustworthy + 1].Is("ON")) SetDatabaseOption(words[2].Name, "trustworthy", true);
                        Done(inProc, null);
                        return;
                    }
                    if (k1 == "SCHEMA")
                    {
                        if (Convert.ToInt64(scope.Scalar("SELECT COUNT(*) FROM __schemas WHERE name = @n", ("@n", words[2].Name))) > 0 || words[2].Is("dbo") || words[2].Is("sys"))
                            throw new SqlError(2714, "There is already an object named '" + words[2].Name + "' in the database.");
                        scope.Exec("INSERT INTO __schemas VALUES (@n)", ("@n", words[2].Name));
                        Done(inProc, null);
                        return;
                    }
                    if (k1 == "FUNCTION") { CreateFunction(scope, toks, words); Done(inProc, null); return; }
                    if (k1 == "PROC" || k1 == "PROCEDURE") { CreateProcedure(scope, toks); Done(inProc, null); return; }
                    if (k1 == "TABLE") { CreateTable(scope, toks, inProc); return; }
                    break;
                case "DROP":
                    if (k1 == "DATABASE")
                    {
                        string db = server.Resolve(words[2].Name) ?? throw new SqlError(3701, "Cannot drop the database '" + words[2].Name + "', because it does not exist or you do not have permission.");
                        // Only the current database is protected. SQL Server also refuses to drop
                        // master and the other system databases, while this deletes whatever file
                        // the name resolves to, master included.
                        if (db.Equals(current.Db, StringComparison.OrdinalIgnoreCase)) throw new SqlError(3702, "Cannot drop database \"" + db + "\" because it is currently in use.");
                        File.Delete(server.PathOf(db));
                        using (var master = new Scope(server, "master")) master.Exec("DELETE FROM __dboptions WHERE db = @d", ("@d", db));
                        Done(inProc, null);
                        return;
                    }
                    if (k1 == "FUNCTION")
                    {
                        string name = Scope.ObjectName(Lexer.Text(toks.SkipWhile(t => !t.Is("FUNCTION")).Skip(1)));
                        if (!scope.ObjectExists(name)) throw new SqlError(3701, "Cannot drop the function '" + name + "', because it does not exist or you do not have permission.", 11);
                        // Functions are views here, so DROP FUNCTION also drops a plain view of
                        // that name, which SQL Server refuses.
                        scope.Exec("DROP VIEW " + Translator.Quote(name));
                        Done(inProc, null);
                        return;
                    }
                    if (k1 == "PROC" || k1 == "PROCEDURE")
                    {
                        string name = words.Last().Name;
                        if (Convert.ToInt64(scope.Scalar("SELECT COUNT(*) FROM __procs WHERE name = @n", ("@n", name))) == 0)
                            throw new SqlError(3701, "Cannot drop the procedure '" + name + "', because it does not exist or you do not have permission.", 11);
                        scope.Exec("DELETE FROM __procs WHERE name = @n", ("@n", name));
                        Done(inProc, null);
                        return;
                    }
                    break;
                case "ALTER":
                    if (k1 == "TABLE") { AlterTable(scope, toks, words, inProc); return; }
                    if (k1 == "DATABASE" && words.Count > 5 && words[3].Is("SET"))
                    {
                        string db = server.Resolve(words[2].Name) ?? throw new SqlError(5011, "User does not have permission to alter database '" + words[2].Name + "', the database does not exist, or the database is not in a state that allows access checks.", 14);
                        string option = words[4].Text.ToLowerInvariant().Replace("_statistics", "_stats").Replace("_optimization", "");
                        if (!Scope.DatabaseOptions.Contains(option)) throw new SqlError(102, "Incorrect syntax near '" + words[4].Text + "'.", 15);
                        Tok value = words[5].Text == "=" ? words[6] : words[5];
                        SetDatabaseOption(db, option, value.Is("ON"));
                        Done(inProc, null);
                        return;
                    }
                    if (k1 == "AUTHORIZATION")
                    {
                        int db = words.FindIndex(t => t.Text == "::") + 1;
                        if (db > 0 && server.Resolve(words[db].Name) == null) throw new SqlError(15151, "Cannot find the database '" + words[db].Name + "', because it does not exist or you do not have permission.");
                        if (!server.Logins.ContainsKey(words.Last().Name)) throw new SqlError(15151, "Cannot find the principal '" + words.Last().Name + "', because it does not exist or you do not have permission.");
                        // Only checks that the database and the login exist; no owner is stored,
                        // so sp_helpdb still shows sa.
                        Done(inProc, null);
                        return;
                    }
                    if (k1 == "INDEX")
                    {
                        int on = words.FindIndex(t => t.Is("ON"));
                        // Every form of ALTER INDEX, whether REBUILD, REORGANIZE, DISABLE or with
                        // options, runs SQLite's REINDEX, so DISABLE disables nothing.
                        scope.Exec("REINDEX " + Translator.Quote(words[2].Is("ALL") ? words[on + 1].Name : words[2].Name));
                        Done(inProc, null);
                        return;
                    }
                    break;
                case "UPDATE":
                    if (k1 == "STATISTICS") { scope.Exec("ANALYZE " + Translator.Quote(words[2].Name)); Done(inProc, null); return; }
                    break;
                case "SELECT":
                    if (words.Count > 2 && words[1].Kind == TK.Var && words[2].Text == "=")
                    {
                        int eq = toks.FindIndex(t => t.Text == "=");
                        var select = Lexer.Tokenize("SELECT ").Concat(toks.Skip(eq + 1)).ToList();
                        object last = null;
                        Query(scope, select, rows => { if (rows.Count > 0) last = rows[rows.Count - 1][0]; });
                        Var v = Variable(scope, words[1].Text);
                        // When the query returns no rows the variable becomes NULL, while SQL
                        // Server leaves its previous value in place.
                        v.Value = Values.Coerce(last, v.Type);
                        return;
                    }
                    break;
                case "INSERT":
                    CheckIdentityInsert(scope, words);
                    break;
            }
            Run(scope, toks, inProc, k0 == "SELECT");
        }

        private Var Variable(Scope scope, string name)
        {
            if (!scope.Vars.TryGetValue(name, out Var v)) throw new SqlError(137, "Must declare the scalar variable \"" + name + "\".", 15);
            return v;
        }

        private void CheckIdentityInsert(Scope scope, List<Tok> words)
        {
            int into = words.FindIndex(t => t.Is("INTO"));
            int at = into < 0 ? 1 : into + 1;
            while (at + 2 < words.Count && words[at + 1].Text == ".") at += 2;
            string table = scope.TableName(words[at].Name);
            if (table == null || at + 1 >= words.Count || words[at + 1].Text != "(") return;
            string identity = scope.IdentityColumn(table);
            if (identity == null || identityInsert.Contains(table)) return;
            int close = Translator.MatchParen(words, at + 1);
            if (words.Skip(at + 2).Take(close - at - 2).Any(t => t.IsName && t.Name.Equals(identity, StringComparison.OrdinalIgnoreCase)))
                throw new SqlError(544, "Cannot insert explicit value for identity column in table '" + table + "' when IDENTITY_INSERT is set to OFF.");
        }

        /// <summary>Binds the variables a statement names, as SQLite parameters.</summary>
        private SqliteCommand Command(Scope scope, List<Tok> toks, string sql)
        {
            var cmd = scope.Conn.CreateCommand();
            cmd.CommandText = sql;
            foreach (string name in toks.Where(t => t.Kind == TK.Var && !t.Text.StartsWith("@@")).Select(t => t.Text).Distinct(StringComparer.OrdinalIgnoreCase))
                cmd.Parameters.AddWithValue(name, Variable(scope, name).Value ?? DBNull.Value);
            return cmd;
        }

        private object Evaluate(Scope scope, List<Tok> expr)
        {
            object result = null;
            Query(scope, Lexer.Tokenize("SELECT ").Concat(expr).ToList(), rows => result = rows.Count > 0 ? rows[0][0] : null);
            return result;
        }

        private void Query(Scope scope, List<Tok> toks, Action<List<object[]>> use)
        {
            using var cmd = Command(scope, toks, new Translator(scope).Rewrite(toks));
            using var r = cmd.ExecuteReader();
            use(Scope.ReadRows(r));
        }

        /// <summary>Runs a translated statement and sends its result set or row count.</summary>
        private void Run(Scope scope, List<Tok> toks, bool inProc, bool select)
        {
            using var cmd = Command(scope, toks, new Translator(scope).Rewrite(toks));
            using var r = cmd.ExecuteReader();
            if (r.FieldCount == 0)
            {
                Tok f = toks.First(t => t.Kind != TK.WS);
                bool dml = f.Is("INSERT") || f.Is("UPDATE") || f.Is("DELETE");
                Done(inProc, dml ? r.RecordsAffected : (long?)null);
                return;
            }
            var names = new List<string>();
            var decls = new List<string>();
            for (int i = 0; i < r.FieldCount; i++)
            {
                names.Add(r.GetName(i));
                string decl;
                try { decl = r.GetDataTypeName(i); } catch (Exception) { decl = null; }
                decls.Add(decl);
            }
            var schema = decls.Any(d => d != null && (d.StartsWith("decimal", StringComparison.OrdinalIgnoreCase) || d.StartsWith("numeric", StringComparison.OrdinalIgnoreCase))) ? r.GetSchemaTable() : null;
            var rows = Scope.ReadRows(r);
            var types = new List<SqlType>();
            var plp = new List<bool>();
            for (int i = 0; i < names.Count; i++)
            {
                string decl = decls[i];
                bool storage = decl == null || decl == "INTEGER" || decl == "REAL" || decl == "TEXT" || decl == "BLOB";
                SqlType t = storage ? null : SqlType.FromDecl(decl);
                if (t != null && t.T == SqlT.Decimal && schema != null && schema.Rows[i]["BaseTableName"] is string table && table != "")
                    t = SqlType.FromDecl(scope.DeclaredType(table, (string)schema.Rows[i]["BaseColumnName"])) ?? t;
                var column = rows.Select(row => row[i]).Where(x => x != null).ToList();
                // Columns without a declared type get a type from their values. For example, an
                // expression column whose rows are all NULL, or that has no rows, is sent as int,
                // where SQL Server sends the expression's own type.
                if (t == null || (t.T == SqlT.Int && column.Any(x => x is long l && (l > int.MaxValue || l < int.MinValue))))
                {
                    if (column.Any(x => x is string)) t = new SqlType(SqlT.NVarChar);
                    else if (column.Any(x => x is byte[])) t = new SqlType(SqlT.VarBinary);
                    else if (column.Any(x => x is double)) t = new SqlType(SqlT.Float);
                    else if (column.Any(x => x is long l && (l > int.MaxValue || l < int.MinValue))) t = new SqlType(SqlT.BigInt);
                    else t = new SqlType(SqlT.Int);
                }
                types.Add(t);
                plp.Add((t.T == SqlT.NVarChar && column.Any(x => Values.ToText(x).Length > 4000)) || (t.T == SqlT.VarBinary && column.Any(x => x is byte[] b && b.Length > 8000)));
            }
            w.ColMetadata(names, types, plp);
            foreach (var row in rows) w.Row(row, types, plp);
            Done(inProc, rows.Count, true);
        }

        private void CreateTable(Scope scope, List<Tok> toks, bool inProc)
        {
            int open = toks.FindIndex(t => t.Text == "(");
            int close = Translator.MatchParen(toks, open);
            string table = toks.Take(open).Last(t => t.IsName).Name;
            var defs = Scope.SplitTopLevel(toks.GetRange(open + 1, close - open - 1));
            string identity = null;
            long seed = 1, incr = 1;
            var cleaned = new List<string>();
            foreach (var def in defs)
            {
                var d = new List<Tok>();
                for (int i = 0; i < def.Count; i++)
                {
                    Tok t = def[i];
                    if (t.Is("CLUSTERED") || t.Is("NONCLUSTERED")) continue;
                    if (t.Is("IDENTITY"))
                    {
                        identity = def.First(x => x.Kind != TK.WS).Name;
                        int n = Translator.NextWord(def, i);
                        if (n > 0 && def[n].Text == "(")
                        {
                            var nums = def.Skip(n).TakeWhile(x => x.Text != ")").Where(x => x.Kind == TK.Num).ToList();
                            if (nums.Count == 2) { seed = long.Parse(nums[0].Text); incr = long.Parse(nums[1].Text); }
                            i = def.FindIndex(n, x => x.Text == ")");
                        }
                        continue;
                    }
                    if (t.Is("WITH") && Translator.NextWord(def, i) is int p && p > 0 && def[p].Text == "(") { i = Translator.MatchParen(def, p); continue; }
                    if (t.Is("ON") && Translator.NextWord(def, i) is int q && q > 0 && def[q].IsName && (def[q].Is("PRIMARY") || def[q].Kind == TK.QIdent)) { i = q; continue; }
                    if (t.Is("COLLATE"))
                    {
                        int c = Translator.NextWord(def, i);
                        // A collation whose name holds _CI becomes NOCASE, which folds only ASCII
                        // letters. Any other collation is dropped in favour of SQLite's binary
                        // comparison, so accent rules are not kept.
                        if (def[c].Name.Contains("_CI")) d.Add(new Tok(TK.Word, "COLLATE NOCASE"));
                        i = c;
                        continue;
                    }
                    d.Add(t);
                }
                if (identity != null && def.First(x => x.Kind != TK.WS).Name == identity)
                {
                    int nn = d.FindIndex(x => x.Is("NOT"));
                    if (nn >= 0) d.RemoveRange(nn, Translator.NextWord(d, nn) - nn + 1);
                }
                cleaned.Add(new Translator(scope).Rewrite(d));
            }
            scope.Exec("CREATE TABLE " + Translator.Quote(table) + " (" + string.Join(",", cleaned) + ")");
            if (identity != null)
            {
                scope.Exec("INSERT INTO __identity VALUES (@t, @c, @s, @i)", ("@t", table), ("@c", identity), ("@s", seed), ("@i", incr));
                scope.CreateIdentityTrigger(table, identity, seed, incr);
            }
            Done(inProc, null);
        }

        private void AlterTable(Scope scope, List<Tok> toks, List<Tok> words, bool inProc)
        {
            int nameAt = 2;
            while (words[nameAt + 1].Text == ".") nameAt += 2;
            string table = scope.TableName(words[nameAt].Name) ?? throw new SqlError(4902, "Cannot find the object \"" + words[nameAt].Name + "\" because it does not exist or you do not have permissions.");
            words = words.Take(2).Concat(words.Skip(nameAt)).ToList();
            string action = words[3].Text.ToUpperInvariant();
            int actionAt = toks.IndexOf(words[3]);
            var rest = toks.Skip(actionAt + 1).ToList();
            if (action == "ADD" && words[4].Is("CONSTRAINT"))
            {
                string name = words[5].Name;
                if (words[6].Is("DEFAULT"))
                {
                    int forAt = rest.FindLastIndex(t => t.Is("FOR"));
                    string column = rest.Skip(forAt + 1).First(t => t.IsName).Name;
                    string expr = new Translator(scope).Rewrite(rest.Skip(rest.FindIndex(t => t.Is("DEFAULT")) + 1).Take(forAt - rest.FindIndex(t => t.Is("DEFAULT")) - 1).ToList()).Trim();
                    if (!expr.StartsWith("(")) expr = "(" + expr + ")";
                    scope.Rebuild(table, defs =>
                    {
                        var def = defs.FirstOrDefault(d => Scope.IsColumnDef(d) && d.First(t => t.Kind != TK.WS).Name.Equals(column, StringComparison.OrdinalIgnoreCase))
                                  ?? throw new SqlError(1752, "Column '" + column + "' in table '" + table + "' is invalid for creating a default constraint.");
                        def.AddRange(Lexer.Tokenize(" CONSTRAINT " + Translator.Quote(name) + " DEFAULT " + expr));
                        return defs;
                    });
                }
                else
                {
                    string constraint = new Translator(scope).Rewrite(rest.Where(t => !t.Is("CLUSTERED") && !t.Is("NONCLUSTERED")).ToList());
                    scope.Rebuild(table, defs => { defs.Add(Lexer.Tokenize(constraint)); return defs; });
                }
            }
            else if (action == "ADD")
            {
                foreach (var def in Scope.SplitTopLevel(rest))
                    scope.Exec("ALTER TABLE " + Translator.Quote(table) + " ADD COLUMN " + new Translator(scope).Rewrite(def));
            }
            else if (action == "ALTER" && words[4].Is("COLUMN"))
            {
                var def = rest.SkipWhile(t => !t.Is("COLUMN")).Skip(1).ToList();
                string column = def.First(t => t.Kind != TK.WS).Name;
                scope.Rebuild(table, defs =>
                {
                    int at = defs.FindIndex(d => Scope.IsColumnDef(d) && d.First(t => t.Kind != TK.WS).Name.Equals(column, StringComparison.OrdinalIgnoreCase));
                    if (at < 0) throw new SqlError(4924, "ALTER TABLE ALTER COLUMN failed because column '" + column + "' does not exist in table '" + table + "'.");
                    int constraint = defs[at].FindIndex(t => t.Is("CONSTRAINT") || t.Is("DEFAULT"));
                    defs[at] = Lexer.Tokenize(new Translator(scope).Rewrite(def) + (constraint < 0 ? "" : " " + Lexer.Text(defs[at].Skip(constraint))));
                    return defs;
                });
            }
            else if (action == "DROP" && words[4].Is("COLUMN"))
            {
                var columns = Scope.SplitTopLevel(rest.SkipWhile(t => !t.Is("COLUMN")).Skip(1).ToList()).Select(d => d.First(t => t.Kind != TK.WS).Name).ToList();
                scope.Rebuild(table, defs =>
                {
                    foreach (string column in columns)
                        if (defs.RemoveAll(d => Scope.IsColumnDef(d) && d.First(t => t.Kind != TK.WS).Name.Equals(column, StringComparison.OrdinalIgnoreCase)) == 0)
                            throw new SqlError(4924, "ALTER TABLE DROP COLUMN failed because column '" + column + "' does not exist in table '" + table + "'.");
                    return defs;
                });
            }
            else if (action == "DROP")
            {
                string name = words[4].Is("CONSTRAINT") ? words[5].Name : words[4].Name;
                scope.Rebuild(table, defs =>
                {
                    if (!Scope.RemoveConstraint(defs, name)) throw new SqlError(3728, "'" + name + "' is not a constraint.");
                    return defs;
                });
            }
            else throw new SqlError(102, "Incorrect syntax near '" + words[3].Text + "'.", 15);
            Done(inProc, null);
        }

        private void SetDatabaseOption(string db, string option, bool on)
        {
            using var master = new Scope(server, "master");
            master.Exec("INSERT OR REPLACE INTO __dboptions VALUES (@d, @n, @v)", ("@d", db), ("@n", option), ("@v", on ? 1 : 0));
        }

        private static readonly string[] BodyStarters =
            { "BEGIN", "EXEC", "EXECUTE", "DROP", "CREATE", "ALTER", "INSERT", "UPDATE", "DELETE", "SET", "PRINT", "RETURN", "DECLARE", "SELECT", "TRUNCATE", "USE" };

        /// <summary>IF condition statement-or-BEGIN...END [ELSE statement-or-BEGIN...END].</summary>
        private void If(Scope scope, List<Tok> toks, bool inProc)
        {
            int ifAt = toks.FindIndex(t => t.Is("IF"));
            int depth = 0, bodyAt = -1;
            for (int i = ifAt + 1; i < toks.Count && bodyAt < 0; i++)
            {
                if (toks[i].Text == "(") depth++;
                else if (toks[i].Text == ")") depth--;
                else if (depth == 0 && toks[i].Kind == TK.Word && BodyStarters.Any(w => toks[i].Is(w))) bodyAt = i;
            }
            if (bodyAt < 0) throw new SqlError(102, "Incorrect syntax near the end of the IF statement.", 15);
            var condition = Lexer.Tokenize("CASE WHEN ").Concat(toks.GetRange(ifAt + 1, bodyAt - ifAt - 1)).Concat(Lexer.Tokenize(" THEN 1 ELSE 0 END")).ToList();
            bool yes = Convert.ToInt64(Evaluate(scope, condition)) == 1;
            var rest = toks.Skip(bodyAt).ToList();
            int elseAt = -1;
            depth = 0;
            for (int i = 0; i < rest.Count && elseAt < 0; i++)
            {
                if (rest[i].Text == "(" || rest[i].Is("CASE") || rest[i].Is("BEGIN")) depth++;
                else if (rest[i].Text == ")" || rest[i].Is("END")) depth--;
                else if (depth == 0 && rest[i].Is("ELSE")) elseAt = i;
            }
            var chosen = yes ? rest.Take(elseAt < 0 ? rest.Count : elseAt).ToList() : elseAt < 0 ? new List<Tok>() : rest.Skip(elseAt + 1).ToList();
            var words = chosen.Where(t => t.Kind != TK.WS).ToList();
            if (words.Count == 0) return;
            if (words[0].Is("BEGIN") && words.Last().Is("END") && !(words.Count > 1 && (words[1].Is("TRAN") || words[1].Is("TRANSACTION"))))
                chosen = chosen.Skip(chosen.IndexOf(words[0]) + 1).Take(chosen.LastIndexOf(words.Last()) - chosen.IndexOf(words[0]) - 1).ToList();
            RunBatch(scope, Lexer.Text(chosen), inProc);
        }

        /// <summary>CREATE FUNCTION s.f() RETURNS TABLE AS RETURN SELECT ...: an inline
        /// table-valued function without parameters, kept as a view named "s.f".</summary>
        private void CreateFunction(Scope scope, List<Tok> toks, List<Tok> words)
        {
            int open = toks.FindIndex(t => t.Text == "(");
            string name = Scope.ObjectName(Lexer.Text(toks.Take(open).SkipWhile(t => !t.Is("FUNCTION")).Skip(1)));
            int ret = words.FindIndex(t => t.Is("RETURN"));
            if (!words.Any(t => t.Is("TABLE")) || ret < 0) throw new SqlError(40000, "Only inline table-valued functions are supported by the stand-in.");
            if (name.Contains('.') && Convert.ToInt64(scope.Scalar("SELECT COUNT(*) FROM __schemas WHERE name = @n", ("@n", name.Substring(0, name.IndexOf('.'))))) == 0)
                throw new SqlError(2760, "The specified schema name \"" + name.Substring(0, name.IndexOf('.')) + "\" either does not exist or you do not have permission to use it.");
            if (scope.ObjectExists(name)) throw new SqlError(2714, "There is already an object named '" + name + "' in the database.");
            var select = toks.Skip(toks.IndexOf(words[ret]) + 1).ToList();
            scope.Exec("CREATE VIEW " + Translator.Quote(name) + " AS " + new Translator(scope).Rewrite(select));
        }

        private void CreateProcedure(Scope scope, List<Tok> toks)
        {
            var words = toks.Where(t => t.Kind != TK.WS).ToList();
            int nameAt = 2;
            while (nameAt + 2 < words.Count && words[nameAt + 1].Text == ".") nameAt += 2;
            string name = words[nameAt].Name;
            int start = toks.IndexOf(words[nameAt]) + 1;
            int asAt = start;
            for (int depth = 0; asAt < toks.Count; asAt++)
            {
                if (toks[asAt].Text == "(") depth++;
                if (toks[asAt].Text == ")") depth--;
                if (depth == 0 && toks[asAt].Is("AS")) break;
            }
            if (asAt >= toks.Count) throw new SqlError(156, "Incorrect syntax near the keyword 'PROCEDURE'.", 15);
            string parameters = Lexer.Text(toks.Skip(start).Take(asAt - start)).Trim();
            if (parameters.StartsWith("(") && parameters.EndsWith(")")) parameters = parameters.Substring(1, parameters.Length - 2);
            var body = toks.Skip(asAt + 1).ToList();
            var bodyWords = body.Where(t => t.Kind != TK.WS).ToList();
            if (bodyWords.Count > 1 && bodyWords[0].Is("BEGIN") && bodyWords.Last().Is("END") && !bodyWords[1].Is("TRAN") && !bodyWords[1].Is("TRANSACTION"))
                body = body.Skip(body.IndexOf(bodyWords[0]) + 1).Take(body.LastIndexOf(bodyWords.Last()) - body.IndexOf(bodyWords[0]) - 1).ToList();
            // Only __procs is checked, so a procedure may share its name with a table or view,
            // which SQL Server refuses; the schema part of the name is dropped.
            if (Convert.ToInt64(scope.Scalar("SELECT COUNT(*) FROM __procs WHERE name = @n", ("@n", name))) > 0)
                throw new SqlError(2714, "There is already an object named '" + name + "' in the database.");
            scope.Exec("INSERT INTO __procs VALUES (@n, @p, @b)", ("@n", name), ("@p", parameters), ("@b", Lexer.Text(body)));
        }

        /// <summary>EXEC [@status =] proc args | EXEC ('sql'): arguments are literals or variables,
        /// by position or as @name = value, with OUTPUT.</summary>
        private void Exec(Scope scope, List<Tok> words, int at, bool inProc)
        {
            string statusVar = null;
            if (words[at].Kind == TK.Var && words[at + 1].Text == "=") { statusVar = words[at].Text; at += 2; }
            if (words[at].Text == "(")
            {
                // The string runs in the caller's scope and sees its variables, whereas SQL Server
                // runs it as a separate batch that cannot see them.
                RunBatch(scope, Values.ToText(Evaluate(scope, words.GetRange(at + 1, Translator.MatchParen(words, at) - at - 1))), inProc);
                return;
            }
            int nameEnd = at;
            while (nameEnd + 1 < words.Count && (words[nameEnd + 1].Text == "." || (words[nameEnd].Text == "." && words[nameEnd + 1].IsName))) nameEnd++;
            var parts = words.Skip(at).Take(nameEnd - at + 1).Where(t => t.IsName).Select(t => t.Name).ToList();
            var args = new List<Arg>();
            foreach (var part in Scope.SplitTopLevel(words.Skip(nameEnd + 1).ToList()))
            {
                var a = new Arg();
                var p = part.ToList();
                if (p.Count > 2 && p[0].Kind == TK.Var && p[1].Text == "=") { a.Name = p[0].Text; p = p.Skip(2).ToList(); }
                if (p.Last().Is("OUTPUT") || p.Last().Is("OUT")) { a.Output = true; p.RemoveAt(p.Count - 1); }
                if (p.Count == 1 && p[0].Kind == TK.Var)
                {
                    Var v = Variable(scope, p[0].Text);
                    a.Value = v.Value; a.Type = v.Type;
                    if (a.Output) a.TargetVar = p[0].Text;
                }
                else if (p.Count == 1 && p[0].Kind == TK.Word && !p[0].Is("NULL") && !p[0].Is("DEFAULT")) a.Value = p[0].Text;
                else if (!(p.Count == 1 && p[0].Is("DEFAULT"))) a.Value = Evaluate(scope, p);
                else continue;
                args.Add(a);
            }
            var outputs = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            int status = Call(scope, parts.Count >= 3 ? parts[parts.Count - 3] : null, parts.Last(), args, outputs);
            w.ReturnStatus(status);
            foreach (Arg a in args.Where(x => x.TargetVar != null && x.Name != null && outputs.ContainsKey(x.Name)))
                Variable(scope, a.TargetVar).Value = outputs[a.Name];
            if (statusVar != null) Variable(scope, statusVar).Value = (long)status;
            w.Done(inProc ? (byte)0xFF : (byte)0xFE, TdsWriter.DoneMore, 0xE0, 0);
        }

        private static object ArgValue(List<Arg> args, int position, string name)
        {
            Arg a = args.FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
            if (a == null && position < args.Count && args[position].Name == null) a = args[position];
            return a?.Value;
        }

        /// <summary>Runs a system procedure or a stored procedure of the database named (or the
        /// current one) and returns its RETURN status; output values go into outputs by name.</summary>
        private int Call(Scope caller, string db, string proc, List<Arg> args, Dictionary<string, object> outputs)
        {
            switch (proc.ToLowerInvariant())
            {
                case "sp_executesql":
                    ExecuteSql(caller, Values.ToText(ArgValue(args, 0, "@stmt")), args, outputs);
                    return 0;
                case "sp_rename":
                    SpRename(caller, Values.ToText(ArgValue(args, 0, "@objname")), Values.ToText(ArgValue(args, 1, "@newname")), Values.ToText(ArgValue(args, 2, "@objtype")));
                    return 0;
                case "sp_helpdb":
                    {
                        string name = Values.ToText(ArgValue(args, 0, "@dbname"));
                        var names = name == null ? server.Databases() : new List<string> { server.Resolve(name) ?? throw new SqlError(15010, "The database '" + name + "' does not exist. Supply a valid database name. To see available databases, use sys.databases.") };
                        // Returns one result set even for a named database, where SQL Server adds
                        // a second one listing the database's files. The size is the SQLite file's
                        // size and the owner is always sa.
                        var sql = string.Join(" UNION ALL ", names.Select((n, i) => "SELECT '" + n.Replace("'", "''") + "' AS name, '" + (new FileInfo(server.PathOf(n)).Length / 1048576.0).ToString("0.00", Values.Inv) + " MB' AS db_size, 'sa' AS owner, " +
                            (server.Databases().IndexOf(n) + 1) + " AS dbid, '" + File.GetCreationTime(server.PathOf(n)).ToString("MMM d yyyy", Values.Inv) + "' AS created, 'Status=ONLINE' AS status, 110 AS compatibility_level"));
                        Run(caller, Lexer.Tokenize(sql), true, true);
                        return 0;
                    }
                case "sp_updatestats":
                    foreach (var row in caller.Rows("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite!_%' ESCAPE '!' AND name NOT LIKE '!_!_%' ESCAPE '!'"))
                    {
                        caller.Exec("ANALYZE " + Translator.Quote((string)row[0]));
                        w.Message(false, 15650, 1, 0, "Updating [dbo].[" + row[0] + "]");
                    }
                    w.Message(false, 15005, 1, 0, "Statistics for all tables have been updated.");
                    return 0;
                case "sp_configure":
                    {
                        using var master = new Scope(server, "master");
                        string name = Values.ToText(ArgValue(args, 0, "@configname"));
                        object value = ArgValue(args, 1, "@configvalue");
                        // Any option name is accepted and stored without a check, and the listing
                        // shows only names set before. SQL Server rejects unknown options and
                        // lists all of them with their minimum and maximum.
                        if (name == null || value == null)
                        {
                            Run(master, Lexer.Tokenize("SELECT name, value AS config_value, value AS run_value FROM __configure" + (name == null ? "" : " WHERE name = @configname")), true, true);
                            return 0;
                        }
                        object old = master.Scalar("SELECT value FROM __configure WHERE name = @n", ("@n", name)) ?? 0L;
                        master.Exec("INSERT OR REPLACE INTO __configure VALUES (@n, @v)", ("@n", name), ("@v", Convert.ToInt64(value)));
                        w.Message(false, 15457, 1, 0, "Configuration option '" + name + "' changed from " + old + " to " + value + ". Run the RECONFIGURE statement to install.");
                        return 0;
                    }
            }
            Scope target = db == null ? caller : new Scope(server, server.Resolve(db) ?? throw new SqlError(911, "Database '" + db + "' does not exist. Make sure that the name is entered correctly."));
            try
            {
                var def = target.Rows("SELECT name, params, body FROM __procs WHERE name = @n", ("@n", proc));
                if (def.Count == 0) throw new SqlError(2812, "Could not find stored procedure '" + proc + "'.");
                var saved = target.Vars;
                target.Vars = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
                try
                {
                    var declared = Scope.SplitTopLevel(Lexer.Tokenize((string)def[0][1]));
                    var outputNames = new List<string>();
                    for (int i = 0; i < declared.Count; i++)
                    {
                        var pw = declared[i].Where(t => t.Kind != TK.WS).ToList();
                        string pname = pw[0].Text;
                        int eq = pw.FindIndex(t => t.Text == "=");
                        bool isOutput = pw.Last().Is("OUTPUT") || pw.Last().Is("OUT");
                        var typeWords = declared[i].SkipWhile(t => t.Kind != TK.Var).Skip(1).TakeWhile(t => t.Text != "=" && !t.Is("OUTPUT") && !t.Is("OUT"));
                        var v = new Var { Type = SqlType.FromDecl(Lexer.Text(typeWords).Trim()) };
                        // An argument that matches no declared parameter, by name or by position,
                        // is silently ignored; SQL Server rejects it with error 8144 or 8145.
                        Arg a = args.FirstOrDefault(x => string.Equals(x.Name, pname, StringComparison.OrdinalIgnoreCase)) ?? (i < args.Count && args[i].Name == null ? args[i] : null);
                        if (a != null) v.Value = Values.Coerce(a.Value, v.Type);
                        else if (eq >= 0) v.Value = Values.Coerce(Evaluate(target, pw.Skip(eq + 1).Where(t => !t.Is("OUTPUT") && !t.Is("OUT")).ToList()), v.Type);
                        else throw new SqlError(201, "Procedure or function '" + proc + "' expects parameter '" + pname + "', which was not supplied.");
                        target.Vars[pname] = v;
                        if (isOutput) outputNames.Add(pname);
                    }
                    int status = 0;
                    try { RunBatch(target, (string)def[0][2], true); }
                    catch (ReturnSignal r) { status = r.Status; }
                    foreach (string n in outputNames) outputs[n] = target.Vars[n].Value;
                    return status;
                }
                finally { target.Vars = saved; }
            }
            finally { if (target != caller) target.Dispose(); }
        }

        /// <summary>sp_executesql: the statement runs with the parameters it declares.</summary>
        private void ExecuteSql(Scope scope, string stmt, List<Arg> args, Dictionary<string, object> outputs)
        {
            var saved = scope.Vars;
            scope.Vars = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
            try
            {
                string declared = Values.ToText(ArgValue(args, 1, "@params")) ?? "";
                foreach (var part in Scope.SplitTopLevel(Lexer.Tokenize(declared)))
                {
                    var pw = part.Where(t => t.Kind != TK.WS).ToList();
                    var type = SqlType.FromDecl(Lexer.Text(part.SkipWhile(t => t.Kind != TK.Var).Skip(1).TakeWhile(t => !t.Is("OUTPUT") && !t.Is("OUT"))).Trim());
                    // Values are matched only by name, while SQL Server also takes them by
                    // position after @params. OUTPUT in the declaration is not required, and every
                    // declared variable is returned in outputs.
                    Arg a = args.Skip(2).FirstOrDefault(x => string.Equals(x.Name, pw[0].Text, StringComparison.OrdinalIgnoreCase));
                    scope.Vars[pw[0].Text] = new Var { Value = Values.Coerce(a?.Value, type), Type = type };
                }
                RunBatch(scope, stmt, true);
                foreach (var v in scope.Vars) outputs[v.Key] = v.Value.Value;
            }
            finally { scope.Vars = saved; }
        }

        private void SpRename(Scope scope, string objname, string newname, string objtype)
        {
            string ambiguous = "Either the parameter @objname is ambiguous or the claimed @objtype (" + (objtype ?? "OBJECT") + ") is wrong.";
            if (objtype != null && objtype.Equals("COLUMN", StringComparison.OrdinalIgnoreCase))
            {
                int dot = objname.LastIndexOf('.');
                string table = dot < 0 ? null : scope.TableName(objname.Substring(0, dot).Replace("[", "").Replace("]", "").Replace("dbo.", ""));
                string column = objname.Substring(dot + 1).Trim('[', ']');
                if (table == null || scope.DeclaredType(table, column) == null) throw new SqlError(15248, ambiguous, 11);
                scope.Exec("ALTER TABLE " + Translator.Quote(table) + " RENAME COLUMN " + Translator.Quote(column) + " TO " + Translator.Quote(newname));
                scope.Exec("UPDATE __identity SET col = @n WHERE tbl = @t AND col = @c", ("@n", newname), ("@t", table), ("@c", column));
            }
            else
            {
                // Only tables and columns can be renamed. Any other @objtype, such as INDEX, is
                // treated as a table name and fails as ambiguous unless a table of that name
                // exists.
                string table = scope.TableName(objname.Replace("[", "").Replace("]", "").Replace("dbo.", "")) ?? throw new SqlError(15248, ambiguous, 11);
                scope.Exec("ALTER TABLE " + Translator.Quote(table) + " RENAME TO " + Translator.Quote(newname));
                scope.Exec("UPDATE __identity SET tbl = @n WHERE tbl = @t", ("@n", newname), ("@t", table));
            }
            w.Message(false, 15477, 1, 10, "Caution: Changing any part of an object name could break scripts and stored procedures.");
        }

        private void Backup(Scope scope, List<Tok> toks, bool inProc)
        {
            var words = toks.Where(t => t.Kind != TK.WS).ToList();
            Tok nameTok = words[2];
            string name = nameTok.Kind == TK.Var ? Values.ToText(Variable(scope, nameTok.Text).Value) : nameTok.Name;
            string db = server.Resolve(name) ?? throw new SqlError(911, "Database '" + name + "' does not exist. Make sure that the name is entered correctly.");
            int eq = toks.FindIndex(t => t.Text == "=");
            int with = toks.FindIndex(eq, t => t.Is("WITH"));
            string path = Values.ToText(Evaluate(scope, toks.Skip(eq + 1).Take((with < 0 ? toks.Count : with) - eq - 1).ToList())).Replace('\\', '/');
            if (!Directory.Exists(Path.GetDirectoryName(Path.GetFullPath(path))))
            {
                w.Message(true, 3201, 1, 16, "Cannot open backup device '" + path + "'. Operating system error 3(The system cannot find the path specified.).");
                throw new SqlError(3013, "BACKUP DATABASE is terminating abnormally.");
            }
            using (var source = new Scope(server, db))
            using (var target = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = path, Pooling = false }.ToString()))
            {
                target.Open();
                // The backup is a SQLite copy of the database, not SQL Server's backup format, and
                // WITH options such as INIT or COMPRESSION are ignored. The page counts reported
                // below are derived from the file size.
                source.Conn.BackupDatabase(target);
            }
            long pages = new FileInfo(path).Length / 8192 + 1;
            w.Message(false, 4035, 1, 0, "Processed " + pages + " pages for database '" + db + "', file '" + db + "' on file 1.");
            w.Message(false, 3014, 1, 0, "BACKUP DATABASE successfully processed " + pages + " pages.");
            Done(inProc, null);
        }

        private void CheckDb(Scope scope, List<Tok> words, bool inProc)
        {
            if (!words[1].Is("CHECKDB")) throw new SqlError(2526, "Incorrect DBCC statement. Check the documentation for the correct DBCC syntax and options.");
            string name = words.Count > 3 && words[2].Text == "(" ? (words[3].Kind == TK.Str ? words[3].StrValue : words[3].Kind == TK.Var ? Values.ToText(Variable(scope, words[3].Text).Value) : words[3].Name) : scope.Db;
            string db = server.Resolve(name) ?? throw new SqlError(2520, "Could not find database '" + name + "'. The database either does not exist, or was dropped before a statement tried to use it.");
            using var target = new Scope(server, db);
            // Runs SQLite's integrity check. Options such as NO_INFOMSGS are ignored, and all
            // problems come back together as one error 8939.
            var problems = target.Rows("PRAGMA integrity_check").Select(r => (string)r[0]).Where(m => m != "ok").ToList();
            if (problems.Count > 0) throw new SqlError(8939, "CHECKDB found " + problems.Count + " consistency errors in database '" + db + "': " + string.Join("; ", problems));
            w.Message(false, 8989, 1, 0, "CHECKDB found 0 allocation errors and 0 consistency errors in database '" + db + "'.");
            Done(inProc, null);
        }
    }
}
