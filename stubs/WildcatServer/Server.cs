// Stand-in for the file-sharing web service that part 011 (Elnerex.Wildcat.RestClient) talks to; the real service
// can't be had. An HttpListener on 127.0.0.1 keeps users, one account, contacts and records in memory and answers
// each request of the client with the JSON shapes that the client's data classes read.
// - POST authenticate {"user","password"} opens a session (cookie JSESSIONID); every other request needs a live one.
// - An account's root folder has the account's id; the account a1 also has the folder "archive".
// - Errors come back as {"statusCode":N,"message":"..."}: 401/10001 wrong user or password, 401/4001 unknown or
//   expired session, 404/20004 unknown id, 400/400 a request it does not know.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Web.Script.Serialization;

namespace WildcatServer
{
    public class Server
    {
        public const int WrongPassword = 10001, InvalidSession = 4001, UnknownId = 20004, BadRequest = 400;
        public const int MapLimit = 100;
        static readonly string[] RequestWords = { "search", "delete", "undelete", "destroy" };

        readonly object _lock = new object();
        readonly JavaScriptSerializer _json = new JavaScriptSerializer();
        readonly Dictionary<string, string> _sessions = new Dictionary<string, string>(); // session id -> user id
        readonly Dictionary<string, string> _passwords = new Dictionary<string, string>(); // user id -> password
        readonly Dictionary<string, string> _roles = new Dictionary<string, string>(); // user id -> role in a1
        readonly Dictionary<string, string> _folders = new Dictionary<string, string> { { "a1", "/" }, { "archive", "/Archive" } };
        readonly List<Dictionary<string, object>> _users = new List<Dictionary<string, object>>();
        readonly List<Dictionary<string, object>> _contacts = new List<Dictionary<string, object>>();
        readonly List<Dictionary<string, object>> _records = new List<Dictionary<string, object>>();
        readonly Dictionary<string, object> _account = new Dictionary<string, object>
        {
            { "accountRefId", "a1" }, { "accountName", "Team" }, { "description", "Team maps" },
            { "accountType", "business" }, { "ownerEmail", "ann@example.com" },
        };
        HttpListener _listener;
        int _nextId = 4;

        public Server()
        {
            AddUser("u1", "Ann", "Lee", "ann@example.com", "account_administration");
            AddUser("u2", "Bob", "Kim", "bob@example.com", "read_write");
            AddContact("c1", "Carol", "Diaz", "carol@example.com");
            AddContact("c2", "Dan", "Ng", "dan@example.com");
            _records.Add(NewRecord("f1", "Project plan.mmap", "a1", "u1"));
            _records.Add(NewRecord("f2", "Budget plan.mmap", "a1", "u2"));
            _records.Add(NewRecord("f3", "Notes.mmap", "a1", "u1"));
            _records[0]["checkedOut"] = true;
            _records[0]["checkedOutBy"] = "u1";
            _records[0]["checkedOutDate"] = Now();
        }

        // Where each request is written, if set.
        public TextWriter Log { get; set; }

        public string Url { get; private set; }

        public void Start(int port)
        {
            Url = "http://127.0.0.1:" + port + "/";
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add(Url);
            listener.Start();
            _listener = listener;
            new Thread(() => Serve(listener)) { IsBackground = true }.Start();
        }

        public void Stop()
        {
            if (_listener != null)
                _listener.Close();
            _listener = null;
        }

        // Ends every session, as the service does when they time out.
        public void ExpireSessions()
        {
            lock (_lock)
                _sessions.Clear();
        }

        void Serve(HttpListener listener)
        {
            while (true)
            {
                HttpListenerContext context;
                try
                {
                    context = listener.GetContext();
                }
                catch (Exception)
                {
                    return; // stopped
                }
                try
                {
                    Handle(context);
                }
                catch (Exception e)
                {
                    if (Log != null)
                        Log.WriteLine(e);
                }
            }
        }

        void Handle(HttpListenerContext context)
        {
            HttpListenerRequest request = context.Request;
            string body;
            using (StreamReader reader = new StreamReader(request.InputStream, Encoding.UTF8))
                body = reader.ReadToEnd();
            string[] path = request.Url.AbsolutePath.Trim('/').Split('/').Select(Uri.UnescapeDataString).ToArray();
            Cookie cookie = request.Cookies["JSESSIONID"];

            Reply reply;
            lock (_lock)
            {
                try
                {
                    reply = Answer(request.HttpMethod, path, request.QueryString, body, cookie == null ? null : cookie.Value);
                }
                catch (Exception e) // a body without the fields the request needs
                {
                    reply = Error(400, BadRequest, "bad request: " + e.Message);
                }
            }
            if (Log != null)
                Log.WriteLine(request.HttpMethod + " " + request.Url.PathAndQuery + " -> " + reply.Status);

            HttpListenerResponse response = context.Response;
            response.StatusCode = reply.Status;
            response.ContentType = reply.ContentType;
            if (reply.Session != null)
                response.AppendHeader("Set-Cookie", "JSESSIONID=" + reply.Session + "; Path=/");
            byte[] bytes = Encoding.UTF8.GetBytes(reply.Body);
            response.ContentLength64 = bytes.Length;
            response.OutputStream.Write(bytes, 0, bytes.Length);
            response.Close();
        }

