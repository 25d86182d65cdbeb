// A stand-in for the LDAP service of an Active Directory domain controller, written for this
// project (not the real server). Usage: LdapStandIn.exe <port> <domain> <directory.ldif>
// It listens on 127.0.0.1:<port> and answers LDAPv3 binds, searches and unbinds over the entries
// of the LDIF file. A simple bind succeeds when its name is <domain>\<sAMAccountName> of an entry
// and its password is that entry's userPassword; searches need a successful bind, as AD's do.
// Filters: and, or, not, equality (case-insensitive) and presence; userPassword is never returned.
// A connection idle for a second is closed, as a server's idle timeout would.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace LdapStandIn
{
    class Entry
    {
        public string Dn;
        public List<KeyValuePair<string, string>> Attributes = new List<KeyValuePair<string, string>>();
        public IEnumerable<string> Values(string name) =>
            Attributes.Where(a => string.Equals(a.Key, name, StringComparison.OrdinalIgnoreCase)).Select(a => a.Value);
    }

    static class Program
    {
        static string domain;
        static List<Entry> directory;

        static int Main(string[] args)
        {
            if (args.Length < 3) { Console.Error.WriteLine("usage: LdapStandIn.exe <port> <domain> <directory.ldif>"); return 2; }
            int port = int.Parse(args[0]);
            domain = args[1];
            directory = ReadLdif(File.ReadAllText(args[2]));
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

        static List<Entry> ReadLdif(string text)
        {
            var entries = new List<Entry>();
            Entry e = null;
            var lines = new List<string>();
            foreach (var raw in text.Replace("\r", "").Split('\n'))
            {
                if (raw.StartsWith(" ") && lines.Count > 0) lines[lines.Count - 1] += raw.Substring(1);
                else lines.Add(raw);
            }
            foreach (var line in lines)
            {
                if (line.Trim().Length == 0) { e = null; continue; }
                if (line.StartsWith("#")) continue;
                int colon = line.IndexOf(':');
                string name = line.Substring(0, colon);
                string value = line.Substring(colon + 1);
                if (value.StartsWith(":")) value = Encoding.UTF8.GetString(Convert.FromBase64String(value.Substring(1).Trim()));
                else value = value.TrimStart(' ');
                if (e == null) { e = new Entry { Dn = value }; entries.Add(e); continue; }
                e.Attributes.Add(new KeyValuePair<string, string>(name, value));
            }
            return entries;
        }

        static string Norm(string dn) => string.Join(",", dn.Split(',').Select(p => p.Trim().ToLowerInvariant()));

        static void Serve(TcpClient client)
        {
            try
            {
                using (client)
                {
                    client.ReceiveTimeout = 1000;
                    var stream = client.GetStream();
                    bool bound = false;
                    Ber message;
                    while ((message = Ber.Read(stream)) != null)
                    {
                        var parts = message.Children();
                        int id = (int)parts[0].Integer();
                        var op = parts[1];
                        switch (op.Tag)
                        {
                            case 0x60: // BindRequest
                                var bind = op.Children();
                                bound = Authenticate(bind[1].Text(), bind[2].Text());
                                Send(stream, id, Result(0x61, bound ? 0 : 49, bound ? "" : "invalid credentials"));
                                break;
                            case 0x63: // SearchRequest
                                // Every search on an unbound connection fails here, while Active
                                // Directory lets an anonymous connection read the rootDSE (empty
                                // base, base scope).
                                if (!bound) { Send(stream, id, Result(0x65, 1, "a successful bind must be completed on the connection")); break; }
                                Search(stream, id, op.Children());
                                break;
                            case 0x42: // UnbindRequest
                                return;
                            case 0x50: // AbandonRequest: nothing runs long enough to abandon
                                break;
                            default:
                                // Add, modify, delete, modify DN, compare and extended requests
                                // all get unwillingToPerform (53) here, where Active Directory
                                // carries them out for a permitted user.
                                Send(stream, id, Result((byte)(op.Tag + 1), 53, "operation not supported"));
                                break;
                        }
                    }
                }
            }
            catch (IOException) { }
            catch (Exception ex) { Console.Error.WriteLine(ex); }
        }

        static bool Authenticate(string name, string password)
        {
            // Only the down-level domain\sAMAccountName form of bind name is accepted here, and
            // other names fail the bind; Active Directory also accepts an entry's DN or its
            // userPrincipalName as the simple bind name.
            int slash = name.IndexOf('\\');
            if (slash < 0 || password.Length == 0) return false;
            if (!string.Equals(name.Substring(0, slash), domain, StringComparison.OrdinalIgnoreCase)) return false;
            string sam = name.Substring(slash + 1);
            return directory.Any(e => e.Values("sAMAccountName").Any(v => string.Equals(v, sam, StringComparison.OrdinalIgnoreCase))
                                   && e.Values("userPassword").Contains(password));
        }

        static void Search(Stream stream, int id, List<Ber> request)
        {
            var answer = new MemoryStream();
            string baseDn = Norm(request[0].Text());
            int scope = (int)request[1].Integer();
            // The size limit, time limit, typesOnly flag and alias dereferencing in the request,
            // and any request controls such as paging, are ignored here; a real server applies
            // them.
            var filter = request[6];
            var wanted = request[7].Children().Select(a => a.Text()).ToList();
            bool all = wanted.Count == 0 || wanted.Contains("*");
            if (!directory.Any(e => Norm(e.Dn) == baseDn)) { Send(stream, id, Result(0x65, 32, "no such object")); return; }
            foreach (var e in directory)
            {
                string dn = Norm(e.Dn);
                bool inScope = scope == 0 ? dn == baseDn
                             : scope == 1 ? dn.EndsWith("," + baseDn) && dn.Substring(0, dn.Length - baseDn.Length - 1).IndexOf(',') < 0
                             : dn == baseDn || dn.EndsWith("," + baseDn);
                if (!inScope || !Matches(e, filter)) continue;
                var attributes = e.Attributes
                    .Where(a => !string.Equals(a.Key, "userPassword", StringComparison.OrdinalIgnoreCase))
                    .Where(a => all || wanted.Any(w => string.Equals(w, a.Key, StringComparison.OrdinalIgnoreCase)))
                    .GroupBy(a => a.Key, StringComparer.OrdinalIgnoreCase)
                    .Select(g => Ber.Seq(0x30, Ber.Str(g.Key), Ber.Seq(0x31, g.Select(a => Ber.Str(a.Value)).ToArray())));
                Send(answer, id, Ber.Seq(0x64, Ber.Str(e.Dn), Ber.Seq(0x30, attributes.ToArray())));
            }
            Send(answer, id, Result(0x65, 0, ""));
            answer.WriteTo(stream);
        }

        static bool Matches(Entry e, Ber filter)
        {
            switch (filter.Tag)
            {
                case 0xA0: return filter.Children().All(f => Matches(e, f));
                case 0xA1: return filter.Children().Any(f => Matches(e, f));
                case 0xA2: return !Matches(e, filter.Children()[0]);
                case 0xA3:
                    var ava = filter.Children();
                    return e.Values(ava[0].Text()).Any(v => string.Equals(v, ava[1].Text(), StringComparison.OrdinalIgnoreCase));
                case 0x87:
                    string attribute = filter.Text();
                    return attribute.Equals("objectClass", StringComparison.OrdinalIgnoreCase) || e.Values(attribute).Any();
                // Substring, greater-or-equal, less-or-equal, approximate and extensible-match
                // filters are all treated as false here, while a real server evaluates them
                // against the entry.
                default: return false;
            }
        }

        static byte[] Result(byte tag, int code, string message) =>
            Ber.Seq(tag, Ber.Prim(0x0A, new[] { (byte)code }), Ber.Str(""), Ber.Str(message));

        static void Send(Stream stream, int id, byte[] op)
        {
            var bytes = Ber.Seq(0x30, Ber.Int(id), op);
            stream.Write(bytes, 0, bytes.Length);
        }
    }

    /// <summary>One BER element: tag and content.</summary>
    class Ber
    {
        public byte Tag;
        public byte[] Content;

        public static Ber Read(Stream s)
        {
            int tag = s.ReadByte();
            if (tag < 0) return null;
            int length = s.ReadByte();
            if (length < 0) return null;
            if ((length & 0x80) != 0)
            {
                int n = length & 0x7F;
                length = 0;
                for (int i = 0; i < n; i++) length = (length << 8) | ReadOne(s);
            }
            var content = new byte[length];
            for (int read = 0; read < length;)
            {
                int r = s.Read(content, read, length - read);
                if (r <= 0) throw new IOException("connection closed");
                read += r;
            }
            return new Ber { Tag = (byte)tag, Content = content };
        }

        static int ReadOne(Stream s)
        {
            int b = s.ReadByte();
            if (b < 0) throw new IOException("connection closed");
            return b;
        }

        public List<Ber> Children()
        {
            var list = new List<Ber>();
            using (var s = new MemoryStream(Content))
                for (Ber b; (b = Read(s)) != null;) list.Add(b);
            return list;
        }

        public long Integer()
        {
            long v = (Content.Length > 0 && (Content[0] & 0x80) != 0) ? -1 : 0;
            foreach (var b in Content) v = (v << 8) | b;
            return v;
        }

        public string Text() => Encoding.UTF8.GetString(Content);

        public static byte[] Prim(byte tag, byte[] content)
        {
            var head = new List<byte> { tag };
            if (content.Length < 0x80) head.Add((byte)content.Length);
            else
            {
                var len = BitConverter.GetBytes(content.Length).Reverse().SkipWhile(b => b == 0).ToArray();
                head.Add((byte)(0x80 | len.Length));
                head.AddRange(len);
            }
            return head.Concat(content).ToArray();
        }

        public static byte[] Seq(byte tag, params byte[][] items) => Prim(tag, items.SelectMany(i => i).ToArray());
        public static byte[] Str(string s) => Prim(0x04, Encoding.UTF8.GetBytes(s));

        public static byte[] Int(int v)
        {
            var bytes = BitConverter.GetBytes(v).Reverse().ToList();
            while (bytes.Count > 1 && bytes[0] == 0 && (bytes[1] & 0x80) == 0) bytes.RemoveAt(0);
            return Prim(0x02, bytes.ToArray());
        }
    }
}
