// SipServer (stand-in for the program's server): the client's XML table dialect
// (021_Common/src/Data/XML.vb, Manager), the in-memory data store and the reply builder.
using System.Globalization;
using System.Xml.Linq;

namespace SipServer;

/// <summary>A table row: field name -> text, names case-insensitive; a missing field reads "".</summary>
sealed class Row : Dictionary<string, string>
{
    public Row() : base(StringComparer.OrdinalIgnoreCase) { }

    public new string this[string field]
    {
        get => TryGetValue(field, out var v) ? v : "";
        set => base[field] = value;
    }

    public int Int(string field) => int.TryParse(this[field], out var v) ? v : 0;
    public bool Bool(string field) => this[field] is "1" or "true" or "True";
}

/// <summary>
/// Reads the dialect: tables are the root's children, rows the table's children; fields are child
/// elements when the root has SipVersion or the table TabVersion, else attributes of the row.
/// </summary>
static class Dialect
{
    static bool Same(XName n, string s) => string.Equals(n.LocalName, s, StringComparison.OrdinalIgnoreCase);

    public static XElement? Parse(string xml)
    {
        try { return XElement.Parse(xml); } catch { return null; }
    }

    public static List<Row> Rows(string xml, string table) => Rows(Parse(xml), table);

    public static List<Row> Rows(XElement? root, string table)
    {
        var rows = new List<Row>();
        var tab = root?.Elements().FirstOrDefault(t => Same(t.Name, table));
        if (tab == null) return rows;
        bool tags = root!.Attributes().Any(a => Same(a.Name, "SipVersion")) || tab.Attributes().Any(a => Same(a.Name, "TabVersion"));
        foreach (var e in tab.Elements())
        {
            var row = new Row();
            if (tags) foreach (var f in e.Elements()) row.TryAdd(f.Name.LocalName, f.Value);
            else foreach (var a in e.Attributes()) row.TryAdd(a.Name.LocalName, a.Value);
            rows.Add(row);
        }
        return rows;
    }

    public static string Text(object? v) => v switch
    {
        null => "",
        bool b => b ? "1" : "0",
        IFormattable f => f.ToString(null, CultureInfo.InvariantCulture),
        _ => v.ToString() ?? "",
    };
}

/// <summary>The server's data: named tables of rows, loaded from the data file (same dialect).</summary>
sealed class Store
{
    readonly Dictionary<string, List<Row>> tables = new(StringComparer.OrdinalIgnoreCase);

    /// <summary>The rows of a table; a table the file lacks starts empty.</summary>
    public List<Row> this[string table] =>
        tables.TryGetValue(table, out var t) ? t : tables[table] = new List<Row>();

    public static Store Load(string path)
    {
        var store = new Store();
        var root = XElement.Load(path);
        foreach (var t in root.Elements())
            store[t.Name.LocalName].AddRange(Dialect.Rows(root, t.Name.LocalName));
        return store;
    }

    /// <summary>The next free id of a table's id field.</summary>
    public int NextId(string table, string idField) => this[table].Select(r => r.Int(idField)).DefaultIfEmpty(0).Max() + 1;
}

/// <summary>Builds a reply document: &lt;RN SipVersion="1"&gt; with tables of rows whose fields are elements.</summary>
sealed class Tables
{
    readonly XElement root = new("RN", new XAttribute("SipVersion", "1"));

    public XElement Table(string name)
    {
        var t = root.Element(name);
        if (t == null) root.Add(t = new XElement(name));
        return t;
    }

    public Tables Row(string table, params (string Name, object? Value)[] fields)
    {
        Table(table).Add(new XElement("Row", fields.Select(f => new XElement(f.Name, Dialect.Text(f.Value)))));
        return this;
    }

    /// <summary>Adds a row with the named fields of a data row.</summary>
    public Tables Row(string table, Row row, params string[] fields) =>
        Row(table, fields.Select(f => (f, (object?)row[f])).ToArray());

    public override string ToString() => root.ToString(SaveOptions.DisableFormatting);
}
