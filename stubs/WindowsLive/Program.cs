// A stand-in for the Windows Live (Microsoft account) sign-in service's profile request, written
// for this project (not the real service). Usage: WindowsLiveStandIn.exe <port> <token>=<account> ...
// It listens on 127.0.0.1:<port> for plain HTTP and answers GET /v5.0/me?access_token=<token>:
// 200 with the account's profile (id, name, emails) for a token on the command line, 401 with an
// error object for any other token, 404 for any other path.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace WindowsLiveStandIn
{
    static class Program
    {
        static readonly Dictionary<string, string> accounts = new Dictionary<string, string>();

        static int Main(string[] args)
        {
            if (args.Length < 2) { Console.Error.WriteLine("usage: WindowsLiveStandIn.exe <port> <token>=<account> ..."); return 2; }
            int port = int.Parse(args[0]);
            for (int i = 1; i < args.Length; i++)
            {
                int eq = args[i].IndexOf('=');
                accounts[args[i].Substring(0, eq)] = args[i].Substring(eq + 1);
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

        static void Serve(TcpClient client)
        {
            try
            {
                using (client)
                {
                    var stream = client.GetStream();
                    var reader = new StreamReader(stream, Encoding.ASCII);
                    string request = reader.ReadLine();
                    for (string header = reader.ReadLine(); !string.IsNullOrEmpty(header); header = reader.ReadLine()) { }
                    string[] parts = (request ?? "").Split(' ');
                    string target = parts.Length > 1 ? parts[1] : "";
                    int q = target.IndexOf('?');
                    string path = q < 0 ? target : target.Substring(0, q);
                    string token = null;
                    if (q >= 0)
                        foreach (var pair in target.Substring(q + 1).Split('&'))
                            if (pair.StartsWith("access_token=")) token = Uri.UnescapeDataString(pair.Substring(13));
                    string account;
                    if (parts[0] != "GET" || path != "/v5.0/me")
                        Answer(stream, "404 Not Found", "{\"error\":{\"code\":\"request_url_invalid\",\"message\":\"The URL is not valid.\"}}");
                    else if (token == null || !accounts.TryGetValue(token, out account))
                        Answer(stream, "401 Unauthorized", "{\"error\":{\"code\":\"request_token_invalid\",\"message\":\"The access token isn't valid.\"}}");
                    else
                    {
                        // The name is the account text before its first '@', where the service
                        // gives the profile's own name.
                        string name = account.Split('@')[0];
                        // The id is the account's string hash code as eight hex digits. .NET does
                        // not promise that hash stays the same across processes or runtimes, so
                        // unlike the service's fixed account id it may differ between runs.
                        Answer(stream, "200 OK", "{\"id\":\"" + ((uint)account.GetHashCode()).ToString("x8") + "\",\"name\":\"" + name +
                            "\",\"emails\":{\"preferred\":\"" + account + "\",\"account\":\"" + account + "\"}}");
                    }
                }
            }
            catch (IOException) { }
            catch (Exception ex) { Console.Error.WriteLine(ex); }
        }

        static void Answer(Stream stream, string status, string json)
        {
            byte[] body = Encoding.UTF8.GetBytes(json);
            byte[] head = Encoding.ASCII.GetBytes("HTTP/1.1 " + status + "\r\nContent-Type: application/json; charset=UTF-8\r\nContent-Length: " +
                body.Length + "\r\nConnection: close\r\n\r\n");
            stream.Write(head, 0, head.Length);
            stream.Write(body, 0, body.Length);
        }
    }
}
