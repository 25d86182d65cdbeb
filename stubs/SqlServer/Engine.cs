// A stand-in for Microsoft SQL Server written for this project (not the real server): the SQL
// side. T-SQL as the project writes it is cut into statements at ';', lightly translated and run
// on SQLite; stored procedures are kept in the table __procs of the SQLite database.
using System;
using System.Collections.Generic;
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

    class Engine
    {
        /// <summary>All work on the database is done under this lock, one request at a time.</summary>
        public static readonly object Gate = new object();
        readonly SqliteConnection db;

        public Engine(string file)
        {
            db = new SqliteConnection("Data Source=" + file + ";Version=3");
            db.Open();
            Q("PRAGMA busy_timeout=2000");
            Q("CREATE TABLE IF NOT EXISTS __procs (name TEXT PRIMARY KEY COLLATE NOCASE, params TEXT, body TEXT)");
        }
        public void Close() { db.Dispose(); }

        static Dictionary<string, object> NewArgs() { return new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase); }

        // ---------------------------------------------------------------- lexing and translation

        static bool IsWordChar(char c) { return char.IsLetterOrDigit(c) || c == '_' || c == '@'; }

        public static List<Tok> Lex(string s)
        {
            var r = new List<Tok>(); bool sp = false; int i = 0, n = s.Length;
            while (i < n)
            {
                char c = s[i]; int st = i;
                if (char.IsWhiteSpace(c)) { sp = true; i++; continue; }
                if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; sp = true; continue; }
                char k;
                if (c == '\'' || c == '[')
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
                if ((u == "DBO" || u == "[DBO]") && t.K != 's' && nx != null && nx.T == "." && !nx.Sp)
                { r.RemoveRange(j, 2); if (j < r.Count) r[j].Sp = t.Sp; j--; }
                else if (u == "ISNULL" && nx != null && nx.T == "(") t.T = "ifnull";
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
        static Tok W(string s) { return new Tok { T = s, Sp = true, K = 'w' }; }

        /// <summary>The statement-level change: strings compared without their trailing blanks.</summary>
        static List<Tok> Translate(List<Tok> t)
        {
            t = new List<Tok>(t);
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
            return t;
        }

        // ---------------------------------------------------------------- statements

        /// <summary>Cuts a batch into its statements, which end at ';'.</summary>
        static List<List<Tok>> Statements(List<Tok> t)
        {
            var r = new List<List<Tok>>(); var cur = new List<Tok>();
            foreach (var k in t)
                if (k.T != ";") cur.Add(k);
                else if (cur.Count > 0) { r.Add(cur); cur = new List<Tok>(); }
            if (cur.Count > 0) r.Add(cur);
            return r;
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
                if (Is(t, 0, "CREATE") && Is(t, 1, "PROCEDURE")) { DefineProc(t, 2); o.Done(inProc ? TdsOut.DONEINPROC : TdsOut.DONE, 0, 0, 0); continue; }
                Run(t, args ?? NewArgs(), o, inProc);
            }
        }

        /// <summary>Runs the statements in order.</summary>
        void Run(List<Tok> t, Dictionary<string, object> args, TdsOut o, bool inProc)
        {
            foreach (var st in Statements(t)) Statement(st, args, o, inProc);
        }

        void Statement(List<Tok> t, Dictionary<string, object> args, TdsOut o, bool inProc)
        {
            byte done = inProc ? TdsOut.DONEINPROC : TdsOut.DONE;
            t = Translate(t);
            var r = Sqlite(Text(t), t, args);
            string f = t[0].U;
            ushort cmd = (ushort)(f == "SELECT" || r.Item1 != null ? 0xC1 : f == "INSERT" ? 0xC3 : f == "DELETE" ? 0xC4 : f == "UPDATE" ? 0xC5 : 0);
            if (r.Item1 != null) { o.Result(r.Item1, r.Item3, r.Item2); o.Done(done, TdsOut.COUNT, cmd, r.Item2.Count); }
            else o.Done(done, cmd == 0 ? (ushort)0 : TdsOut.COUNT, cmd, cmd == 0 ? 0 : r.Item4);
        }

        /// <summary>Runs a stored procedure: its body with the parameters bound by name.</summary>
        public void CallProc(string name, Dictionary<string, object> named, TdsOut o)
        {
            var row = Q("SELECT params, body FROM __procs WHERE name=@n", "@n", name).Item2;
            if (row.Count == 0) throw new SqlError(2812, "Could not find stored procedure '" + name + "'.");
            var args = NewArgs();
            foreach (var line in ((string)row[0][0]).Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries))
            {
                var p = line.Split('\t'); // name, type
                object v;
                if (!named.TryGetValue(p[0], out v)) v = DBNull.Value;
                // a (n)char/(n)varchar(n) parameter keeps only n characters, as on SQL Server
                var m = Regex.Match(p[1], @"^N?(VAR)?CHAR\s*\(\s*(\d+)\s*\)", RegexOptions.IgnoreCase);
                if (m.Success && v is string && ((string)v).Length > int.Parse(m.Groups[2].Value)) v = ((string)v).Substring(0, int.Parse(m.Groups[2].Value));
                args[p[0]] = v;
            }
            Run(Lex((string)row[0][1]), args, o, true);
            o.ReturnStatus(0);
            o.Done(TdsOut.DONEPROC, 0, 0, 0);
        }

        /// <summary>CREATE PROCEDURE name @p type, … AS body</summary>
        void DefineProc(List<Tok> t, int i)
        {
            string name = t[i++].T;
            var ps = new StringBuilder();
            while (i < t.Count && t[i].T.StartsWith("@"))
            {
                string pn = t[i++].T;
                var type = new List<Tok>();
                for (; i < t.Count && t[i].T != "," && !Is(t, i, "AS"); i++) type.Add(t[i]);
                ps.Append(pn).Append('\t').Append(Text(type)).Append('\n');
                if (i < t.Count && t[i].T == ",") i++;
            }
            if (!Is(t, i, "AS")) throw new SqlError(102, "Incorrect syntax near '" + name + "': AS expected.");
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
                        for (int c = 0; c < row.Length; c++) row[c] = r.GetValue(c);
                        rows.Add(row);
                    }
                    return Tuple.Create(names, rows, decl, r.RecordsAffected);
                }
            }
        }
    }
}
