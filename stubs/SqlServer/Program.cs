// A stand-in for Microsoft SQL Server written for this project (not the real server): the
// program. Usage: SqlServerStandIn.exe <port> <database-file> [schema.sql]
// It listens on 127.0.0.1:<port>, one thread per connection, and keeps the data in the SQLite
// file <database-file>, which is made from the schema script when it does not exist.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    /// <summary>
    /// Creates the SQLite file from the schema script when the file is missing, and deletes it
    /// again if the script fails. It then accepts TCP connections, one thread each, answering
    /// PRELOGIN and LOGIN7 itself and passing batches and RPCs to a per-connection Engine under
    /// Engine.Gate.
    /// </summary>
    static class Program
    {
        static string dbFile;

        static int Main(string[] args)
        {
            if (args.Length < 2) { Console.Error.WriteLine("usage: SqlServerStandIn.exe <port> <database-file> [schema.sql]"); return 2; }
            int port = int.Parse(args[0]);
            dbFile = Path.GetFullPath(args[1]);
            if (!File.Exists(dbFile))
            {
                string schema = args.Length > 2 ? args[2] : FindSchema();
                if (schema == null || !File.Exists(schema)) { Console.Error.WriteLine("schema script not found (db/velvatix.sql)"); return 1; }
                var e = new Engine(dbFile);
                try { lock (Engine.Gate) e.Batch(File.ReadAllText(schema), null, new TdsOut(), false); }
                catch (Exception ex)
                {
                    e.Close(); SqliteConnection.ClearAllPools(); File.Delete(dbFile);
                    Console.Error.WriteLine("schema " + schema + " failed: " + ex.Message.Replace("\r", "").Replace("\n", ": ")); return 1;
                }
                e.Close();
            }
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("listening on " + port);
            Console.Out.Flush();
            while (true)
            {
                var client = listener.AcceptTcpClient();
                new Thread(() => Serve(client)) { IsBackground = true }.Start();
            }
        }

        /// <summary>db/velvatix.sql in the first folder, going up from the program's folder or
        /// the current one, that has it.</summary>
        static string FindSchema()
        {
            foreach (var start in new[] { AppDomain.CurrentDomain.BaseDirectory, Environment.CurrentDirectory })
                for (var d = new DirectoryInfo(start); d != null; d = d.Parent)
                {
                    string f = Path.Combine(d.FullName, "db", "velvatix.sql");
                    if (File.Exists(f)) return f;
                }
            return null;
        }

        static void Serve(TcpClient client)
        {
            Engine engine = null;
            try
            {
                using (client)
                {
                    client.NoDelay = true;
                    var io = new TdsStream(client.GetStream());
                    byte type; byte[] msg;
                    while ((msg = io.ReadMessage(out type)) != null)
                    {
                        if (type == 0x12) { io.WriteMessage(4, Prelogin()); continue; }
                        var o = new TdsOut();
                        if (type == 0x10) // LOGIN7
                        {
                            // Any login is accepted without checking the user name or password,
                            // unlike SQL Server, which authenticates it.
                            if (engine == null) engine = new Engine(dbFile);
                            o.EnvChange(1, TdsIn.LoginDatabase(msg), "master");
                            o.EnvCollation();
                            o.LoginAck();
                            o.EnvChange(4, BitConverter.ToInt32(msg, 8).ToString(), "4096");
                            io.WriteMessage(4, o.Finish(true));
                            continue;
                        }
                        bool batch = type != 0x03;
                        // Every request of every connection runs under this one lock, one at a
                        // time, unlike SQL Server, which runs sessions concurrently.
                        lock (Engine.Gate)
                        {
                            try
                            {
                                var r = new TdsIn(msg);
                                if (type == 0x01) { r.SkipHeaders(); engine.Batch(r.Chars((msg.Length - r.P) / 2), null, o, false); }
                                else if (type == 0x03) Rpc(engine, r, o);
                            }
                            catch (Exception ex)
                            {
                                string text = ex is SqliteException ? ex.Message.Replace("\r", "").Replace("\n", ": ") : ex.Message;
                                o.Error(ex is SqlError ? ((SqlError)ex).Number : 50000, text, "");
                                o.Done(batch ? TdsOut.DONE : TdsOut.DONEPROC, TdsOut.ERROR, 0, 0);
                            }
                        }
                        io.WriteMessage(4, o.Finish(batch));
                    }
                }
            }
            catch (IOException) { }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
            catch (Exception ex) { Console.Error.WriteLine("connection failed: " + ex); }
            finally { if (engine != null) lock (Engine.Gate) engine.Close(); }
        }

        /// <summary>PRELOGIN answer: version, encryption not supported, no instance, no MARS.</summary>
        static byte[] Prelogin()
        {
            // option, offset (big-endian), length (big-endian); then the data
            var opts = new List<byte[]> { new byte[] { 16, 0, 0, 1, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
            var ms = new MemoryStream(); int off = opts.Count * 5 + 1;
            for (int i = 0; i < opts.Count; i++)
            {
                ms.WriteByte((byte)i); ms.WriteByte((byte)(off >> 8)); ms.WriteByte((byte)off);
                ms.WriteByte(0); ms.WriteByte((byte)opts[i].Length); off += opts[i].Length;
            }
            ms.WriteByte(0xFF);
            foreach (var o in opts) ms.Write(o, 0, o.Length);
            return ms.ToArray();
        }

        /// <summary>RPC: sp_executesql (ProcID 10, its @stmt first by position) or a stored
        /// procedure by name, with named parameters.</summary>
        static void Rpc(Engine engine, TdsIn r, TdsOut o)
        {
            r.SkipHeaders();
            int nameLen = r.U16();
            string name = nameLen == 0xFFFF ? (r.U16() == 10 ? "sp_executesql" : "?") : r.Chars(nameLen);
            r.U16(); // option flags
            var named = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase); var pos = new List<object>();
            while (r.More)
            {
                string pn = r.Chars(r.U8()); byte status = r.U8(); object v = r.Value();
                if ((status & 2) != 0) continue; // "use the default"
                if (pn.Length > 0) named[pn] = v; else pos.Add(v);
            }
            if (name == "sp_executesql")
            {
                // The @params declaration is ignored, so values are not converted to declared
                // types as SQL Server's sp_executesql does.
                engine.Batch((string)pos[0], named, o, true); // pos[1] is @params
                o.ReturnStatus(0);
                o.Done(TdsOut.DONEPROC, 0, 0, 0);
            }
            else engine.CallProc(name, named, o);
        }
    }
}
