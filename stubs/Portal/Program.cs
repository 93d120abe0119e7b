// Stand-in for the portal's sign-in (generateToken) and sharing endpoints (content, folders, groups, tags, sharing) on 127.0.0.1.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Web;
using Newtonsoft.Json.Linq;

namespace PortalStandIn
{
    class Item
    {
        public string Id, Owner, Folder, Name, Title, Type, TypeKeywords, Description, Credits, Extent, File;
        public List<string> Tags = new List<string>();
        public bool Everyone;
        public List<string> Groups = new List<string>();
    }

    class PortalError : Exception
    {
        public readonly int Code;
        public PortalError(int code, string message) : base(message) { Code = code; }
    }

    public static class Program
    {
        /// <summary>
        /// All tokens, folders, groups and items live only in these in-memory dictionaries, so
        /// everything a client created is gone when the process stops, unlike a real portal, which
        /// keeps its content.
        /// </summary>
        static readonly Dictionary<string, string> s_tokens = new Dictionary<string, string>();
        static readonly Dictionary<string, JObject> s_folders = new Dictionary<string, JObject>();
        static readonly Dictionary<string, JObject> s_groups = new Dictionary<string, JObject>();
        static readonly Dictionary<string, Item> s_items = new Dictionary<string, Item>();
        static string s_data;

        // Usage: Portal.exe [port] [folder for uploaded files]
        public static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8580;
            s_data = args.Length > 1 ? args[1] : Path.Combine(Path.GetTempPath(), "portal-" + port);
            Directory.CreateDirectory(s_data);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/sharing/");
            listener.Start();
            Console.WriteLine("Portal stand-in: http://127.0.0.1:" + port + "/sharing (files in " + s_data + ")");
            while (true)
            {
                var context = listener.GetContext();
                JObject result;
                try { result = Handle(context.Request); }
                catch (PortalError e) { result = new JObject { ["error"] = new JObject { ["code"] = e.Code, ["message"] = e.Message } }; }
                catch (Exception e) { result = new JObject { ["error"] = new JObject { ["code"] = 500, ["message"] = e.Message } }; }
                Console.WriteLine(context.Request.HttpMethod + " " + context.Request.Url.AbsolutePath + " -> " + result.ToString(Newtonsoft.Json.Formatting.None));
                byte[] body = Encoding.UTF8.GetBytes(result.ToString());
                context.Response.ContentType = "application/json";
                context.Response.OutputStream.Write(body, 0, body.Length);
                context.Response.Close();
            }
        }

