// Stand-in for the REST services that the eScript plug-ins call (the real ones can't be had here),
// on 127.0.0.1: PluginDortarix's contact lists, PluginICR's accounts and contacts, PluginNIXXIS's
// table descriptions and records. Records are kept in memory, seeded from standin.json.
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

            string api = path == "/connect/token" ? "dortarix" : path == "/services/oauth2/token" ? "icr" : path == "/api/auth/token" ? "nixxis" : null;
            if (request.HttpMethod == "POST" && api != null)
            {
                var form = body.Split('&').Select(p => p.Split('=')).ToDictionary(p => Uri.UnescapeDataString(p[0]), p => p.Length > 1 ? Uri.UnescapeDataString(p[1].Replace('+', ' ')) : "");
                JToken users = settings[api][api == "dortarix" ? "clients" : "users"];
                bool known = users.Any(c => c.Children<JProperty>().All(field => form.ContainsKey(field.Name) && form[field.Name] == (string)field.Value));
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
            if (path.StartsWith("/services/data/v28.0/"))
            {
                HandleIcr(context, request.HttpMethod, path.Substring("/services/data/v28.0/".Length), body);
                return;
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
            else if (request.HttpMethod == "GET" && path == "/api/describe/tables")
            {
                Reply(context, 200, settings["nixxis"]["tables"]);
            }
            else if (request.HttpMethod == "GET" && (match = Regex.Match(path, "^/api/describe/tables/([^/]+)$")).Success)
            {
                Reply(context, 200, settings["nixxis"]["columns"][match.Groups[1].Value] ?? new JArray());
            }
            else if (request.HttpMethod == "GET" && (match = Regex.Match(path, "^/api/([^/]+)/([^/]+)$")).Success)
            {
                JToken record = settings["nixxis"]["records"][match.Groups[1].Value]?[match.Groups[2].Value];
                Reply(context, record == null ? 404 : 200, record ?? new JObject { ["error"] = "no record" });
            }
            else
            {
                Reply(context, 404, new JObject { ["error"] = "no route " + request.HttpMethod + " " + path });
            }
        }

        private int nextId;

        // PluginICR: accounts and contacts under sobjects, a query of "select F = 'v' and G != null from".
        private void HandleIcr(HttpListenerContext context, string method, string path, string body)
        {
            var records = (JObject)settings["icr"]["records"];
            lock (records)
            {
                Match match;
                if (method == "GET" && path == "sobjects/account/describe")
                {
                    Reply(context, 200, new JObject { ["fields"] = settings["icr"]["accountFields"] });
                }
                else if (method == "GET" && (match = Regex.Match(path, "^sobjects/account/([^/]+)$")).Success)
                {
                    var account = (JObject)records["account"][match.Groups[1].Value];
                    if (account == null)
                    {
                        Reply(context, 404, new JObject { ["error"] = "no account" });
                        return;
                    }
                    JToken contact = ((JObject)records["contact"]).Properties().Select(p => p.Value).FirstOrDefault(c => (string)c["AccountId"] == match.Groups[1].Value);
                    Reply(context, 200, new JObject
                    {
                        ["attributes"] = new JObject { ["type"] = "Account", ["url"] = "/services/data/v28.0/sobjects/account/" + match.Groups[1].Value },
                        ["Account_Info__c"] = new JObject(new JProperty("Id", match.Groups[1].Value), account.Properties()),
                        ["Contact_Info__c"] = contact
                    });
                }
                else if (method == "POST" && path == "query")
                {
                    JObject query = JObject.Parse(body);
                    string conditions = Regex.Match((string)query["queryString"], "^select (.*) from $").Groups[1].Value;
                    string[] fields = ((string)query["fields"]).Split(new[] { ", " }, StringSplitOptions.RemoveEmptyEntries);
                    var found = new JArray();
                    foreach (JProperty row in ((JObject)records[((string)query["params"]).ToLower()] ?? new JObject()).Properties())
                    {
                        bool all = Regex.Split(conditions, " and ").All(condition =>
                        {
                            Match test = Regex.Match(condition, "^(\\w+) (= '(.*)'|!= null)$");
                            string value = (string)row.Value[test.Groups[1].Value];
                            return test.Groups[3].Success ? value == Regex.Replace(test.Groups[3].Value, "\\\\(.)", "$1") : value != null;
                        });
                        if (all) found.Add(new JObject(new JProperty("Id", row.Name), fields.Select(f => new JProperty(f, row.Value[f]))));
                    }
                    Reply(context, 200, new JObject { ["totalSize"] = found.Count, ["done"] = true, ["records"] = found });
                }
                else if (method == "POST" && (match = Regex.Match(path, "^sobjects(?:/([^/]*))?$")).Success)
                {
                    JObject values = JObject.Parse(body);
                    string type = match.Groups[1].Value.ToLower();
                    if (type == "")
                    {
                        // an update: an account by its Id, or a contact by its Last_Name
                        string id = (string)values["Id"];
                        type = id != null ? "account" : "contact";
                        id = id ?? ((JObject)records["contact"]).Properties().Where(p => (string)p.Value["Last_Name"] == (string)values["Last_Name"]).Select(p => p.Name).FirstOrDefault();
                        var record = id == null ? null : (JObject)records[type][id];
                        if (record == null)
                        {
                            Reply(context, 404, new JObject { ["error"] = "no " + type });
                            return;
                        }
                        foreach (JProperty value in values.Properties().Where(p => p.Name != "Id")) record[value.Name] = value.Value;
                        Reply(context, 200, new JObject(new JProperty("Id", id), record.Properties()));
                        return;
                    }
                    if (records[type] == null) records[type] = new JObject();
                    string newId = type.Substring(0, 3) + (++nextId).ToString("000");
                    records[type][newId] = values;
                    Reply(context, 200, new JObject { ["id"] = newId, ["success"] = true });
                }
                else
                {
                    Reply(context, 404, new JObject { ["error"] = "no route " + method + " " + path });
                }
            }
        }

        private IEnumerable<JToken> Services(string tenant)
        {
            return settings["dortarix"]["tenants"][tenant] ?? new JArray();
        }

        public void Dispose()
        {
            listener.Stop();
            listener.Close();
        }
    }
}
