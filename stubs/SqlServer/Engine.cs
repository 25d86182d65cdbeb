// A stand-in for Microsoft SQL Server written for this project (not the real server): the SQL
// side. T-SQL as the project writes it is cut into statements, lightly translated and run on
// SQLite; stored procedures are kept in the table __procs of the SQLite database.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    /// <summary>An error to report to the client as a SQL Server error with this number.</summary>
    class SqlError : Exception { public readonly int Number; public SqlError(int n, string m) : base(m) { Number = n; } }

    /// <summary>A lexical token. Sp tells whether white space (or a comment) came before it.</summary>
    class Tok
    {
        public string T; public bool Sp; public char K; // K: w word, s string, q quoted name, p punctuation
        public string U { get { return K == 's' ? T : T.ToUpperInvariant(); } }
    }

    /// <summary>A statement ('s'), a BEGIN…END block ('b') or an IF ('i', T holding the condition).</summary>
    class Node { public char K; public List<Tok> T; public List<Node> Then, Else; }

    class Engine
    {
        /// <summary>All work on the database is done under this lock, one request at a time.</summary>
        public static readonly object Gate = new object();
        readonly SqliteConnection db;
        int depth; // nesting of procedure calls
        public long TranId; // id of the client's open transaction, if any

        public Engine(string file)
        {
            db = new SqliteConnection("Data Source=" + file + ";Version=3");
            db.Open();
            Q("PRAGMA busy_timeout=2000");
            Q("CREATE TABLE IF NOT EXISTS __procs (name TEXT PRIMARY KEY COLLATE NOCASE, params TEXT, body TEXT)");
        }
        public void Close() { db.Dispose(); }

        public static string DateText(DateTime d)
        {
            return d.ToString(d.Millisecond == 0 ? "yyyy-MM-dd HH:mm:ss" : "yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
        }

        static Dictionary<string, object> NewArgs() { return new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase); }

        // ---------------------------------------------------------------- lexing and translation

        static bool IsWordChar(char c) { return char.IsLetterOrDigit(c) || c == '_' || c == '@' || c == '#' || c == '$'; }

        public static List<Tok> Lex(string s)
        {
            var r = new List<Tok>(); bool sp = false; int i = 0, n = s.Length;
            while (i < n)
            {
                char c = s[i]; int st = i;
                if (char.IsWhiteSpace(c)) { sp = true; i++; continue; }
                if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; sp = true; continue; }
                if (c == '/' && i + 1 < n && s[i + 1] == '*') { int e = s.IndexOf("*/", i + 2); i = e < 0 ? n : e + 2; sp = true; continue; }
                char k;
                if (c == '\'' || c == '"' || c == '[')
                {
                    char close = c == '[' ? ']' : c; i++;
                    while (i < n && !(s[i] == close && !(i + 1 < n && s[i + 1] == close))) i += s[i] == close ? 2 : 1;
                    i = Math.Min(i + 1, n); k = c == '\'' ? 's' : 'q';
                }
                else if (IsWordChar(c)) { while (i < n && IsWordChar(s[i])) i++; k = 'w'; }
                else { i++; k = 'p'; }
                r.Add(new Tok { T = s.Substring(st, i - st), Sp = sp, K = k }); sp = false;
            }
            // T-SQL spellings SQLite does not know
            for (int j = 0; j < r.Count; j++)
            {
                Tok t = r[j], nx = j + 1 < r.Count ? r[j + 1] : null;
                string u = t.U;
                if (u == "N" && nx != null && nx.K == 's' && !nx.Sp) { nx.Sp = t.Sp; r.RemoveAt(j--); }
                else if ((u == "DBO" || u == "[DBO]" || u == "\"DBO\"") && t.K != 's' && nx != null && nx.T == "." && !nx.Sp)
                { r.RemoveRange(j, 2); if (j < r.Count) r[j].Sp = t.Sp; j--; }
                else if (u == "ISNULL" && nx != null && nx.T == "(") t.T = "ifnull";
                else if (u == "GETDATE" && nx != null && nx.T == "(" && j + 2 < r.Count && r[j + 2].T == ")")
                { t.T = "datetime('now','localtime')"; r.RemoveRange(j + 1, 2); }
                else if (u == "@@IDENTITY") t.T = "last_insert_rowid()";
                else if (u == "SCOPE_IDENTITY") t.T = "last_insert_rowid";
                else if (u == "@@ROWCOUNT") t.T = "changes()";
            }
            return r;
        }

        static string Text(IEnumerable<Tok> ts)
        {
            var sb = new StringBuilder();
            foreach (var t in ts) { if (t.Sp && sb.Length > 0) sb.Append(' '); sb.Append(t.T); }
            return sb.ToString();
        }

        static bool Is(List<Tok> t, int i, string u) { return i < t.Count && t[i].K == 'w' && t[i].U == u; }
        static string Name(Tok t) { return t.K == 'q' ? t.T.Substring(1, t.T.Length - 2) : t.T; }
        static Tok W(string s) { return new Tok { T = s, Sp = true, K = 'w' }; }

        /// <summary>Statement-level changes: DELETE without FROM; SELECT [DISTINCT] TOP n … becomes
        /// SELECT … LIMIT n, at the end of the query or subquery it starts.</summary>
        static List<Tok> Translate(List<Tok> t)
        {
            t = new List<Tok>(t);
            if (Is(t, 0, "DELETE") && !Is(t, 1, "FROM")) t.Insert(1, W("FROM"));
            // SQL Server ignores trailing blanks when it compares strings: substring(…) = @p
            // becomes rtrim(substring(…)) = rtrim(@p).
            for (int i = 1; i + 1 < t.Count; i++)
            {
                if (t[i].T != "=" || t[i - 1].T != ")" || !t[i + 1].T.StartsWith("@")) continue;
                int open = i - 1;
                for (int d = 0; open >= 0; open--) { d += t[open].T == ")" ? 1 : t[open].T == "(" ? -1 : 0; if (d == 0) break; }
                if (open < 1 || !Is(t, open - 1, "SUBSTRING")) continue;
                t.Insert(i + 2, new Tok { T = ")", K = 'p' }); t.Insert(i + 1, W("rtrim(")); t[i + 2].Sp = false;
                t.Insert(i, new Tok { T = ")", K = 'p' }); t.Insert(open - 1, W("rtrim(")); t[open].Sp = false;
                i += 4;
            }
            for (int i = 0; i < t.Count; i++)
            {
                int k = Is(t, i, "SELECT") ? (Is(t, i + 1, "DISTINCT") ? i + 2 : i + 1) : -1;
                if (k < 0 || !Is(t, k, "TOP") || k + 1 >= t.Count) continue;
                bool par = t[k + 1].T == "(";
                string n = t[k + (par ? 2 : 1)].T;
                t.RemoveRange(k, par ? 4 : 2);
                int end = k;
                for (int d = 0; end < t.Count && !(d == 0 && t[end].T == ")"); end++) d += t[end].T == "(" ? 1 : t[end].T == ")" ? -1 : 0;
                t.InsertRange(end, new[] { W("LIMIT"), W(n) });
            }
            return t;
        }

        // ---------------------------------------------------------------- statements and blocks

        static readonly HashSet<string> Starters = new HashSet<string> {
            "SELECT", "INSERT", "UPDATE", "DELETE", "EXEC", "EXECUTE", "SET", "IF", "ELSE", "BEGIN", "END", "RETURN",
            "CREATE", "ALTER", "DROP", "DECLARE", "PRINT", "COMMIT", "ROLLBACK", "TRUNCATE", "WHILE" };

        /// <summary>Reads one statement. T-SQL needs no semicolons, so a statement also ends where
        /// a keyword at paren depth 0 starts the next one.</summary>
        static List<Tok> ReadStmt(List<Tok> t, ref int i)
        {
            int start = i, paren = 0, cases = 0; bool insertSource = false;
            string first = t[i].U;
            for (; i < t.Count; i++)
            {
                var k = t[i]; string u = k.U;
                if (k.T == "(") { paren++; continue; }
                if (k.T == ")") { paren--; continue; }
                if (paren > 0) continue;
                if (i > start)
                {
                    if (k.T == ";") break;
                    if (k.K == 'w' && cases == 0 && Starters.Contains(u) && Splits(t, i, u, first, insertSource)) break;
                    if (first == "INSERT" && (u == "SELECT" || u == "VALUES")) insertSource = true;
                }
                if (u == "CASE") cases++;
                else if (u == "END" && cases > 0) cases--;
            }
            return t.GetRange(start, i - start);
        }

        static bool Splits(List<Tok> t, int i, string u, string first, bool insertSource)
        {
            string prev = t[i - 1].U, next = i + 1 < t.Count ? t[i + 1].U : "";
            if (first == "WITH") return false; // a common table expression runs to ';'
            if (first == "CREATE" || first == "ALTER" || first == "DROP")
                return u == "CREATE" || (u == "DROP" && (next == "TABLE" || next == "VIEW" || next == "INDEX" || next == "PROCEDURE" || next == "PROC"));
            switch (u)
            {
                case "SELECT": return !(prev == "UNION" || prev == "ALL" || prev == "EXCEPT" || prev == "INTERSECT" || (first == "INSERT" && !insertSource));
                case "UPDATE": return prev != "DO";
                case "SET": return first != "UPDATE";
                case "BEGIN": case "COMMIT": case "ROLLBACK": return first != "BEGIN" && first != "COMMIT" && first != "ROLLBACK";
                default: return true;
            }
        }

        static List<Node> ParseList(List<Tok> t, ref int i, bool untilEnd)
        {
            var r = new List<Node>();
            while (i < t.Count)
            {
                if (t[i].T == ";") { i++; continue; }
                if (untilEnd && Is(t, i, "END")) { i++; break; }
                r.Add(ParseOne(t, ref i));
            }
            return r;
        }

        static Node ParseOne(List<Tok> t, ref int i)
        {
            while (i < t.Count && t[i].T == ";") i++;
            if (i >= t.Count) return new Node { K = 'b', Then = new List<Node>() };
            if (Is(t, i, "BEGIN") && !Is(t, i + 1, "TRAN") && !Is(t, i + 1, "TRANSACTION"))
            {
                i++; return new Node { K = 'b', Then = ParseList(t, ref i, true) };
            }
            if (Is(t, i, "IF"))
            {
                i++; var cond = ReadStmt(t, ref i);
                var node = new Node { K = 'i', T = cond, Then = new List<Node> { ParseOne(t, ref i) } };
                int j = i; while (j < t.Count && t[j].T == ";") j++;
                if (Is(t, j, "ELSE")) { i = j + 1; node.Else = new List<Node> { ParseOne(t, ref i) }; }
                return node;
            }
            return new Node { K = 's', T = ReadStmt(t, ref i) };
        }

        static IEnumerable<string> SplitGo(string script)
        {
            var sb = new StringBuilder();
            foreach (var line in script.Replace("\r\n", "\n").Split('\n'))
            {
                if (line.Trim().Equals("GO", StringComparison.OrdinalIgnoreCase)) { yield return sb.ToString(); sb.Clear(); }
                else sb.Append(line).Append('\n');
            }
            yield return sb.ToString();
        }

        // ---------------------------------------------------------------- running

        /// <summary>Runs a script or language batch (inProc: as the body of sp_executesql).</summary>
        public void Batch(string sql, Dictionary<string, object> args, TdsOut o, bool inProc)
        {
            foreach (var part in SplitGo(sql))
            {
                var t = Lex(part);
                int i = 0;
                if (Is(t, 0, "CREATE") || Is(t, 0, "ALTER"))
                {
                    int k = Is(t, 1, "OR") ? 3 : 1;
                    if (Is(t, k, "PROC") || Is(t, k, "PROCEDURE")) { DefineProc(t, k + 1); o.Done(inProc ? TdsOut.DONEINPROC : TdsOut.DONE, 0, 0, 0); continue; }
                }
                Run(ParseList(t, ref i, false), args ?? NewArgs(), o, inProc);
            }
        }

        /// <summary>Runs nodes in order; false when RETURN was met.</summary>
        bool Run(List<Node> nodes, Dictionary<string, object> args, TdsOut o, bool inProc)
        {
            foreach (var n in nodes)
            {
                if (n.K == 'b') { if (!Run(n.Then, args, o, inProc)) return false; }
                else if (n.K == 'i')
                {
                    var v = Sqlite("SELECT CASE WHEN " + Text(n.T) + " THEN 1 ELSE 0 END", n.T, args);
                    var branch = Convert.ToInt64(v.Item2[0][0]) == 1 ? n.Then : n.Else;
                    if (branch != null && !Run(branch, args, o, inProc)) return false;
                }
                else if (!Statement(n.T, args, o, inProc)) return false;
            }
            return true;
        }

        bool Statement(List<Tok> t, Dictionary<string, object> args, TdsOut o, bool inProc)
        {
            byte done = inProc ? TdsOut.DONEINPROC : TdsOut.DONE;
            switch (t[0].U)
            {
                case "SET": case "PRINT": return true; // SET NOCOUNT ON and the like are ignored
                case "RETURN": return false;
                case "EXEC": case "EXECUTE": Exec(t, args, o); return true;
                case "BEGIN": case "COMMIT": case "ROLLBACK":
                    Q(t[0].U == "BEGIN" ? "BEGIN" : t[0].U); o.Done(done, 0, 0, 0); return true;
                case "DROP":
                    if (Is(t, 1, "PROC") || Is(t, 1, "PROCEDURE"))
                    {
                        int k = Is(t, 2, "IF") ? 4 : 2;
                        Q("DELETE FROM __procs WHERE name=@n", "@n", Name(t[k])); o.Done(done, 0, 0, 0); return true;
                    }
                    break;
                case "DECLARE": case "WHILE": throw new SqlError(50000, t[0].U + " is not supported by the SQL Server stand-in");
            }
            t = Translate(t);
            var r = Sqlite(Text(t), t, args);
            string f = t[0].U;
            ushort cmd = (ushort)(f == "SELECT" || r.Item1 != null ? 0xC1 : f == "INSERT" ? 0xC3 : f == "DELETE" ? 0xC4 : f == "UPDATE" ? 0xC5 : 0);
            if (r.Item1 != null) { o.Result(r.Item1, r.Item3, r.Item2); o.Done(done, TdsOut.COUNT, cmd, r.Item2.Count); }
            else o.Done(done, cmd == 0 ? (ushort)0 : TdsOut.COUNT, cmd, cmd == 0 ? 0 : r.Item4);
            return true;
        }

        /// <summary>EXEC name @a = value, … or EXEC name value, … inside a batch or procedure.</summary>
        void Exec(List<Tok> t, Dictionary<string, object> args, TdsOut o)
        {
            int i = 1;
            if (i + 1 < t.Count && t[i].T.StartsWith("@") && t[i + 1].T == "=") i += 2; // EXEC @rc = proc: the status is dropped
            string name = Name(t[i++]);
            var named = NewArgs(); var pos = new List<object>();
            while (i < t.Count)
            {
                if (t[i].T == ",") { i++; continue; }
                string pname = null;
                if (t[i].T.StartsWith("@") && i + 1 < t.Count && t[i + 1].T == "=") { pname = t[i].T; i += 2; }
                int st = i, paren = 0;
                for (; i < t.Count && !(paren == 0 && t[i].T == ","); i++) paren += t[i].T == "(" ? 1 : t[i].T == ")" ? -1 : 0;
                var expr = t.GetRange(st, i - st).Where(x => x.U != "OUTPUT" && x.U != "OUT").ToList();
                object v = Sqlite("SELECT " + Text(expr), expr, args).Item2[0][0];
                if (v is DateTime) v = DateText((DateTime)v);
                if (pname != null) named[pname] = v; else pos.Add(v);
            }
            CallProc(name, named, pos, o);
        }

        /// <summary>Runs a stored procedure: its body with the parameters bound by name.</summary>
        public void CallProc(string name, Dictionary<string, object> named, List<object> pos, TdsOut o)
        {
            name = Regex.Replace(name, @"^(\[?dbo\]?\.)", "", RegexOptions.IgnoreCase).Trim('[', ']');
            var row = Q("SELECT params, body FROM __procs WHERE name=@n", "@n", name).Item2;
            if (row.Count == 0) throw new SqlError(2812, "Could not find stored procedure '" + name + "'.");
            var args = NewArgs(); int idx = 0;
            foreach (var line in ((string)row[0][0]).Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries))
            {
                var p = line.Split('\t'); // name, type, default
                object v;
                if (!named.TryGetValue(p[0], out v))
                {
                    if (idx < pos.Count) v = pos[idx];
                    else if (p[2].Length > 0) { var d = Lex(p[2]); v = Sqlite("SELECT " + Text(d), d, null).Item2[0][0]; }
                    else v = DBNull.Value;
                }
                idx++;
                // a (n)char/(n)varchar(n) parameter keeps only n characters, as on SQL Server
                var m = Regex.Match(p[1], @"^N?(VAR)?CHAR\s*\(\s*(\d+)\s*\)", RegexOptions.IgnoreCase);
                if (m.Success && v is string && ((string)v).Length > int.Parse(m.Groups[2].Value)) v = ((string)v).Substring(0, int.Parse(m.Groups[2].Value));
                args[p[0]] = v;
            }
            if (++depth > 32) { depth = 0; throw new SqlError(217, "Maximum stored procedure nesting level exceeded (limit 32)."); }
            try
            {
                var body = Lex((string)row[0][1]); int i = 0;
                Run(ParseList(body, ref i, false), args, o, true);
            }
            finally { depth--; }
            o.ReturnStatus(0);
            o.Done(TdsOut.DONEPROC, 0, 0, 0);
        }

        /// <summary>CREATE [OR ALTER] PROC[EDURE] name [(] @p type [= default] [OUTPUT], … [)] AS body</summary>
        void DefineProc(List<Tok> t, int i)
        {
            string name = Name(t[i++]);
            bool par = i < t.Count && t[i].T == "(";
            if (par) i++;
            var ps = new StringBuilder();
            while (i < t.Count && t[i].T.StartsWith("@"))
            {
                string pn = t[i++].T;
                var type = new List<Tok>(); var def = new List<Tok>(); var cur = type; int paren = 0;
                for (; i < t.Count; i++)
                {
                    string u = t[i].U;
                    if (paren == 0 && (u == "," || u == "AS" || (par && u == ")"))) break;
                    if (u == "(") paren++; else if (u == ")") paren--;
                    if (paren == 0 && u == "=") { cur = def; continue; }
                    if (u != "OUTPUT" && u != "OUT" && u != "READONLY") cur.Add(t[i]);
                }
                ps.Append(pn).Append('\t').Append(Text(type)).Append('\t').Append(Text(def)).Append('\n');
                if (i < t.Count && t[i].T == ",") i++;
            }
            if (par && i < t.Count && t[i].T == ")") i++;
            while (i < t.Count && !Is(t, i, "AS")) i++; // WITH options are ignored
            if (i >= t.Count) throw new SqlError(102, "Incorrect syntax near '" + name + "': AS expected.");
            Q("INSERT OR REPLACE INTO __procs (name, params, body) VALUES (@n, @p, @b)",
              "@n", name, "@p", ps.ToString(), "@b", Text(t.Skip(i + 1)));
        }

        // ---------------------------------------------------------------- SQLite

        /// <summary>Runs SQL of the stand-in's own, with "@name", value pairs.</summary>
        Tuple<string[], List<object[]>, string[], int> Q(string sql, params string[] pairs)
        {
            var a = NewArgs(); var toks = new List<Tok>();
            for (int i = 0; i < pairs.Length; i += 2) { a[pairs[i]] = pairs[i + 1]; toks.Add(new Tok { T = pairs[i], K = 'w' }); }
            return Sqlite(sql, toks, a);
        }

        static readonly Regex DateLike = new Regex(@"^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d(\.\d{1,3})?$");

        /// <summary>Runs one SQLite statement. The @names among the tokens are bound from args.
        /// Gives column names (null when the statement returns no columns), rows, declared
        /// column types and the count of rows changed.</summary>
        Tuple<string[], List<object[]>, string[], int> Sqlite(string sql, List<Tok> toks, Dictionary<string, object> args)
        {
            using (var cmd = db.CreateCommand())
            {
                cmd.CommandText = sql;
                var bound = new HashSet<string>();
                foreach (var k in toks ?? new List<Tok>())
                {
                    if (k.K != 'w' || !k.T.StartsWith("@") || k.T.StartsWith("@@") || !bound.Add(k.T)) continue;
                    object v;
                    if (args == null || !args.TryGetValue(k.T, out v)) throw new SqlError(137, "Must declare the scalar variable \"" + k.T + "\".");
                    cmd.Parameters.AddWithValue(k.T, v ?? DBNull.Value);
                }
                using (var r = cmd.ExecuteReader())
                {
                    var rows = new List<object[]>();
                    if (r.FieldCount == 0) return Tuple.Create((string[])null, rows, (string[])null, r.RecordsAffected);
                    var names = new string[r.FieldCount]; var decl = new string[r.FieldCount];
                    for (int c = 0; c < names.Length; c++) { names[c] = r.GetName(c); decl[c] = r.GetDataTypeName(c); }
                    while (r.Read())
                    {
                        var row = new object[names.Length];
                        for (int c = 0; c < row.Length; c++)
                        {
                            try { row[c] = r.GetValue(c); }
                            catch (Exception) { try { row[c] = r.GetString(c); } catch (Exception) { row[c] = DBNull.Value; } }
                            // an expression (no declared type) giving date-time text, as GETDATE() does, is a DATETIME
                            DateTime dt;
                            if (string.IsNullOrEmpty(decl[c]) && row[c] is string && DateLike.IsMatch((string)row[c]) &&
                                DateTime.TryParse((string)row[c], CultureInfo.InvariantCulture, DateTimeStyles.None, out dt)) row[c] = dt;
                        }
                        rows.Add(row);
                    }
                    return Tuple.Create(names, rows, decl, r.RecordsAffected);
                }
            }
        }
    }
}