        static JObject Handle(HttpListenerRequest request)
        {
            byte[] file = null;
            string fileName = null;
            var p = new NameValueCollection(request.QueryString);
            using (var ms = new MemoryStream())
            {
                request.InputStream.CopyTo(ms);
                string type = request.ContentType ?? "";
                if (type.StartsWith("multipart/form-data"))
                    foreach (var part in Multipart(ms.ToArray(), type.Substring(type.IndexOf("boundary=") + 9).Trim('"')))
                    {
                        if (part.Item2 != null) { file = part.Item3; fileName = part.Item2; }
                        else p[part.Item1] = Encoding.UTF8.GetString(part.Item3);
                    }
                else p.Add(HttpUtility.ParseQueryString(Encoding.UTF8.GetString(ms.ToArray())));
            }
            var path = request.Url.AbsolutePath.Substring("/sharing/".Length).Trim('/').Split('/').Select(Uri.UnescapeDataString).ToList();
            if (path.Count > 0 && path[0] == "rest") path.RemoveAt(0);
            string route = path.Count > 0 ? path[0] : "";

            if (route == "generateToken")
            {
                // Plain token issuing: any user name with a password gets a token of its own.
                if (string.IsNullOrEmpty(p["username"]) || string.IsNullOrEmpty(p["password"])) throw new PortalError(400, "Unable to generate token.");
                string token = Guid.NewGuid().ToString("N");
                s_tokens[token] = p["username"];
                return new JObject { ["token"] = token, ["expires"] = DateTimeOffset.UtcNow.AddMinutes(int.Parse(p["expiration"] ?? "60")).ToUnixTimeMilliseconds(), ["ssl"] = false };
            }
            string user;
            // A token stays valid for the life of the process: the expires time handed out by
            // generateToken is never checked, whereas a real portal answers 498 once a token has
            // expired.
            if (p["token"] == null || !s_tokens.TryGetValue(p["token"], out user)) throw new PortalError(498, "Invalid token.");

            if (route == "community" && path.Count == 2 && path[1] == "createGroup")
            {
                if (string.IsNullOrEmpty(p["title"])) throw new PortalError(400, "A group needs a title.");
                var group = new JObject { ["id"] = NewId(), ["title"] = p["title"], ["description"] = p["description"] ?? "", ["owner"] = user, ["members"] = new JArray(user) };
                s_groups[(string)group["id"]] = group;
                return new JObject { ["success"] = true, ["group"] = Public(group) };
            }
            if (route == "community" && path.Count >= 3 && path[1] == "users")
            {
                Own(user, path[2]);
                if (path.Count == 3)
                    return new JObject { ["username"] = user, ["groups"] = new JArray(MemberOf(user).Select(Public)) };
                if (path.Count == 4 && path[3] == "tags")
                    return new JObject { ["tags"] = new JArray(ItemsOf(user).SelectMany(i => i.Tags).GroupBy(t => t)
                        .Select(g => new JObject { ["tag"] = g.Key, ["count"] = g.Count() })) };
            }
            if (route == "content" && path.Count == 3 && path[1] == "items")
                return ItemJson(Visible(user, path[2]));
            if (route == "content" && path.Count >= 3 && path[1] == "users")
            {
                Own(user, path[2]);
                var rest = path.Skip(3).ToList();
                string folder = "";
                if (rest.Count > 0 && s_folders.ContainsKey(rest[0]))
                {
                    folder = rest[0];
                    Own(user, (string)s_folders[folder]["username"]);
                    rest.RemoveAt(0);
                }
                if (rest.Count == 0)
                    return new JObject
                    {
                        ["username"] = user,
                        ["currentFolder"] = folder == "" ? null : s_folders[folder],
                        ["folders"] = folder == "" ? new JArray(s_folders.Values.Where(f => (string)f["username"] == user)) : null,
                        ["items"] = new JArray(ItemsOf(user).Where(i => i.Folder == folder).Select(ItemJson))
                    };
                if (rest.Count == 1 && rest[0] == "createFolder" && folder == "")
                {
                    string title = p["title"];
                    if (string.IsNullOrEmpty(title) || s_folders.Values.Any(f => (string)f["username"] == user && string.Equals((string)f["title"], title, StringComparison.OrdinalIgnoreCase)))
                        throw new PortalError(400, "Folder title '" + title + "' not available.");
                    var f0 = new JObject { ["username"] = user, ["id"] = NewId(), ["title"] = title };
                    s_folders[(string)f0["id"]] = f0;
                    return new JObject { ["success"] = true, ["folder"] = f0 };
                }
                if (rest.Count == 1 && rest[0] == "addItem")
                    return AddItem(user, folder, p, file, fileName);
                if (rest.Count >= 2 && rest[0] == "items")
                {
                    var item = Visible(user, rest[1]);
                    Own(user, item.Owner);
                    if (rest.Count == 2)
                        return new JObject { ["item"] = ItemJson(item), ["sharing"] = Sharing(item) };
                    if (rest.Count == 3 && rest[2] == "share")
                    {
                        var refused = new JArray();
                        foreach (string g in (p["groups"] ?? "").Split(',').Select(g => g.Trim()).Where(g => g != ""))
                            if (s_groups.ContainsKey(g) && MemberOf(user).Contains(s_groups[g])) { if (!item.Groups.Contains(g)) item.Groups.Add(g); }
                            else refused.Add(g);
                        // Only everyone and groups are read; an org flag is ignored, so an item is
                        // private, shared with groups or public but never shared with the
                        // organization as it can be on a real portal.
                        if (p["everyone"] != null) item.Everyone = p["everyone"] == "true";
                        return new JObject { ["notSharedWith"] = refused, ["itemId"] = item.Id };
                    }
                }
            }
            throw new PortalError(400, "Unknown request: " + request.Url.AbsolutePath);
        }

