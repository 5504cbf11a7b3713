// SipServer: a small stand-in for the program's server, which can't be had here. Written from the
// client's own code (041_VelneZa/src/MessageCompClient/TcpMessageComp.vb and the callers of each
// process). It listens on 127.0.0.1 and speaks that client's TCP protocol: a request is a 16-byte
// header of four little-endian Int32 (process, sid, user id, tree id) and UTF-16LE XML ending in
// U+0000; the reply is an Int32 return id, then UTF-16LE text until the server closes the
// connection. Its data is read at start from data.xml beside it (or --data FILE); changes are kept
// in memory while it runs.
// Start: dotnet run --project stubs/SipServer -- --port N   (default 18181; 0 picks a free port)
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace SipServer;

/// <summary>One request: the header's values, the XML text and the caller's address.</summary>
sealed class Request
{
    public int Proc, Sid, UserId, TreeId;
    public string Text = "", Client = "";

    /// <summary>The rows of a table of the request (empty when the text is not XML).</summary>
    public List<Row> Rows(string table) => Dialect.Rows(Text, table);

    /// <summary>The first row of the request's "info" table.</summary>
    public Row Info => Rows("info").FirstOrDefault() ?? new Row();
}

/// <summary>Return id and text of a reply. 0 is success; the client shows other ids' text as error.</summary>
sealed record Reply(int Id, string Text)
{
    public static Reply Ok(object text) => new(0, text?.ToString() ?? "");
}

static class Server
{
    public static Store Data = new();

    /// <summary>Process number -> handler. Each area of the protocol adds its own in Register.</summary>
    public static readonly Dictionary<int, Func<Request, Reply>> Handlers = new();

    /// <summary>Processes served without a login.</summary>
    public static readonly HashSet<int> BeforeLogin = new();

    /// <summary>Ids of the users logged in (login adds, logout removes).</summary>
    public static readonly HashSet<int> Sessions = new();

    static readonly object Lock = new();

    static void Main(string[] args)
    {
        int port = 18181;
        string data = Path.Combine(AppContext.BaseDirectory, "data.xml");
        for (int i = 0; i + 1 < args.Length; i++)
        {
            if (args[i] == "--port") port = int.Parse(args[++i]);
            else if (args[i] == "--data") data = args[++i];
        }
        Data = Store.Load(data);
        SessionProcesses.Register();
        PatentProcesses.Register();
        BusinessProcesses.Register();
        DocumentProcesses.Register();
        LinkProcesses.Register();
        ApplicantProcesses.Register();
        SavedProcesses.Register();
        FolderProcesses.Register();
        CoreProcesses.Register();
        AnalysisProcesses.Register();
        CsvProcesses.Register();
        SearchProcesses.Register();
        CompareProcesses.Register();
        DocCommentProcesses.Register();

        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine($"SipServer listening on 127.0.0.1:{((IPEndPoint)listener.LocalEndpoint).Port} (data {data})");
        while (true)
        {
            var client = listener.AcceptTcpClient();
            Task.Run(() => Serve(client));
        }
    }

    /// <summary>Reads one framed request, answers it and closes the connection.</summary>
    static void Serve(TcpClient client)
    {
        using (client)
        {
            try
            {
                var s = client.GetStream();
                var head = new byte[16];
                s.ReadExactly(head);
                var r = new Request
                {
                    Proc = BitConverter.ToInt32(head, 0),
                    Sid = BitConverter.ToInt32(head, 4),
                    UserId = BitConverter.ToInt32(head, 8),
                    TreeId = BitConverter.ToInt32(head, 12),
                    Text = ReadText(s),
                    Client = ((IPEndPoint)client.Client.RemoteEndPoint!).Address.ToString(),
                };
                Reply reply;
                lock (Lock) reply = Dispatch(r);
                Console.WriteLine($"process {r.Proc} user {r.UserId}: {reply.Id}");
                var text = Encoding.Unicode.GetBytes(reply.Text);
                var answer = new byte[4 + text.Length];
                BitConverter.GetBytes(reply.Id).CopyTo(answer, 0);
                text.CopyTo(answer, 4);
                s.Write(answer);
            }
            catch (Exception ex)
            {
                Console.WriteLine("connection failed: " + ex.Message);
            }
        }
    }

    /// <summary>UTF-16LE text up to the first U+0000.</summary>
    static string ReadText(NetworkStream s)
    {
        var ms = new MemoryStream();
        var buf = new byte[8192];
        int scanned = 0;
        while (true)
        {
            int n = s.Read(buf);
            if (n == 0) throw new IOException("request ended before U+0000");
            ms.Write(buf, 0, n);
            var b = ms.GetBuffer();
            for (; scanned + 1 < ms.Length; scanned += 2)
                if (b[scanned] == 0 && b[scanned + 1] == 0)
                    return Encoding.Unicode.GetString(b, 0, scanned);
        }
    }

    /// <summary>Runs the handler of the request's process; 117 calls this for each sub-request.</summary>
    public static Reply Dispatch(Request r)
    {
        if (!Handlers.TryGetValue(r.Proc, out var handler))
            return new Reply(-2, $"Process {r.Proc} not found");
        if (!BeforeLogin.Contains(r.Proc) && !Sessions.Contains(r.UserId))
            return new Reply(-6, "You have to login first!");
        try
        {
            return handler(r);
        }
        catch (Exception ex)
        {
            return new Reply(-1, ex.Message);
        }
    }
}
