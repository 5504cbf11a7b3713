// SipServer (stand-in for the program's server): the comparison of two result tables and the
// clever (similarity) search of 005_DownloadArea (ConditionMaker.CreateCompareRstCondition with
// SearchManager.RunResultSetCompare; FormSemantikSearch.serverFunct). Both build their result
// through the search (process 0), so the reply is a search result.
using System.Xml.Linq;
using static SipServer.Server;

namespace SipServer;

static class CompareProcesses
{
    public static void Register()
    {
        Handlers[121] = Compare;
        Handlers[143] = CleverSearch;
    }

    /// <summary>
    /// 121: info{svrtab1, svrtab2, compare "A" + and|or|not + "B"} -> a new result table of the
    /// members of the first table combined with those of the second.
    /// </summary>
    static Reply Compare(Request r)
    {
        var info = r.Info;
        var cmp = info["compare"];
        var op = cmp.Length > 2 ? cmp[1..^1].ToLowerInvariant() : "";
        if (op is not ("and" or "or" or "not")) throw new Exception($"Unknown comparison {cmp}");
        return Run(r, new XElement("brk", Column("resultset", "rstsetlst", info["svrtab1"])), new XElement("op", new XAttribute("val", op)),
            new XElement("brk", Column("resultset", "rstsetlst", info["svrtab2"])));
    }

    /// <summary>
    /// 143: par{usrid, searchStr}, memIds{id} (the members the words came from) -> a new result
    /// table of the documents whose texts match the words of searchStr.
    /// </summary>
    static Reply CleverSearch(Request r)
    {
        var query = r.Rows("par").FirstOrDefault()?["searchStr"] ?? "";
        if (query.Trim() == "") throw new Exception("The search phrase is empty");
        return Run(r, new XElement("brk", Column("text", "d1", query)));
    }

    static XElement Column(string kind, string attribute, string value) =>
        new("col", new XAttribute("val", kind), new XAttribute(attribute, value));

    /// <summary>The condition as a search (process 0) of the same user, with its first 100 rows.</summary>
    static Reply Run(Request r, params XElement[] condition)
    {
        var search = new XElement("search", new XElement("info", new XElement("V", new XAttribute("fetch", 100))),
            new XElement("cnd", condition));
        return Handlers[0](new Request { Proc = 0, Sid = r.Sid, UserId = r.UserId, TreeId = r.TreeId, Client = r.Client, Text = search.ToString() });
    }
}