        Reply Answer(string method, string[] path, System.Collections.Specialized.NameValueCollection query, string body, string session)
        {
            // The second part of a path is an id, but for the words that name a request.
            string[] pattern = (string[])path.Clone();
            if (pattern.Length > 1 && !RequestWords.Contains(pattern[1]))
                pattern[1] = "{id}";
            string route = method + " " + string.Join("/", pattern);
            if (route == "POST authenticate")
                return Authenticate(body);

            string userId;
            if (session == null || !_sessions.TryGetValue(session, out userId))
                return Error(401, InvalidSession, "the session is unknown or expired");

            switch (route)
            {
                case "DELETE authenticate":
                    _sessions.Remove(session);
                    return Json("");
                case "GET users/{id}":
                    return Find(_users, "userRefId", path[1], Json);
                case "GET accounts/{id}":
                    return path[1] != "a1" ? Unknown(path[1]) : Json(Account(userId));
                case "GET accounts/{id}/users":
                    if (path[1] != "a1")
                        return Unknown(path[1]);
                    return Json(_users.Where(u => string.IsNullOrEmpty(query["role"]) || _roles[(string)u["userRefId"]] == query["role"]).Select(AccountUser).ToList());
                case "GET accounts/{id}/maplimitreached":
                    if (path[1] != "a1")
                        return Unknown(path[1]);
                    return new Reply(200, (_records.Count(r => (string)r["accountRefId"] == path[1]) >= MapLimit) ? "true" : "false", "text/plain");
                case "GET contacts":
                    return Json(_contacts);
                case "GET records":
                    if (!_folders.ContainsKey(query["parentId"] ?? ""))
                        return Unknown(query["parentId"]);
                    return Json(_records.Where(r => (string)r["parentId"] == query["parentId"] && (!(bool)r["softDeleted"] || query["showDeleted"] == "true")).ToList());
                case "GET records/search":
                    string text = query["query"] ?? "";
                    return Json(_records.Where(r => (string)r["accountRefId"] == query["accountRefId"] && !(bool)r["softDeleted"]
                        && ((string)r["name"]).IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0).ToList());
                case "PUT records":
                    return MoveOrCopy((Dictionary<string, object>)_json.DeserializeObject(body), userId);
                case "PUT records/delete":
                case "PUT records/undelete":
                case "PUT records/destroy":
                    return ChangeMany(path[1], (object[])_json.DeserializeObject(body));
                case "GET records/{id}":
                    return Find(_records, "id", path[1], Json);
                case "PUT records/{id}":
                    string name = (string)((Dictionary<string, object>)_json.DeserializeObject(body))["name"];
                    return Find(_records, "id", path[1], r => Json(Modify(r, userId, "name", name)));
                case "DELETE records/{id}":
                    return Find(_records, "id", path[1], r => { r["softDeleted"] = true; return Json(""); });
                case "PUT records/{id}/checkout": // check in
                    bool createVersion = (string)((Dictionary<string, object>)_json.DeserializeObject(body))["createVersion"] == "true";
                    return Find(_records, "id", path[1], r => Json(CheckIn(createVersion ? Modify(r, userId, "name", r["name"]) : r)));
                case "DELETE records/{id}/checkout": // undo check-out
                    return Find(_records, "id", path[1], r => Json(CheckIn(r)));
                default:
                    return Error(400, BadRequest, "unknown request " + route);
            }
        }

        Reply Authenticate(string body)
        {
            Dictionary<string, object> login = (Dictionary<string, object>)_json.DeserializeObject(body);
            Dictionary<string, object> user = _users.FirstOrDefault(u => (string)u["emailAddress"] == (string)login["user"]);
            if (user == null || _passwords[(string)user["userRefId"]] != (string)login["password"])
                return Error(401, WrongPassword, "wrong user or password");

            string session = Guid.NewGuid().ToString("N");
            _sessions[session] = (string)user["userRefId"];
            Dictionary<string, object> result = new Dictionary<string, object>(user);
            result["mjSessionId"] = session;
            result["accounts"] = new[] { Account((string)user["userRefId"]) };
            Reply reply = Json(result);
            reply.Session = session;
            return reply;
        }

