// A stand-in for an SMTP mail server (such as Gmail's), written for this project (not a real
// server). Usage: SmtpStandIn.exe <port> <user>:<password> [<user>:<password> ...]
// It listens on 127.0.0.1:<port> without TLS and speaks EHLO/HELO, AUTH LOGIN and AUTH PLAIN,
// MAIL, RCPT, DATA, RSET, NOOP and QUIT. AUTH succeeds only for the accounts on the command line;
// MAIL needs a successful AUTH. Each mail it takes is printed as "mail from <a> to <b>[,<c>]".
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SmtpStandIn
{
    static class Program
    {
        static readonly Dictionary<string, string> accounts = new Dictionary<string, string>();
        static readonly object gate = new object();

        static int Main(string[] args)
        {
            if (args.Length < 2) { Console.Error.WriteLine("usage: SmtpStandIn.exe <port> <user>:<password> ..."); return 2; }
            int port = int.Parse(args[0]);
            for (int i = 1; i < args.Length; i++)
            {
                int colon = args[i].IndexOf(':');
                accounts[args[i].Substring(0, colon)] = args[i].Substring(colon + 1);
            }
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Say("listening on " + port);
            while (true)
            {
                var client = listener.AcceptTcpClient();
                new Thread(() => Serve(client)) { IsBackground = true }.Start();
            }
        }

        static void Say(string line)
        {
            lock (gate) { Console.WriteLine(line); Console.Out.Flush(); }
        }

        static void Serve(TcpClient client)
        {
            try
            {
                using (client)
                {
                    var stream = client.GetStream();
                    var reader = new StreamReader(stream, Encoding.ASCII);
                    var writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true };
                    writer.WriteLine("220 localhost SMTP stand-in ready");
                    string user = null, from = null;
                    var to = new List<string>();
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        string verb = line.Split(' ')[0].ToUpperInvariant();
                        string rest = line.Length > verb.Length ? line.Substring(verb.Length + 1) : "";
                        switch (verb)
                        {
                            case "EHLO":
                                writer.WriteLine("250-localhost");
                                writer.WriteLine("250-AUTH LOGIN PLAIN");
                                writer.WriteLine("250 8BITMIME");
                                break;
                            case "HELO":
                                writer.WriteLine("250 localhost");
                                break;
                            case "AUTH":
                                // Another AUTH after a successful one is accepted here, and a
                                // failed one clears the earlier login; an RFC 4954 server rejects
                                // any AUTH after success with 503.
                                user = Authenticate(rest, reader, writer);
                                writer.WriteLine(user != null ? "235 2.7.0 Authentication successful" : "535 5.7.8 Username and Password not accepted");
                                break;
                            case "MAIL":
                                if (user == null) { writer.WriteLine("530 5.7.0 Authentication required"); break; }
                                // A MAIL sent while a transaction is open restarts it here, where
                                // a real server answers 503 until RSET or the end of DATA.
                                from = Address(rest); to.Clear();
                                writer.WriteLine("250 2.1.0 OK");
                                break;
                            case "RCPT":
                                if (from == null) { writer.WriteLine("503 5.5.1 MAIL first"); break; }
                                to.Add(Address(rest));
                                writer.WriteLine("250 2.1.5 OK");
                                break;
                            case "DATA":
                                if (to.Count == 0) { writer.WriteLine("503 5.5.1 RCPT first"); break; }
                                writer.WriteLine("354 Go ahead");
                                // The message body is read up to the lone "." line and dropped,
                                // with no dot-unstuffing, size check or delivery, whereas a real
                                // server stores and relays it.
                                while ((line = reader.ReadLine()) != null && line != ".") { }
                                Say("mail from " + from + " to " + string.Join(",", to));
                                from = null; to.Clear();
                                writer.WriteLine("250 2.0.0 OK");
                                break;
                            case "RSET":
                                from = null; to.Clear();
                                writer.WriteLine("250 2.0.0 OK");
                                break;
                            case "NOOP":
                                writer.WriteLine("250 2.0.0 OK");
                                break;
                            case "QUIT":
                                writer.WriteLine("221 2.0.0 Bye");
                                return;
                            default:
                                writer.WriteLine("502 5.5.1 Unrecognized command");
                                break;
                        }
                    }
                }
            }
            catch (IOException) { }
            catch (Exception ex) { Console.Error.WriteLine(ex); }
        }

        /// <summary>The user that AUTH LOGIN or AUTH PLAIN proves, or null.</summary>
        static string Authenticate(string rest, StreamReader reader, StreamWriter writer)
        {
            string[] words = rest.Split(' ');
            string mechanism = words[0].ToUpperInvariant();
            string user, password;
            if (mechanism == "LOGIN")
            {
                if (words.Length > 1) user = Decode(words[1]);
                else { writer.WriteLine("334 " + Encode("Username:")); user = Decode(reader.ReadLine()); }
                writer.WriteLine("334 " + Encode("Password:"));
                password = Decode(reader.ReadLine());
            }
            else if (mechanism == "PLAIN")
            {
                string response;
                if (words.Length > 1) response = words[1];
                else { writer.WriteLine("334 "); response = reader.ReadLine(); }
                string[] parts = (Decode(response) ?? "").Split('\0');
                if (parts.Length != 3) return null;
                user = parts[1]; password = parts[2];
            }
            else return null;
            string known;
            return user != null && accounts.TryGetValue(user, out known) && known == password ? user : null;
        }

        static string Address(string argument)
        {
            int open = argument.IndexOf('<'), close = argument.IndexOf('>');
            return open >= 0 && close > open ? argument.Substring(open + 1, close - open - 1) : argument.Substring(argument.IndexOf(':') + 1).Trim();
        }

        static string Encode(string s) => Convert.ToBase64String(Encoding.UTF8.GetBytes(s));

        static string Decode(string s)
        {
            try { return s == null ? null : Encoding.UTF8.GetString(Convert.FromBase64String(s.Trim())); }
            catch (FormatException) { return null; }
        }
    }
}
