// Stand-in for the contact-list REST service that PluginDortarix calls (the real one can't be had
// here): token, service and field lists, search, read and update of members, records kept in memory.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Newtonsoft.Json.Linq;

namespace RestStandIn
{
    public class Server : IDisposable
    {
        private readonly HttpListener listener = new HttpListener();
        private readonly JObject settings;
        private readonly HashSet<string> tokens = new HashSet<string>();
        // member id -> field name -> value, per "service/table"
        private readonly Dictionary<string, Dictionary<string, Dictionary<string, string>>> members = new Dictionary<string, Dictionary<string, Dictionary<string, string>>>();
        private readonly Thread thread;

        public Server(int port, string settingsPath)
        {
            settings = JObject.Parse(File.ReadAllText(settingsPath));
            BaseUri = "http://127.0.0.1:" + port;
            listener.Prefixes.Add(BaseUri + "/");
            listener.Start();
            thread = new Thread(Serve) { IsBackground = true };
            thread.Start();
        }

        public string BaseUri { get; private set; }

        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8089;
            string path = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "standin.json");
            using (var server = new Server(port, path))
            {
                Console.WriteLine("REST stand-in on " + server.BaseUri + "; Enter stops it");
                Console.ReadLine();
            }
            return 0;
        }

        private void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try
                {
                    context = listener.GetContext();
                }
                catch (Exception)
                {
                    return;
                }
                try
                {
                    Handle(context);
                }
                catch (Exception e)
                {
                    Reply(context, 500, new JObject { ["error"] = e.Message });
                }
            }
        }

        // Reads Content-Length bytes: Mono's listener does not end the body stream of a PATCH.
        private static string ReadBody(HttpListenerRequest request)
        {
            var bytes = new byte[Math.Max(0, request.ContentLength64)];
            int read = 0;
            while (read < bytes.Length)
            {
                int count = request.InputStream.Read(bytes, read, bytes.Length - read);
                if (count <= 0) break;
                read += count;
            }
            return Encoding.UTF8.GetString(bytes, 0, read);
        }

        private static void Reply(HttpListenerContext context, int status, JToken body)
        {
            byte[] bytes = Encoding.UTF8.GetBytes(body.ToString(Newtonsoft.Json.Formatting.None));
            context.Response.StatusCode = status;
            context.Response.ContentType = "application/json";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }

        private void Handle(HttpListenerContext context)
        {
            HttpListenerRequest request = context.Request;
            string path = request.Url.AbsolutePath.TrimEnd('/');
            string body = ReadBody(request);

            if (request.HttpMethod == "POST" && path == "/connect/token")
            {
                var form = body.Split('&').Select(p => p.Split('=')).ToDictionary(p => Uri.UnescapeDataString(p[0]), p => p.Length > 1 ? Uri.UnescapeDataString(p[1].Replace('+', ' ')) : "");
                bool known = settings["clients"].Any(c => (string)c["client_id"] == form["client_id"] && (string)c["client_secret"] == form["client_secret"]
                    && (string)c["username"] == form["username"] && (string)c["password"] == form["password"]);
                if (!known)
                {
                    Reply(context, 400, new JObject { ["error"] = "invalid_grant" });
                    return;
                }
                string token = Guid.NewGuid().ToString("N");
                lock (tokens) tokens.Add(token);
                Reply(context, 200, new JObject { ["access_token"] = token, ["token_type"] = "Bearer" });
                return;
            }

            string authorization = request.Headers["authorization"] ?? "";
            lock (tokens)
            {
                if (!authorization.StartsWith("Bearer ") || !tokens.Contains(authorization.Substring(7)))
                {
                    Reply(context, 401, new JObject { ["error"] = "unauthorized" });
                    return;
                }
            }

            Match match;
            if (request.HttpMethod == "POST" && (match = Regex.Match(path, "^/api/contactlist/([^/]+)/search$")).Success)
            {
                var results = new JArray(Services(match.Groups[1].Value).Select(s => new JObject { ["service_id"] = s["service_id"], ["name"] = s["name"] }));
                Reply(context, 200, new JObject { ["results"] = results, ["resultCount"] = results.Count });
            }
            else if (request.HttpMethod == "GET" && (match = Regex.Match(path, "^/api/contactlist/([^/]+)/service/(\\d+)/member_fieldset$")).Success)
            {
                JToken service = Services(match.Groups[1].Value).First(s => (string)s["service_id"] == match.Groups[2].Value);
                var results = new JArray(service["fields"].Select(f => new JObject
                {
                    ["key"] = f["key"], ["display_name"] = f["display_name"], ["dbname"] = f["dbname"],
                    ["access_type"] = f["access_type"], ["string_based"] = true, ["computed"] = false
                }));
                Reply(context, 200, new JObject { ["results"] = results, ["resultCount"] = results.Count, ["next"] = "" });
            }
            else if ((match = Regex.Match(path, "^/api/contactlist/[^/]+/service/([^/]+)/table/([^/]+)/member$")).Success)
            {
                string table = match.Groups[1].Value + "/" + match.Groups[2].Value;
                string memberId = request.QueryString["memberID"];
                Dictionary<string, string> member;
                lock (members)
                {
                    if (!members.ContainsKey(table)) members[table] = new Dictionary<string, Dictionary<string, string>>();
                    members[table].TryGetValue(memberId, out member);
                    if (request.HttpMethod == "PATCH")
                    {
                        if (member == null) members[table][memberId] = member = new Dictionary<string, string>();
                        foreach (JToken column in JArray.Parse(body))
                        {
                            member[(string)column["ColumnName"]] = (string)column["ColumnValue"];
                        }
                    }
                }
                if (member == null)
                {
                    Reply(context, 404, new JObject { ["error"] = "no member " + memberId });
                    return;
                }
                var data = new JObject();
                foreach (var field in member) data[field.Key] = new JObject { ["value"] = field.Value };
                Reply(context, 200, new JObject { ["memberID"] = memberId, ["data"] = data });
            }
            else if (request.HttpMethod == "POST" && path == "/api/desktop/5/search")
            {
                JObject search = JObject.Parse(body);
                string table = Regex.Replace((string)search["schematable"], "^CONTACT_LIST_TABLE_", "").Replace('_', '/');
                var found = new JArray();
                lock (members)
                {
                    Dictionary<string, Dictionary<string, string>> rows;
                    if (members.TryGetValue(table, out rows))
                    {
                        foreach (var row in rows)
                        {
                            bool all = ((JObject)search["query"]).Properties().All(q =>
                            {
                                string wanted = (string)q.Value[0]["value"];
                                string value;
                                return wanted == "" || (row.Value.TryGetValue(q.Name, out value) && value == wanted);
                            });
                            if (!all) continue;
                            var item = new JObject { ["memberID"] = row.Key };
                            foreach (string field in search["fields"]) item[field] = row.Value.ContainsKey(field) ? row.Value[field] : null;
                            found.Add(item);
                        }
                    }
                }
                Reply(context, 200, found);
            }
            else
            {
                Reply(context, 404, new JObject { ["error"] = "no route " + request.HttpMethod + " " + path });
            }
        }

        private IEnumerable<JToken> Services(string tenant)
        {
            return settings["tenants"][tenant] ?? new JArray();
        }

        public void Dispose()
        {
            listener.Stop();
            listener.Close();
        }
    }
}