        Reply MoveOrCopy(Dictionary<string, object> data, string userId)
        {
            string operation = (string)data["operation"], folder = (string)data["parentId"];
            object[] ids = (object[])data["ids"];
            object[] names = data.ContainsKey("newFileNames") ? (object[])data["newFileNames"] : new object[0];
            if (operation != "move" && operation != "copy")
                return Error(400, BadRequest, "unknown operation " + operation);
            if (!_folders.ContainsKey(folder ?? ""))
                return Unknown(folder);
            string missing = ids.Cast<string>().FirstOrDefault(id => !_records.Any(r => (string)r["id"] == id));
            if (missing != null)
                return Unknown(missing);

            List<Dictionary<string, object>> result = new List<Dictionary<string, object>>();
            for (int i = 0; i < ids.Length; i++)
            {
                Dictionary<string, object> record = _records.First(r => (string)r["id"] == (string)ids[i]);
                string name = i < names.Length && !string.IsNullOrEmpty((string)names[i]) ? (string)names[i] : (string)record["name"];
                if (operation == "copy")
                {
                    record = NewRecord("f" + _nextId++, name, folder, userId);
                    _records.Add(record);
                }
                record["parentId"] = folder;
                record["parentPath"] = _folders[folder];
                result.Add(Modify(record, userId, "name", name));
            }
            return Json(result);
        }

        Reply ChangeMany(string operation, object[] ids)
        {
            List<string> successful = new List<string>(), failed = new List<string>();
            foreach (string id in ids)
            {
                Dictionary<string, object> record = _records.FirstOrDefault(r => (string)r["id"] == id);
                bool deleted = record != null && (bool)record["softDeleted"];
                if (record == null || operation == "delete" && deleted || operation == "undelete" && !deleted)
                {
                    failed.Add(id);
                    continue;
                }
                if (operation == "destroy")
                    _records.Remove(record);
                else
                    record["softDeleted"] = operation == "delete";
                successful.Add(id);
            }
            return Json(new Dictionary<string, object> { { "successfulItems", successful }, { "failedItems", failed } });
        }

        static Dictionary<string, object> CheckIn(Dictionary<string, object> record)
        {
            record["checkedOut"] = false;
            record["checkedOutBy"] = null;
            record["checkedOutDate"] = null;
            return record;
        }

        static Dictionary<string, object> Modify(Dictionary<string, object> record, string userId, string key, object value)
        {
            record[key] = value;
            record["modifiedDate"] = Now();
            record["modifiedBy"] = userId;
            return record;
        }

        Dictionary<string, object> Account(string userId)
        {
            return new Dictionary<string, object>(_account) { { "role", _roles[userId] } };
        }

        Dictionary<string, object> AccountUser(Dictionary<string, object> user)
        {
            return new Dictionary<string, object>(user)
            {
                { "invitationStatus", "accepted" }, { "accountRole", _roles[(string)user["userRefId"]] },
                { "accountUserStatus", "active" }, { "userType", "human" },
            };
        }

        Dictionary<string, object> NewRecord(string id, string name, string folder, string userId)
        {
            long now = Now();
            return new Dictionary<string, object>
            {
                { "id", id }, { "parentId", folder }, { "accountRefId", "a1" }, { "parentPath", _folders[folder] },
                { "name", name }, { "createdDate", now }, { "modifiedDate", now }, { "createdBy", userId }, { "modifiedBy", userId },
                { "permissions", new[] { "read", "write" } }, { "veto", new string[0] }, { "softDeleted", false },
                { "contentUrl", "records/" + id + "/content" }, { "checkedOut", false }, { "checkedOutBy", null }, { "checkedOutDate", null },
            };
        }

        void AddUser(string id, string first, string last, string email, string role)
        {
            _users.Add(new Dictionary<string, object>
            {
                { "userRefId", id }, { "displayName", first + " " + last }, { "firstName", first }, { "lastName", last },
                { "emailAddress", email }, { "userStatus", "active" },
            });
            _passwords[id] = "secret";
            _roles[id] = role;
        }

        void AddContact(string id, string first, string last, string email)
        {
            _contacts.Add(new Dictionary<string, object>
            {
                { "contactRefId", id }, { "firstName", first }, { "lastName", last }, { "primaryEmailAddress", email },
            });
        }

        static long Now()
        {
            return (long)(DateTime.UtcNow - new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalMilliseconds;
        }

        Reply Find(List<Dictionary<string, object>> items, string key, string id, Func<Dictionary<string, object>, Reply> answer)
        {
            Dictionary<string, object> item = items.FirstOrDefault(i => (string)i[key] == id);
            return item == null ? Unknown(id) : answer(item);
        }

        Reply Json(object value)
        {
            return new Reply(200, value as string ?? _json.Serialize(value), "application/json; charset=utf-8");
        }

        Reply Unknown(string id)
        {
            return Error(404, UnknownId, "no such id: " + id);
        }

        Reply Error(int status, int code, string message)
        {
            return new Reply(status, _json.Serialize(new Dictionary<string, object> { { "statusCode", code }, { "message", message } }), "application/json; charset=utf-8");
        }

        class Reply
        {
            public Reply(int status, string body, string contentType)
            {
                Status = status;
                Body = body;
                ContentType = contentType;
            }

            public int Status;
            public string Body;
            public string ContentType;
            public string Session;
        }
    }
}
