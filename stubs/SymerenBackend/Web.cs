// Stand-in for the vendor's web servers the program reaches (reached as /<host>/<path> through the program's
// VendorServer setting): files from the data folder (<data>/web/<host>/<path>, else the seed in this folder's
// web/), the licence file (always refused), the operation logs (mk2log.php, recorded), the kill switch's
// address check (kakunin.php), the remote-control scripts (sessions, queued commands, reported states) and the
// mail relay (mail_send.php, delivered into the SMTP/POP3 stand-in's store).
using System.Collections.Concurrent;
using System.Text;
using Microsoft.AspNetCore.Http;

namespace SymerenBackend;

public static class Web
{
    private static readonly ConcurrentDictionary<string, string> Sessions = new();
    private static int _counter = 1000 + Random.Shared.Next(1000);

    private static IResult Text(string s, int status = 200, string charset = "utf-8") =>
        Results.Text(s, "text/plain; charset=" + charset, Encoding.GetEncoding(charset), status);

    public static void Map(WebApplication app, string dataDir, MailStore mail)
    {
        var webDir = Path.Combine(dataDir, "web");
        var seedDir = Path.Combine(AppContext.BaseDirectory, "web");
        Directory.CreateDirectory(webDir);

        app.Map("/{host}/{**path}", async (string host, string path, HttpContext ctx) =>
        {
            path ??= "";
            var q = ctx.Request.Query;
            var hostDir = Path.Combine(webDir, host);
            switch (path.ToLowerInvariant())
            {
                // The licence file: the stand-in for the licence server always refuses.
                case "symeren/users/symerenfba.txt":
                    return Results.Text("licence refused by the stand-in", "text/plain", Encoding.UTF8, 404);

                case "mk2log.php":
                    {
                        var form = ctx.Request.HasFormContentType ? await ctx.Request.ReadFormAsync() : null;
                        var fields = q.Select(kv => kv.Key + "=" + kv.Value).Concat(form?.Select(kv => kv.Key + "=" + kv.Value) ?? Enumerable.Empty<string>());
                        Directory.CreateDirectory(hostDir);
                        lock (Sessions)
                            File.AppendAllText(Path.Combine(hostDir, "mk2log.log"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "\t" + string.Join("\t", fields) + "\n", new UTF8Encoding(false));
                        return Text("OK");
                    }

                case "kakunin.php":
                    return Text("REMOTE_ADDR\t" + ctx.Connection.RemoteIpAddress?.MapToIPv4() + "\n", 200, "shift_jis");

                case "remoteconnect.php":
                case "putremote.php":
                    {
                        if (q["cmd"] == "gettoken")
                            return Text("TOKENID\t" + Interlocked.Increment(ref _counter) + "\n", 200, "shift_jis");
                        var passwordId = q["passwordid"].ToString();
                        if (path.Equals("remoteconnect.php", StringComparison.OrdinalIgnoreCase))
                        {
                            var session = Interlocked.Increment(ref _counter).ToString();
                            Sessions[passwordId] = session;
                            return Text("SESSION\t" + session + "\n", 200, "shift_jis");
                        }
                        Record(hostDir, "status", passwordId, "orderstatus=" + q["orderstatus"]);
                        return Text("PUT OK\n");
                    }

                case "getremote.php":
                    {
                        var passwordId = q["passwordid"].ToString();
                        if (!Sessions.TryGetValue(passwordId, out var session) || session != q["sessionid"].ToString())
                            return Text("SESSION NG\n");
                        // A command queued for this user in <data>/web/<host>/remote/<passwordid>.txt is handed out once.
                        var cmdFile = Path.Combine(hostDir, "remote", passwordId + ".txt");
                        var sb = new StringBuilder("CONNECT OK\n");
                        lock (Sessions)
                            if (File.Exists(cmdFile))
                            {
                                var cmd = File.ReadAllText(cmdFile, Encoding.UTF8).Trim();
                                File.Delete(cmdFile);
                                if (cmd.Length > 0) sb.Append("REMOTE ").Append(cmd).Append('\n');
                            }
                        return Text(sb.ToString());
                    }

                case "putremotepc.php":
                    Record(hostDir, "pc", q["passwordid"], "pcstatus=" + q["pcstatus"]);
                    return Text("PUT OK\n");

                case "putcategory.php":
                    Record(hostDir, "category", q["passwordid"], "category=" + q["category"]);
                    return Text("PUT OK\n");

                case "mail_send.php":
                    {
                        var form = ctx.Request.HasFormContentType ? await ctx.Request.ReadFormAsync() : null;
                        var to = form?["to"].ToString() ?? "";
                        if (to.Length == 0) return Text("error");
                        var msg = "From: " + form["email"] + "\r\nTo: " + to + "\r\nSubject: =?utf-8?B?" +
                                  Convert.ToBase64String(Encoding.UTF8.GetBytes(form["subj"].ToString())) + "?=\r\n" +
                                  "MIME-Version: 1.0\r\nContent-Type: text/plain; charset=utf-8\r\nContent-Transfer-Encoding: base64\r\n\r\n" +
                                  Convert.ToBase64String(Encoding.UTF8.GetBytes(form["msg"].ToString()), Base64FormattingOptions.InsertLineBreaks) + "\r\n";
                        mail.Deliver(to, Encoding.ASCII.GetBytes(msg));
                        return Text("success");
                    }
            }

            // Everything else: a file of that host from the data folder, else from the seed shipped here.
            foreach (var root in new[] { hostDir, Path.Combine(seedDir, host) })
            {
                var file = Resolve(root, path);
                if (file != null)
                    return Results.File(file, ContentType(file));
            }
            return Results.NotFound();
        });
    }

    private static void Record(string hostDir, string kind, string passwordId, string value)
    {
        var dir = Path.Combine(hostDir, "remote");
        Directory.CreateDirectory(dir);
        lock (Sessions)
            File.AppendAllText(Path.Combine(dir, kind + ".log"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "\t" + passwordId + "\t" + value + "\n", new UTF8Encoding(false));
    }

    private static string Resolve(string root, string path)
    {
        var full = Path.GetFullPath(Path.Combine(root, path));
        if (!full.StartsWith(Path.GetFullPath(root), StringComparison.Ordinal)) return null;
        if (File.Exists(full)) return full;
        if (Directory.Exists(full))
            return Directory.GetFiles(full, "index.*").OrderBy(f => f, StringComparer.Ordinal).FirstOrDefault();
        return null;
    }

    private static string ContentType(string file) => Path.GetExtension(file).ToLowerInvariant() switch
    {
        ".xml" => "application/rss+xml; charset=utf-8",
        ".html" or ".htm" => "text/html; charset=utf-8",
        ".zip" => "application/zip",
        _ => "text/plain",
    };
}