        // An item's name is unique in its owner's content; a second add of it is refused unless overwrite is true.
        static JObject AddItem(string user, string folder, NameValueCollection p, byte[] file, string fileName)
        {
            string name = p["name"] ?? fileName;
            if (string.IsNullOrEmpty(name)) throw new PortalError(400, "An item needs a name or a file.");
            var item = ItemsOf(user).FirstOrDefault(i => string.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase));
            if (item != null && p["overwrite"] != "true") throw new PortalError(409, "Item '" + name + "' already exists.");
            if (item == null) { item = new Item { Id = NewId(), Owner = user }; s_items[item.Id] = item; }
            item.Folder = folder;
            item.Name = name;
            item.Title = p["title"] ?? name;
            item.Type = p["type"];
            item.TypeKeywords = p["typeKeywords"];
            item.Description = p["description"];
            item.Credits = p["accessinformation"];
            item.Extent = p["extent"];
            item.Tags = (p["tags"] ?? "").Split(',').Select(t => t.Trim()).Where(t => t != "").ToList();
            if (file != null)
            {
                item.File = Path.Combine(s_data, item.Id, Path.GetFileName(fileName));
                Directory.CreateDirectory(Path.GetDirectoryName(item.File));
                File.WriteAllBytes(item.File, file);
            }
            return new JObject { ["success"] = true, ["id"] = item.Id, ["folder"] = folder };
        }

        static string NewId() { return Guid.NewGuid().ToString("N"); }

        static void Own(string user, string owner)
        {
            if (user != owner) throw new PortalError(403, "You do not have permissions to access this resource or perform this operation.");
        }

        static IEnumerable<Item> ItemsOf(string user) { return s_items.Values.Where(i => i.Owner == user); }

        static IEnumerable<JObject> MemberOf(string user) { return s_groups.Values.Where(g => g["members"].Values<string>().Contains(user)); }

        static JObject Public(JObject group) { return new JObject { ["id"] = group["id"], ["title"] = group["title"], ["description"] = group["description"], ["owner"] = group["owner"] }; }

        // The owner sees an item, and so does everyone when it is public, and a member of a group it is shared to.
        static Item Visible(string user, string id)
        {
            Item item;
            if (!s_items.TryGetValue(id, out item)) throw new PortalError(400, "Item does not exist or is inaccessible.");
            if (item.Owner != user && !item.Everyone && !item.Groups.Any(g => MemberOf(user).Contains(s_groups[g])))
                throw new PortalError(403, "You do not have permissions to access this resource or perform this operation.");
            return item;
        }

        static JObject Sharing(Item item)
        {
            return new JObject { ["access"] = item.Everyone ? "public" : item.Groups.Count > 0 ? "shared" : "private", ["groups"] = new JArray(item.Groups) };
        }

        static JObject ItemJson(Item item)
        {
            // The url field is always null because AddItem never reads a url parameter, while a
            // real portal keeps the url given for service and web items.
            return new JObject
            {
                ["id"] = item.Id, ["item"] = item.Name, ["name"] = item.Name, ["owner"] = item.Owner, ["ownerFolder"] = item.Folder == "" ? null : item.Folder,
                ["title"] = item.Title, ["type"] = item.Type, ["typeKeywords"] = new JArray((item.TypeKeywords ?? "").Split(',').Select(k => k.Trim()).Where(k => k != "")),
                ["description"] = item.Description, ["tags"] = new JArray(item.Tags), ["accessInformation"] = item.Credits, ["extent"] = item.Extent,
                ["url"] = null, ["size"] = item.File == null ? 0 : new FileInfo(item.File).Length, ["access"] = Sharing(item)["access"]
            };
        }

        // The parts of a multipart/form-data body: field name, file name (null for a plain field), bytes.
        static IEnumerable<Tuple<string, string, byte[]>> Multipart(byte[] body, string boundary)
        {
            byte[] mark = Encoding.ASCII.GetBytes("--" + boundary);
            int at = IndexOf(body, mark, 0);
            while (at >= 0)
            {
                int start = at + mark.Length;
                if (start + 2 <= body.Length && body[start] == '-' && body[start + 1] == '-') yield break;
                int headerEnd = IndexOf(body, Encoding.ASCII.GetBytes("\r\n\r\n"), start);
                int next = IndexOf(body, mark, headerEnd);
                if (headerEnd < 0 || next < 0) yield break;
                string headers = Encoding.UTF8.GetString(body, start, headerEnd - start);
                var data = new byte[next - 2 - (headerEnd + 4)];
                Array.Copy(body, headerEnd + 4, data, 0, data.Length);
                yield return Tuple.Create(Attribute(headers, "name"), Attribute(headers, "filename"), data);
                at = next;
            }
        }

        static string Attribute(string headers, string key)
        {
            int i = headers.IndexOf(" " + key + "=\"");
            if (i < 0) i = headers.IndexOf(";" + key + "=\"");
            if (i < 0) return null;
            i += key.Length + 3;
            return headers.Substring(i, headers.IndexOf('"', i) - i);
        }

        static int IndexOf(byte[] data, byte[] what, int from)
        {
            for (int i = from; i <= data.Length - what.Length; i++)
            {
                int j = 0;
                while (j < what.Length && data[i + j] == what[j]) j++;
                if (j == what.Length) return i;
            }
            return -1;
        }
    }
}
