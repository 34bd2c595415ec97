// Stand-in for the filter's web servers (the cydeTo site, the dictionary host and any other host
// the code names). It listens on 127.0.0.1 and answers proxy-style requests
// ("GET http://host/path?query HTTP/1.1"), so every host is served here from the data folder.
// It stands in for the filter's blocking too: a request that is neither one of the server's own
// pages nor a file of the data folder gets the block page, which links Addsite.aspx?URL=<the URL>.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Web;

static class StandInServer
{
    static string dataDir;

    static int Main(string[] args)
    {
        int port = args.Length > 0 ? int.Parse(args[0]) : 8099;
        dataDir = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data");
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine("stand-in server on 127.0.0.1:" + port + ", data " + dataDir);
        while (true)
        {
            var client = listener.AcceptTcpClient();
            ThreadPool.QueueUserWorkItem(_ => Serve(client));
        }
    }

    static void Serve(TcpClient client)
    {
        using (client)
        using (var stream = client.GetStream())
        {
            try
            {
                var reader = new StreamReader(stream, Encoding.ASCII);
                string requestLine = reader.ReadLine();
                string host = null, line;
                while (!string.IsNullOrEmpty(line = reader.ReadLine()))
                    if (line.StartsWith("Host:", StringComparison.OrdinalIgnoreCase))
                        host = line.Substring(5).Trim();
                string target = requestLine.Split(' ')[1];
                Uri uri = target.StartsWith("/") ? new Uri("http://" + (host ?? "localhost") + target) : new Uri(target);
                byte[] body = Answer(uri);
                Console.WriteLine(uri);
                string head = "HTTP/1.0 200 OK\r\nContent-Type: text/html; charset=utf-8\r\nContent-Length: " + body.Length + "\r\nConnection: close\r\n\r\n";
                byte[] h = Encoding.ASCII.GetBytes(head);
                stream.Write(h, 0, h.Length);
                stream.Write(body, 0, body.Length);
            }
            catch (Exception e)
            {
                Console.WriteLine("error: " + e.Message);
            }
        }
    }

    static byte[] Text(string s) { return Encoding.UTF8.GetBytes(s); }

    static byte[] Answer(Uri uri)
    {
        var query = HttpUtility.ParseQueryString(uri.Query);
        string page = uri.AbsolutePath.TrimStart('/');
        switch (page.ToLowerInvariant())
        {
            case "init.aspx":
                return Text("InitComm");
            case "updatetime.aspx":
                return Text("OK");
            case "getinfo.aspx":
                if (query["InfoType"] == "2")
                    return Text("(" + string.Join("|", ReadLines("words.txt")) + ")");
                break;
            case "login.aspx":
                return Text(Login(query["UserName"], query["Password"]));
            case "getallowedsites.aspx":
                string list = Path.Combine(dataDir, "sites", (query["UserID"] ?? "").Trim() + ".txt");
                if (File.Exists(list))
                    return Text(string.Join("<@>", File.ReadAllLines(list).Where(l => l.Trim() != "")));
                return Text("No list");
            case "kgen.aspx":
                // The uninstall key server always refuses: the answer never holds the expected hash.
                return Text("Refused");
        }
        string file = Path.Combine(dataDir, uri.AbsolutePath.TrimStart('/').Replace('/', Path.DirectorySeparatorChar));
        if (File.Exists(file))
            return File.ReadAllBytes(file);
        return Text("<html><body>This page is blocked by the filter. <a href=\"Addsite.aspx?URL=" +
            HttpUtility.HtmlAttributeEncode(uri.ToString()) + "\">Ask to allow it</a></body></html>");
    }

    // users.txt: one user a line, "name|password|UID|TPK|UTY|UAC|SF|SL|VER|UCU".
    static string Login(string name, string password)
    {
        foreach (string line in ReadLines("users.txt"))
        {
            string[] f = line.Split('|');
            if (f.Length < 10 || f[0] != name || f[1] != password)
                continue;
            string[] tags = { "UID", "TPK", "UTY", "UAC", "SF", "SL", "VER", "UCU" };
            return "#InitComm#" + string.Concat(tags.Select((t, i) => "<@>#" + t + "#" + f[i + 2] + "#"));
        }
        return "#ERR#Unknown user#";
    }

    static string[] ReadLines(string name)
    {
        return File.ReadAllLines(Path.Combine(dataDir, name), Encoding.UTF8).Where(l => l.Trim() != "").ToArray();
    }
}
