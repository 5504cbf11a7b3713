// SipServer (stand-in for the program's server): patent families and citations from the data file's
// tables patents, priorities, legalEvents, designatedStates, citations and memberStatus.
// 164: family data of documents (041_VelneZa/src/SBOGetPatentInfo.vb);
// 79: citing and cited patents of members (038_SIPCitationTree/src/Server.vb, TreeBuilder.vb);
// 184: the documents of members' families (041_VelneZa/src/SipPatentFamily.vb, for 005's PDF export).
using System.Xml.Linq;
using static SipServer.Server;

namespace SipServer;

static class PatentProcesses
{
    public static void Register()
    {
        Handlers[164] = FamilyData;
        Handlers[79] = Citations;
        Handlers[184] = Families;
    }

    static IEnumerable<Row> Docs => Data["patents"];

    /// <summary>
    /// A document's legal status as 024 and 038 read it: the data's LSType members, but not
    /// specified (1, which they take for published) as their 6.
    /// </summary>
    static int Rs(Row d) => d.Int("rs") == 1 ? 6 : d.Int("rs");

    static IEnumerable<int> FamilyMembers(int famId) =>
        Docs.Where(d => d.Int("famid") == famId).Select(d => d.Int("memid")).Distinct();

    /// <summary>
    /// 164: docIdLst{docId, par (bits 1 docrel, 2 bib, 4 prio, 8 prs, 16 rsDsgCc, 32 title),
    /// wholeFam} -> SIPFam{famId, memIds}, SIPMem{memId, docIds} of the families touched, and the
    /// asked tables of the documents (of the whole family when wholeFam).
    /// </summary>
    static Reply FamilyData(Request r)
    {
        var t = new Tables();
        // The client parses every table of the reply, asked for or not: each is there, maybe empty.
        foreach (var name in new[] { "SIPFam", "SIPMem", "docrel", "bib", "prio", "prs", "rsDsgCc", "title" }) t.Table(name);
        var families = new SortedSet<int>();
        var asked = new Dictionary<int, int>(); // docid -> par bits
        foreach (var q in r.Rows("docIdLst"))
        {
            var doc = Docs.FirstOrDefault(d => d.Int("docid") == q.Int("docId"));
            if (doc == null) continue;
            families.Add(doc.Int("famid"));
            var docs = q.Bool("wholeFam") ? Docs.Where(d => d.Int("famid") == doc.Int("famid")) : new[] { doc };
            foreach (var d in docs) asked[d.Int("docid")] = (asked.TryGetValue(d.Int("docid"), out var p) ? p : 0) | q.Int("par");
        }
        foreach (var f in families)
        {
            var members = FamilyMembers(f).ToList();
            t.Row("SIPFam", ("famId", f), ("memIds", string.Join(",", members)));
            foreach (var m in members)
                t.Row("SIPMem", ("memId", m), ("docIds", string.Join(",", Docs.Where(d => d.Int("memid") == m).Select(d => d["docid"]))));
        }
        var docRows = Docs.Where(d => asked.ContainsKey(d.Int("docid"))).ToList();
        bool Has(Row d, int bit) => (asked[d.Int("docid")] & bit) != 0;
        foreach (var d in docRows.Where(d => Has(d, 1)))
            t.Row("docrel", ("docId", d["docid"]), ("cc", d["cc"]), ("docNo", d["docno"]), ("kd", d["kd"]));
        foreach (var d in docRows.Where(d => Has(d, 2)))
            t.Row("bib", ("docId", d["docid"]), ("appCc", d["appcc"]), ("appNo", d["appno"]), ("appKd", d["appkd"]),
                ("filed", d["filed"]), ("pubDat", d["pubdat"]), ("legalStatus", Rs(d)));
        foreach (var d in docRows.Where(d => Has(d, 32)))
            t.Row("title", ("docId", d["docid"]), ("lg", d["lg"]), ("title", d["title"]));
        // Priorities, legal events and designated states belong to members.
        var memberBits = docRows.GroupBy(d => d.Int("memid")).ToDictionary(g => g.Key, g => g.Aggregate(0, (b, d) => b | asked[d.Int("docid")]));
        foreach (var p in Data["priorities"].Where(p => memberBits.TryGetValue(p.Int("memid"), out var b) && (b & 4) != 0))
            t.Row("prio", ("memId", p["memid"]), ("prioCc", p["prioCc"]), ("prioNo", p["prioNo"]), ("prioKd", p["prioKd"]), ("prioFiled", p["prioFiled"]));
        foreach (var e in Data["legalEvents"].Where(e => memberBits.TryGetValue(e.Int("memid"), out var b) && (b & 8) != 0))
            t.Row("prs", ("memId", e["memid"]), ("prsid", e["prsid"]), ("cc", e["cc"]), ("ccCode", e["ccCode"]), ("prsCode", e["prsCode"]),
                ("kdCode", e["kdCode"]), ("gazDat", e["gazDat"]), ("prioCc", e["prioCc"]), ("prioDat", e["prioDat"]), ("prioYear", e.Int("prioYear")),
                ("prioDocNo", e["prioDocNo"]), ("pTxt", e["pTxt"]), ("desCc", e["desCc"]), ("desCcPos", e.Int("desCcPos")), ("fTxt", e["fTxt"]));
        foreach (var s in Data["designatedStates"].Where(s => memberBits.TryGetValue(s.Int("memid"), out var b) && (b & 16) != 0))
            t.Row("rsDsgCc", ("memId", s["memid"]), ("cc", s["cc"]), ("rs", s.Int("rs")), ("valid", s["valid"]));
        return Reply.Ok(t);
    }

