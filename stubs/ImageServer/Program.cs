// ImageServer: a small stand-in for the image server, which can't be had here. Written from the
// client's own code: the contract and proxy in 041_VelneZa/src/PatDownload, the client that
// SimpleInterface.GetImageServer builds (BasicHttpBinding: SOAP 1.1, text encoding, no
// WS-Addressing) and the callers in 005_DownloadArea. It listens on 127.0.0.1 and answers the four
// operations GetFirstPages, GetAllPages, GetFigures and GetBookMarkInfo from its data file
// (data.xml beside it, or --data FILE), on any path (the client's address is
// [ImageServer] URL:Port/ServiceName of config.ini). The page images are blank placeholders made
// here (BlankPage.cs): the real page art can't be had. The older contract IPatDownload of
// 010_SipImageDownload is answered in PatDownload.cs.
// Start: dotnet run --project stubs/ImageServer -- --port N   (default 18183; 0 picks a free port)
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace ImageServer;

/// <summary>A patent of the data file: its keys and its sections in page order.</summary>
sealed record Patent(int DocId, string Cc, string DocNo, string Kd, List<(string Name, int Pages)> Sections)
{
    /// <summary>Page numbers (from 1) of the named section, or of all pages when name is null.</summary>
    public IEnumerable<int> PageNumbers(string? name)
    {
        int page = 1;
        foreach (var (section, count) in Sections)
            for (int i = 0; i < count; i++, page++)
                if (name == null || section == name) yield return page;
    }
}

static class Server
{
    static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
    static readonly XNamespace Service = "http://tempuri.org/";
    static readonly XNamespace Contract = "http://schemas.datacontract.org/2004/07/PatentDownloadClient";
    static readonly XNamespace Arrays = "http://schemas.microsoft.com/2003/10/Serialization/Arrays";
    static readonly XNamespace Xsi = "http://www.w3.org/2001/XMLSchema-instance";

    internal static Dictionary<int, Patent> Patents = new();

    /// <summary>Every page is the same blank page: A4 at 100 dpi.</summary>
    internal static readonly byte[] Page = BlankPage.Tiff(827, 1169, 100);

    static void Main(string[] args)
    {
        int port = 18183;
        string data = Path.Combine(AppContext.BaseDirectory, "data.xml");
        for (int i = 0; i + 1 < args.Length; i++)
        {
            if (args[i] == "--port") port = int.Parse(args[++i]);
            else if (args[i] == "--data") data = args[++i];
        }
        Patents = XDocument.Load(data).Root!.Elements("patent").Select(p => new Patent(
                (int)p.Attribute("docid")!, (string)p.Attribute("cc")!, (string)p.Attribute("docno")!, (string)p.Attribute("kd")!,
                p.Elements("section").Select(s => ((string)s.Attribute("name")!, (int)s.Attribute("pages")!)).ToList()))
            .ToDictionary(p => p.DocId);

        if (port == 0)
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
        }
        var listener = new HttpListener();
        listener.Prefixes.Add($"http://127.0.0.1:{port}/");
        listener.Start();
        Console.WriteLine($"ImageServer listening on 127.0.0.1:{port} (data {data})");
        while (true)
        {
            var context = listener.GetContext();
            Task.Run(() => Serve(context));
        }
    }

    /// <summary>Answers one SOAP request with the operation's response or a SOAP fault.</summary>
    static void Serve(HttpListenerContext context)
    {
        var response = context.Response;
        XElement body;
        try
        {
            var request = XDocument.Load(context.Request.InputStream).Root!;
            if (request.Name.Namespace == PatDownload.Soap12) { PatDownload.Serve(request, response); return; }
            var call = request.Element(Soap + "Body")!.Elements().First();
            body = Answer(call);
            response.StatusCode = 200;
            Console.WriteLine($"{call.Name.LocalName}: ok");
        }
        catch (Exception ex)
        {
            body = new XElement(Soap + "Fault",
                new XElement("faultcode", "s:Client"),
                new XElement("faultstring", ex.Message));
            response.StatusCode = 500;
            Console.WriteLine("request failed: " + ex.Message);
        }
        var envelope = new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "s", Soap), new XElement(Soap + "Body", body));
        var text = new MemoryStream();
        using (var w = XmlWriter.Create(text, new XmlWriterSettings { Encoding = new UTF8Encoding(false), OmitXmlDeclaration = true }))
            envelope.WriteTo(w);
        response.ContentType = "text/xml; charset=utf-8";
        response.ContentLength64 = text.Length;
        response.OutputStream.Write(text.GetBuffer(), 0, (int)text.Length);
        response.Close();
    }

    /// <summary>The response element of the called operation (wrapped style, namespace of the contract).</summary>
    static XElement Answer(XElement call)
    {
        string op = call.Name.LocalName;
        string Arg(string name) => call.Element(Service + name)?.Value ?? "";
        object result = op switch
        {
            // Several documents at once: page 1 of each one the server holds.
            "GetFirstPages" => Pages(call.Element(Service + "docId")!.Elements(Arrays + "int")
                .Select(id => Patents.GetValueOrDefault((int)id)).OfType<Patent>()
                .Select(p => (p, 1))),
            "GetAllPages" => PagesOf(int.Parse(Arg("docId")), null),
            "GetFigures" => PagesOf(int.Parse(Arg("docId")), "Figure"),
            "GetBookMarkInfo" => BookMarks(Arg("cc"), Arg("docNo"), Arg("kd")),
            _ => throw new InvalidOperationException($"Operation {op} not supported")
        };
        return new XElement(Service + (op + "Response"),
            new XElement(Service + (op + "Result"),
                new XAttribute(XNamespace.Xmlns + "a", Contract), new XAttribute(XNamespace.Xmlns + "i", Xsi), result));
    }

    /// <summary>The pages of one section of a document (all pages for null); nil when the document is unknown.</summary>
    static object PagesOf(int docId, string? section) =>
        Patents.TryGetValue(docId, out var p)
            ? Pages(p.PageNumbers(section).Select(n => (p, n)))
            : new XElement(Contract + "Pages", new XAttribute(Xsi + "nil", true));

    static XElement Pages(IEnumerable<(Patent Patent, int PageNo)> pages) =>
        new(Contract + "Pages", pages.Select(x => new XElement(Contract + "ImagePage",
            new XElement(Contract + "DocId", x.Patent.DocId),
            new XElement(Contract + "ImageData", Convert.ToBase64String(Page)),
            new XElement(Contract + "PageNo", x.PageNo))));

    /// <summary>
    /// Page count and the first page of each section (0 when absent) of the document cc docNo kd; a
    /// nil result when it is unknown. 005's PDFCreator.GetFileInfo reads these counts from the
    /// result's extension data, not from the proxy's BookMarkInfo member, so they travel in an
    /// element that the proxy's BookMarkInfoResult does not declare.
    /// </summary>
    static object BookMarks(string cc, string docNo, string kd)
    {
        var p = Patents.Values.FirstOrDefault(x => string.Equals(x.Cc, cc, StringComparison.OrdinalIgnoreCase)
            && x.DocNo == docNo && string.Equals(x.Kd, kd, StringComparison.OrdinalIgnoreCase));
        if (p == null) return new XAttribute(Xsi + "nil", true);
        XElement Start(string name) => new(Contract + ("Out" + name), p.PageNumbers(name).FirstOrDefault());
        return new XElement(Contract + "Sections",
            new XElement(Contract + "OutCount", p.PageNumbers(null).Count()),
            Start("Report"), Start("Bib"), Start("Abst"), Start("Claims"), Start("Desc"), Start("Figure"));
    }
}
