// Stand-in for the vendor's web services (webservices, wcapi, the template creator and its
// downloads): an HttpListener on 127.0.0.1 that answers the routes LanneTec calls. Sign-in
// answers from its own account list; template downloads serve the archives it holds; activation,
// client and hosting look-ups always refuse; crash reports are kept. LanneTec reaches it through
// the WEBSERVICES_STANDIN setting (see WebRequestHelper.ResolveUrl).
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace WebServices
{
    public partial class StandIn : IDisposable
    {
        private readonly HttpListener m_listener = new HttpListener();
        private readonly Dictionary<string, string> m_accounts = new Dictionary<string, string> { ["demo@example.com"] = "demo" };
        private readonly Dictionary<string, byte[]> m_archives = new Dictionary<string, byte[]>();

        /// <summary>The base address, e.g. http://127.0.0.1:8765 (the value of WEBSERVICES_STANDIN).</summary>
        public string Address { get; }
        /// <summary>Every request received, as "METHOD /path?query".</summary>
        public List<string> Requests { get; } = new List<string>();
        /// <summary>The bodies of the crash reports received.</summary>
        public List<string> CrashReports { get; } = new List<string>();

        public StandIn(int port)
        {
            Address = "http://127.0.0.1:" + port;
            m_listener.Prefixes.Add(Address + "/");
            m_listener.Prefixes.Add("http://localhost:" + port + "/");
            m_archives["starter.zip"] = Archive(("starter.lwc", "GENERAL {\r\n.\\index.pag\r\n}\r\nEXPORTHTML {\r\nindex.html\r\n}\r\n"),
                ("index.pag", "PAGE 1\n0\n\n"));
            m_listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        /// <summary>A free port on 127.0.0.1.</summary>
        public static int FreePort()
        {
            var l = new System.Net.Sockets.TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        public void Dispose()
        {
            try { m_listener.Stop(); m_listener.Close(); } catch (ObjectDisposedException) { }
        }

        private static byte[] Archive(params (string name, string text)[] files)
        {
            var ms = new MemoryStream();
            using (var zip = new ZipArchive(ms, ZipArchiveMode.Create, true))
                foreach (var (name, text) in files)
                    using (var w = new StreamWriter(zip.CreateEntry(name).Open(), new UTF8Encoding(false)))
                        w.Write(text);
            return ms.ToArray();
        }

        private void Serve()
        {
            while (m_listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = m_listener.GetContext(); }
                catch (Exception) { return; }
                try { Answer(ctx); }
                catch (Exception ex) { Send(ctx, 500, "text/plain", ex.Message); }
            }
        }

        private void Answer(HttpListenerContext ctx)
        {
            var req = ctx.Request;
            string path = req.Url.AbsolutePath;
            string body = new StreamReader(req.InputStream, Encoding.UTF8).ReadToEnd();
            string line = req.HttpMethod + " " + req.Url.PathAndQuery;
            lock (Requests) Requests.Add(line);
            Console.WriteLine(line);

            if (path == "/api/account/authenticate" && req.HttpMethod == "POST")
            {
                var login = JObject.Parse(body);
                string email = (string)login["email"] ?? "", password = (string)login["password"] ?? "";
                bool ok = m_accounts.TryGetValue(email, out string known) && known == password;
                var answer = ok ? new JObject { ["success"] = true, ["accessToken"] = IssueToken(email) }
                                : new JObject { ["success"] = false, ["message"] = "Invalid e-mail or password." };
                Send(ctx, 200, "application/json", answer.ToString(Formatting.None));
            }
            else if (IsPhotogallery(path))
                AnswerPhotogallery(ctx, path);
            else if (path.StartsWith("/api/services/"))
                Send(ctx, 404, "application/json", "{\"message\":\"Unknown service\"}");
            else if (path == "/register/webcreator")
                Send(ctx, 200, "text/html", Page("Register", "<form method='post'><input name='email'><input name='password' type='password'><button>Register</button></form>"));
            else if (path == "/resetting/request")
                Send(ctx, 200, "text/html", Page("Reset your password", "<form method='post'><input name='email'><button>Send</button></form>"));
            else if (path.EndsWith("/Template/Edit/67/"))
                Send(ctx, 200, "text/html", Page("Template creator" + (req.QueryString.AllKeys.Contains(null) && req.QueryString.GetValues(null).Contains("demo") ? " (demo)" : ""),
                    "<button onclick=\"app.Generate(JSON.stringify({Download_url: 'wc-tc.vendor.example/upload/download/starter.zip'}))\">Generate</button>"));
            else if (path.StartsWith("/upload/download/") && m_archives.TryGetValue(path.Substring("/upload/download/".Length), out byte[] zip))
                Send(ctx, 200, "application/zip", zip);
            else if (path == "/ok")
                Send(ctx, 200, "application/json", "{}");
            else if (path == "/crash-reports/new" && req.HttpMethod == "POST")
            {
                lock (CrashReports) CrashReports.Add(body);
                Send(ctx, 200, "application/json", "{}");
            }
            else if (path.StartsWith("/activation/") || path == "/hosting/fetch")
                Send(ctx, 403, "text/plain", "No licence: activation refused.");
            else if (path == "/")
                Send(ctx, 200, "text/html", Page("Web services", "<p>Stand-in for the vendor's web services.</p>"));
            else
                Send(ctx, 404, "text/plain", "Not found");
        }

        private static string Page(string title, string content) =>
            "<!DOCTYPE html>\n<html><head><meta charset='utf-8'><title>" + title + "</title></head><body><h1>" + title + "</h1>" + content + "</body></html>\n";

        private static void Send(HttpListenerContext ctx, int status, string type, string text) => Send(ctx, status, type + "; charset=utf-8", Encoding.UTF8.GetBytes(text));

        private static void Send(HttpListenerContext ctx, int status, string type, byte[] data)
        {
            ctx.Response.StatusCode = status;
            ctx.Response.ContentType = type;
            ctx.Response.ContentLength64 = data.Length;
            ctx.Response.OutputStream.Write(data, 0, data.Length);
            ctx.Response.Close();
        }
    }

    public static class Program
    {
        /// <summary>WebServices.exe PORT [PID]: serves until killed, or until process PID ends.</summary>
        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8765;
            using (var standIn = new StandIn(port))
            {
                Console.WriteLine("web services stand-in on " + standIn.Address);
                int parent = args.Length > 1 ? int.Parse(args[1]) : 0;
                while (true)
                {
                    Thread.Sleep(1000);
                    if (parent == 0) continue;
                    try { if (System.Diagnostics.Process.GetProcessById(parent).HasExited) break; }
                    catch (ArgumentException) { break; }
                }
            }
            return 0;
        }
    }
}