    /// <summary>
    /// 184: info{action 2, usrnme} + memlst{memid} -> Family{cc, docno, kd, memid, docid, famid}:
    /// every document of the families of the members.
    /// </summary>
    static Reply Families(Request r)
    {
        var mems = r.Rows("memlst").Select(m => m.Int("memid")).ToHashSet();
        var fams = Docs.Where(d => mems.Contains(d.Int("memid"))).Select(d => d.Int("famid")).ToHashSet();
        var t = new Tables();
        t.Table("Family");
        foreach (var d in Docs.Where(d => fams.Contains(d.Int("famid"))))
            t.Row("Family", d, "cc", "docno", "kd", "memid", "docid", "famid");
        return Reply.Ok(t);
    }

    /// <summary>
    /// 79: par{cition (cited patents), cited (citing patents), ordrCitation / ordrCited (levels),
    /// fam (whole families), selmask (citation origins), cnt (at most this many a side, 50 when
    /// unset)} + selMemId{m} -> Search with ResultSel (the selected members), ResultCited (patents
    /// they cite), ResultCit (patents citing them); row attributes famid, memid, docid, cc, docno,
    /// kd, mutitle, mufiled, muass, murs; and statListSel/Cit/Cited{memid, stat}, the user's read
    /// state of those members.
    /// </summary>
    static Reply Citations(Request r)
    {
        var pars = r.Rows("par");
        var par = pars.FirstOrDefault() ?? new Row();
        int limit = pars.Select(p => p.Int("cnt")).FirstOrDefault(c => c > 0);
        if (limit == 0) limit = 50;
        int mask = par["selmask"] == "" ? -1 : par.Int("selmask");
        var selected = r.Rows("selMemId").Select(m => m.Int("m")).Where(m => Docs.Any(d => d.Int("memid") == m)).Distinct().ToList();
        var sources = new HashSet<int>(selected);
        if (par.Bool("fam"))
            foreach (var f in Docs.Where(d => selected.Contains(d.Int("memid"))).Select(d => d.Int("famid")).Distinct().ToList())
                sources.UnionWith(FamilyMembers(f));
        var links = Data["citations"].Where(c => mask == -1 || (c.Int("origin") & mask) != 0).ToList();
        var cited = par.Bool("cition") ? Walk(sources, Math.Max(1, par.Int("ordrCitation")), links, "memid", "citedMemid") : new List<int>();
        var citing = par.Bool("cited") ? Walk(sources, Math.Max(1, par.Int("ordrCited")), links, "citedMemid", "memid") : new List<int>();

        var root = new XElement("Search");
        Members(root, "ResultSel", "statListSel", selected, r.UserId);
        Members(root, "ResultCit", "statListCit", citing.Take(limit), r.UserId);
        Members(root, "ResultCited", "statListCited", cited.Take(limit), r.UserId);
        return Reply.Ok(root.ToString(SaveOptions.DisableFormatting));
    }

    /// <summary>Members reached from the sources in up to levels steps along the citations.</summary>
    static List<int> Walk(HashSet<int> sources, int levels, List<Row> links, string from, string to)
    {
        var found = new List<int>();
        var frontier = sources.ToList();
        for (int level = 0; level < levels && frontier.Count > 0; level++)
        {
            frontier = links.Where(l => frontier.Contains(l.Int(from))).Select(l => l.Int(to))
                .Where(m => !sources.Contains(m) && !found.Contains(m)).Distinct().ToList();
            found.AddRange(frontier);
        }
        return found;
    }

    /// <summary>A result table (fields as attributes) and its status table (fields as elements).</summary>
    static void Members(XElement root, string table, string statTable, IEnumerable<int> members, int userId)
    {
        var result = new XElement(table);
        var stats = new XElement(statTable, new XAttribute("TabVersion", "1"));
        foreach (var m in members)
        {
            // A member shows its latest published document.
            var doc = Docs.Where(d => d.Int("memid") == m).OrderBy(d => d["pubdat"]).Last();
            result.Add(new XElement("Row",
                new XAttribute("famid", doc["famid"]), new XAttribute("memid", m), new XAttribute("docid", doc["docid"]),
                new XAttribute("cc", doc["cc"]), new XAttribute("docno", doc["docno"]), new XAttribute("kd", doc["kd"]),
                new XAttribute("mutitle", doc["title"]), new XAttribute("mufiled", doc["filed"]),
                new XAttribute("muass", doc["applicant"]), new XAttribute("murs", Rs(doc))));
            var stat = Data["memberStatus"].FirstOrDefault(s => s.Int("usrid") == userId && s.Int("memid") == m);
            if (stat != null) stats.Add(new XElement("Row", new XElement("memid", m), new XElement("stat", stat["stat"])));
        }
        root.Add(result, stats);
    }
}
