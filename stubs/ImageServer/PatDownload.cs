// ImageServer: the image server's older contract IPatDownload (010_SipImageDownload/src/
// SIPDownloadService.vb), which 010's Document calls through a WSHttpBinding without security:
// SOAP 1.2 with WS-Addressing. Only the operations that Document calls; a document's patId is its
// docid, and every page is there at once (all pages complete).
using System.Net;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace ImageServer;

/// <summary>
/// Answers one SOAP 1.2 request: the first element of the Body names the operation, and its patId
/// picks a patent from Server.Patents. The result is wrapped in an operation Response element with
/// WS-Addressing Action and RelatesTo headers, written as UTF-8 without a declaration, and the
/// response is closed. An unknown operation throws, and Server.Serve turns that into a SOAP 1.1
/// fault.
/// </summary>
static class PatDownload
{
    public static readonly XNamespace Soap12 = "http://www.w3.org/2003/05/soap-envelope";
    static readonly XNamespace Wsa = "http://www.w3.org/2005/08/addressing";
    static readonly XNamespace Service = "http://tempuri.org/";
    static readonly XNamespace Arrays = "http://schemas.microsoft.com/2003/10/Serialization/Arrays";

    /// <summary>Section names by the client's PageType numbers (Report = 1 ... Figure = 6).</summary>
    static readonly string[] PageTypes = { "", "Report", "Bib", "Abst", "Claims", "Desc", "Figure" };

    public static void Serve(XElement envelope, HttpListenerResponse response)
    {
        var call = envelope.Element(Soap12 + "Body")!.Elements().First();
        string op = call.Name.LocalName;
        string Arg(string name) => call.Element(Service + name)?.Value ?? "";
        Server.Patents.TryGetValue(int.TryParse(Arg("patId"), out var id) ? id : -1, out var p);
        var pages = p?.Sections.Select(s => s.Pages).Sum() ?? 0;
        XElement E(string name, object? value) => new(Service + name, value);
        object[] result = op switch
        {
            "CreatePatent" => [E("CreatePatentResult", Server.Patents.Values.FirstOrDefault(x => Same(x.Cc, Arg("cc"))
                && x.DocNo == Arg("docNo") && Same(x.Kd, Arg("kd")))?.DocId ?? -1)],
            // One row {start, end, type} a section.
            "GetImageInfoPg" => [E("GetImageInfoPgResult", p != null), E("outCount", pages),
                E("outPages", p == null ? null : Sections(p).Select(s => new XElement(Arrays + "ArrayOfint",
                    s.Select(n => new XElement(Arrays + "int", n))))), E("outMsg", "")],
            "GetImagePages" => [E("outImg", Enumerable.Range(int.Parse(Arg("pgFrom")), Math.Max(0, int.Parse(Arg("pgTo")) - int.Parse(Arg("pgFrom")) + 1))
                .Where(n => n >= 1 && n <= pages).Select(n => new XElement(Arrays + "base64Binary", Convert.ToBase64String(Server.Page))))],
            "AllPagesComplete" or "AllFiguresComplete" => [E(op + "Result", true)],
            "BlamePage" or "ClosePatent" => [],
            _ => throw new InvalidOperationException($"Operation {op} not supported")
        };
        Console.WriteLine($"{op}: ok");
        var reply = new XElement(Soap12 + "Envelope", new XAttribute(XNamespace.Xmlns + "s", Soap12), new XAttribute(XNamespace.Xmlns + "a", Wsa),
            new XElement(Soap12 + "Header",
                new XElement(Wsa + "Action", new XAttribute(Soap12 + "mustUnderstand", 1), $"http://tempuri.org/IPatDownload/{op}Response"),
                new XElement(Wsa + "RelatesTo", envelope.Element(Soap12 + "Header")?.Element(Wsa + "MessageID")?.Value)),
            new XElement(Soap12 + "Body", new XElement(Service + (op + "Response"), new XAttribute(XNamespace.Xmlns + "b", Arrays), result)));
        var text = new MemoryStream();
        using (var w = XmlWriter.Create(text, new XmlWriterSettings { Encoding = new UTF8Encoding(false), OmitXmlDeclaration = true }))
            reply.WriteTo(w);
        response.ContentType = "application/soap+xml; charset=utf-8";
        response.ContentLength64 = text.Length;
        response.OutputStream.Write(text.GetBuffer(), 0, (int)text.Length);
        response.Close();
    }

    static bool Same(string a, string b) => string.Equals(a, b, StringComparison.OrdinalIgnoreCase);

    static IEnumerable<int[]> Sections(Patent p)
    {
        int start = 1;
        foreach (var (name, count) in p.Sections)
        {
            yield return new[] { start, start + count - 1, Array.IndexOf(PageTypes, name) };
            start += count;
        }
    }
}
