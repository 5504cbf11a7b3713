// SipServer (stand-in for the program's server): patent searches over the data file's patents,
// as 032_SearchArea builds and reads them (SearchProcessor, InavXMLCreator and the *Search classes,
// SearchResult, FormAssInvX, SBPhrase) and 005_DownloadArea's number search (ConditionMaker).
// 0: search: the condition cnd (brackets brk of columns col, joined by operators op) is run over
//    the documents; the hit members become a result table (resultTables, resultMembers) and the
//    first rows come back; 3: further rows of a result table; 1/124: number search (patSearchinfo
//    + patlist); 7: applicant/inventor name lookup; 188: the plan of a full-text query.
// Comments and additional fields: famComments, docComments and fieldValues as CoreProcesses.cs
// keeps them. "InNetworkSearch" (the window's search in public folders): the documents in the folders of the
// user's network and the user's own folders.
// A result: <Search><info><V svrtabid svrtab maxdoc maxmem maxfam min/></info><result><V .../>
// ...</result></Search>, one result row per member (its latest hit document).
// Full-text queries: words (* and ? as wildcards), "phrases", brackets, and/or/not; near/span
// hold when both sides are in the same text. Class criteria use memberClasses{memid, clsid} and the
// catalogue tree ipcClasses{clsid, parid}; inventors patentInventors{docid, iuid, name}. Country
// and kind columns give the ids of the client's const.xml (cclst, kdlst); a task column
// (tasksearch) the task or research task and its statuses, answered from the task items and the
// research tasks' patents as CoreProcesses.cs keeps them.
using System.Globalization;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using static SipServer.Server;

namespace SipServer;

static class SearchProcesses
{
    public static void Register()
    {
        Handlers[0] = Search;
        Handlers[3] = More;
        Handlers[1] = r => Numbers(r, false);
        Handlers[124] = r => Numbers(r, true);
        Handlers[7] = Lookup;
        Handlers[188] = Explain;
    }

    static List<Row> Docs => Data["patents"];

    // ---- 0: search ----

    static Reply Search(Request r)
    {
        var root = Dialect.Parse(r.Text) ?? throw new Exception("The search is not XML");
        var cnd = root.Elements().FirstOrDefault(e => e.Name.LocalName.Equals("cnd", StringComparison.OrdinalIgnoreCase));
        if (cnd == null || !cnd.Elements().Any()) throw new Exception("The search has no condition");
        var unlink = new List<int>();
        var hits = Condition(cnd, unlink, r.UserId);
        var reply = NewResult(r.UserId, hits, r.Info.Int("fetch"));
        foreach (var id in unlink) DropTable(id);
        return Reply.Ok(reply);
    }

    /// <summary>The brackets of a condition, joined left to right; and/not bind before or.</summary>
    static HashSet<int> Condition(XElement cnd, List<int> unlink, int user)
    {
        var terms = new List<HashSet<int>>();
        HashSet<int>? current = null;
        string op = "";
        foreach (var e in cnd.Elements())
        {
            var name = e.Name.LocalName.ToLowerInvariant();
            if (name == "op") { op = Attr(e, "val").ToLowerInvariant(); continue; }
            if (name != "brk") continue;
            var set = Bracket(e, unlink, user);
            if (current == null) current = set;
            else if (op == "or") { terms.Add(current); current = set; }
            else if (op == "not") current = current.Where(d => !set.Contains(d)).ToHashSet();
            else current = current.Where(set.Contains).ToHashSet();
        }
        if (current != null) terms.Add(current);
        return terms.SelectMany(t => t).ToHashSet();
    }

    /// <summary>A bracket: the documents of any of its columns.</summary>
    static HashSet<int> Bracket(XElement brk, List<int> unlink, int user)
    {
        var set = new HashSet<int>();
        foreach (var col in brk.Elements().Where(c => c.Name.LocalName.Equals("col", StringComparison.OrdinalIgnoreCase)))
            set.UnionWith(Column(col, unlink, user));
        return set;
    }

    /// <summary>The documents one column of a condition names (wholefam: with their families).</summary>
    static HashSet<int> Column(XElement col, List<int> unlink, int user)
    {
        var kind = Attr(col, "val").ToLowerInvariant();
        IEnumerable<int> docs = kind switch
        {
            "text" => FullText(Attr(col, "d1"), Attr(col, "d2"), Attr(col, "d3")),
            "ass" => Applicants(NameMatch(Attr(col, "text"), true)),
            "assorg" or "assinp" => Applicants(NameMatch(Attr(col, "text"), false)),
            "asslst" => Applicants(NormalisedApplicants(Ids(col, "asslst"))),
            "asslstorg" => Applicants(Ids(col, "asslst").ToHashSet()),
            "sipass2" => Applicants(Ids(col, "asslst").SelectMany(TermApplicants).ToHashSet()),
            "uagl" => Applicants(NormalisedApplicants(Data["applicantGroupMembers"].Where(m => Ids(col, "asslst").Contains(m.Int("agid"))).Select(m => m.Int("auid")))),
            "inv" => NameQuery(Attr(col, "text")) is { } q ? Inventors(i => q.Matches(i["name"])) : Enumerable.Empty<int>(),
            "invlst" => Inventors(i => Ids(col, "invlst").Contains(i.Int("iuid"))),
            "ipc" => Classes(new[] { "ipclsta", "eclalst", "icolst", "cpclst" }.SelectMany(a => Ids(col, a)).ToHashSet()),
            "pubdat" or "filed" or "first" or "fstgrantdat" or "priodat" => Dates(kind, col),
            "cc" => WithKey(Consts["CountryCode"].Where(c => Ids(col, "cclst").Contains(c.Int("CcId"))).Select(c => c["Cc"]), d => d["cc"]),
            "kd" => WithKey(Consts["FkdMat"].Where(k => Ids(col, "kdlst").Contains(k.Int("KdId"))).Select(k => k["Cc"] + " " + k["Kd"]), d => d["cc"] + " " + d["kd"]),
            "rs" or "prs" => Docs.Where(d => Ids(col, "rslst").Any(s => s == d.Int("rs") || (s & d.Int("rs")) != 0)).Select(d => d.Int("docid")),
            "insgt" => MemberDocs(Data["folderPatents"].Where(p => Ids(col, "sgtlst").Contains(p.Int("sgtid"))).Select(p => p.Int("memid"))),
            "resultcomp" => MemberDocs(TableMembers(int.Parse(Attr(col, "rstset")), user)),
            "resultset" => MemberDocs(Ids(col, "rstsetlst").SelectMany(t => TableMembers(t, user))),
            "memlst" => MemberDocs(Ids(col, "memlst")),
            "tmpresultcomp" => TempTable(col, unlink, user),
            "innetworksearch" => NetworkFolders(user),
            "netcmt" => FamilyDocs(Data["famComments"].Where(c => Contains(c["cmt"], Attr(col, "txt"))).Select(c => c.Int("famid"))),
            "doccmt" => Data["docComments"].Where(c => DocComment(col, c)).Select(c => c.Int("docid")),
            "addfldpub" => Data["fieldValues"].Where(v => (Ids(col, "fldlst").Count == 0 || Ids(col, "fldlst").Contains(v.Int("fldid")))
                && Contains(v["value"], Attr(col, "txt"))).Select(v => v.Int("docid")),
            "tasksearch" => TaskDocs(col, user),
            "all" => Docs.Select(d => d.Int("docid")),
            _ => throw new Exception($"The search column {kind} is not supported"),
        };
        var set = docs.ToHashSet();
        return Attr(col, "wholefam") is "true" or "1" ? WithFamilies(set) : set;
    }

    /// <summary>The client's constant lists, from its const.xml (017) copied beside the server: CountryCode{CcId, Cc}, FkdMat{KdId, Cc, Kd}.</summary>
    static readonly Store Consts = Store.Load(Path.Combine(AppContext.BaseDirectory, "const.xml"));

    /// <summary>The documents whose key (country, or country and kind) is one of the keys.</summary>
    static IEnumerable<int> WithKey(IEnumerable<string> keys, Func<Row, string> key)
    {
        var set = keys.ToHashSet(StringComparer.OrdinalIgnoreCase);
        return Docs.Where(d => set.Contains(key(d))).Select(d => d.Int("docid"));
    }

    /// <summary>
    /// The documents of a task (searchType 0: its TaskItem rows and the user's UserTaskItem rows) or
    /// of a research task (1: researchTaskPatents) whose status is in statlst.
    /// </summary>
    static IEnumerable<int> TaskDocs(XElement col, int user)
    {
        int task = int.Parse(Attr(col, "taskid"));
        var stats = Ids(col, "statlst");
        if (Attr(col, "searchType") == "1")
            return Data["researchTaskPatents"].Where(p => p.Int("resTaskId") == task && stats.Contains(p.Int("statId"))).Select(p => p.Int("docId"));
        return Data["TaskItem"].Concat(Data["UserTaskItem"].Where(i => i.Int("User") == user))
            .Where(i => i.Int("Task") == task && stats.Contains(i.Int("Status"))).Select(i => i.Int("Document"));
    }

    static string Attr(XElement e, string name) =>
        e.Attributes().FirstOrDefault(a => a.Name.LocalName.Equals(name, StringComparison.OrdinalIgnoreCase))?.Value ?? "";

    /// <summary>A list attribute "3,7,12" as numbers.</summary>
    static List<int> Ids(XElement col, string name) =>
        List(col, name).Select(s => int.TryParse(s, out var v) ? v : 0).ToList();

    static List<string> List(XElement col, string name) =>
        Attr(col, name).Split(',', StringSplitOptions.RemoveEmptyEntries | StringSplitOptions.TrimEntries).ToList();

    /// <summary>The documents in the folders of the user's network and in the user's own folders.</summary>
    static IEnumerable<int> NetworkFolders(int user)
    {
        var tree = SessionProcesses.User(user).Int("treeid");
        var folders = Data["folders"].Where(f => f.Int("sgtType") == 0 ? f.Int("treeid") == tree : f.Int("usrid") == user)
            .Select(f => f.Int("id")).ToHashSet();
        return MemberDocs(Data["folderPatents"].Where(p => folders.Contains(p.Int("sgtid"))).Select(p => p.Int("memid")));
    }

    static IEnumerable<int> MemberDocs(IEnumerable<int> members)
    {
        var set = members.ToHashSet();
        return Docs.Where(d => set.Contains(d.Int("memid"))).Select(d => d.Int("docid"));
    }

    static IEnumerable<int> FamilyDocs(IEnumerable<int> families)
    {
        var set = families.ToHashSet();
        return Docs.Where(d => set.Contains(d.Int("famid"))).Select(d => d.Int("docid"));
    }

    /// <summary>Every word of the text (wildcards * ?) is in the value; no words: any value.</summary>
    static bool Contains(string value, string text) => Words(text).All(w => Like(value, w));

    /// <summary>
    /// A document comment (docComments) matches each part the column gives: txt (words), stat and
    /// usr (lists of status and author ids), dte ("d", "&lt;d", "&gt;d" or "d1+d2", OLE dates, of
    /// its creation).
    /// </summary>
    static bool DocComment(XElement col, Row c)
    {
        if (col.Attribute("txt") != null && !Contains(c["cmt"], Attr(col, "txt"))) return false;
        if (col.Attribute("stat") != null && !Ids(col, "stat").Contains(c.Int("statid"))) return false;
        if (col.Attribute("usr") != null && !Ids(col, "usr").Contains(c.Int("crUsr"))) return false;
        var dte = Attr(col, "dte");
        if (dte == "") return true;
        var created = DateTime.TryParseExact(c["crDte"], "yyyyMMddHHmmss", CultureInfo.InvariantCulture, DateTimeStyles.None, out var v) ? v.Date : DateTime.MinValue;
        DateTime Day(string s) => DateTime.FromOADate(ParseDouble(s)).Date;
        if (dte.StartsWith("<")) return created < Day(dte[1..]);
        if (dte.StartsWith(">")) return created > Day(dte[1..]);
        var range = dte.Split('+');
        return range.Length == 2 ? created >= Day(range[0]) && created <= Day(range[1]) : created == Day(dte);
    }

    static HashSet<int> WithFamilies(HashSet<int> docs)
    {
        var fams = Docs.Where(d => docs.Contains(d.Int("docid"))).Select(d => d.Int("famid")).ToHashSet();
        return Docs.Where(d => fams.Contains(d.Int("famid"))).Select(d => d.Int("docid")).ToHashSet();
    }

    // ---- applicants and inventors ----

    /// <summary>The original applicants (auid) of a normalised term.</summary>
    static IEnumerable<int> TermApplicants(int atid) =>
        Data["termApplicants"].Where(t => t.Int("atid") == atid).Select(t => t.Int("auid"));

    /// <summary>Applicant ids with the original applicants of the normalised ones among them.</summary>
    static HashSet<int> NormalisedApplicants(IEnumerable<int> auids)
    {
        var set = auids.ToHashSet();
        foreach (var term in Data["applicantTerms"].Where(t => set.Contains(t.Int("auid"))).ToList())
            set.UnionWith(TermApplicants(term.Int("atid")));
        return set;
    }

    static IEnumerable<int> Applicants(HashSet<int> auids) =>
        Data["patentApplicants"].Where(p => auids.Contains(p.Int("auid"))).Select(p => p.Int("docid"));

    /// <summary>
    /// The applicants whose name fits the text as a full-text query (operators, brackets, phrases,
    /// wildcards * ?); normalised: the normalised names, with their original applicants.
    /// </summary>
    static HashSet<int> NameMatch(string text, bool normalised)
    {
        var query = NameQuery(text);
        var names = normalised
            ? Data["applicantTerms"].Select(t => (Id: t.Int("auid"), Name: t["name"]))
            : Data["applicants"].Where(a => !Data["applicantTerms"].Any(t => t.Int("auid") == a.Int("auid"))).Select(a => (Id: a.Int("auid"), Name: a["name"]));
        var ids = names.Where(n => query != null && query.Matches(n.Name)).Select(n => n.Id);
        return normalised ? NormalisedApplicants(ids) : ids.ToHashSet();
    }

    /// <summary>A name column's text as a full-text query; none for a text without words.</summary>
    static Node? NameQuery(string text) => Words(text).Count > 0 ? QueryParser.Parse(text) : null;

    static IEnumerable<int> Inventors(Func<Row, bool> match) =>
        Data["patentInventors"].Where(match).Select(i => i.Int("docid"));

    static List<string> Words(string text) =>
        Regex.Matches(text ?? "", @"[^\s""]+").Select(m => m.Value).Where(w => !IsOperator(w)).ToList();

    static bool Like(string text, string word) => WordRegex(word).IsMatch(text ?? "");

    // ---- classes and dates ----

    /// <summary>The documents of the members in the classes or in classes below them.</summary>
    static IEnumerable<int> Classes(HashSet<int> ids)
    {
        for (int n = 0; n != ids.Count;)
        {
            n = ids.Count;
            ids.UnionWith(Data["ipcClasses"].Where(c => ids.Contains(c.Int("parid"))).Select(c => c.Int("clsid")));
        }
        return MemberDocs(Data["memberClasses"].Where(m => ids.Contains(m.Int("clsid"))).Select(m => m.Int("memid")));
    }

    /// <summary>
    /// d1/d2 are OLE automation dates, 0 an open end; the column's cmp: 1 equal, 2 before, 3
    /// after, else between. first: the earliest publication of the family, fstgrantdat: of its
    /// first B document, priodat: the member's earliest priority.
    /// </summary>
    static IEnumerable<int> Dates(string kind, XElement col)
    {
        double d1 = ParseDouble(Attr(col, "d1")), d2 = ParseDouble(Attr(col, "d2"));
        int cmp = int.TryParse(Attr(col, "cmp"), out var c) ? c : 0;
        DateTime? from = d1 > 0 ? DateTime.FromOADate(d1).Date : null, to = d2 > 0 ? DateTime.FromOADate(d2).Date : null;
        if (cmp == 1) to = from;
        foreach (var d in Docs)
        {
            var date = DocDate(kind, d);
            if (date == null) continue;
            if ((from == null || date >= from) && (to == null || date <= to)) yield return d.Int("docid");
        }
    }

    static double ParseDouble(string s) =>
        double.TryParse(s.Replace(',', '.'), NumberStyles.Float, CultureInfo.InvariantCulture, out var v) ? v : 0;

    static DateTime? Date(string s) =>
        DateTime.TryParseExact(s, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out var v) ? v : null;

    static DateTime? DocDate(string kind, Row d)
    {
        var family = Docs.Where(x => x.Int("famid") == d.Int("famid"));
        return kind switch
        {
            "pubdat" => Date(d["pubdat"]),
            "filed" => Date(d["filed"]),
            "first" => family.Select(x => Date(x["pubdat"])).Where(x => x != null).Min(),
            "fstgrantdat" => family.Where(x => x["kd"].StartsWith("B")).Select(x => Date(x["pubdat"])).Where(x => x != null).Min(),
            _ => Data["priorities"].Where(p => p.Int("memid") == d.Int("memid")).Select(p => Date(p["prioFiled"])).Where(x => x != null).Min(),
        };
    }

    // ---- full text ----

    /// <summary>
    /// d1 the query; d2 the texts (T title, A abstract, C claims, D description; none: all; S:
    /// each text on its own, F: the family's texts together); d3 the languages (W original, O
    /// translations, I both).
    /// </summary>
    static IEnumerable<int> FullText(string query, string config, string lang)
    {
        var node = QueryParser.Parse(query);
        var fields = new List<string>();
        if (config.Contains('T')) fields.Add("title");
        if (config.Contains('A')) fields.Add("abst");
        if (config.Contains('C')) fields.Add("clm");
        if (config.Contains('D')) fields.Add("dsc");
        if (fields.Count == 0) fields.AddRange(new[] { "title", "abst", "clm", "dsc" });
        bool separated = config.Contains('S'), family = config.Contains('F');
        foreach (var d in Docs)
        {
            var scope = family ? Docs.Where(x => x.Int("famid") == d.Int("famid")).ToList() : new List<Row> { d };
            var texts = scope.SelectMany(x => Texts(x, fields, lang)).ToList();
            bool hit = separated ? texts.Any(t => node.Matches(t)) : node.Matches(string.Join("\n", texts));
            if (hit) yield return d.Int("docid");
        }
    }

    static IEnumerable<string> Texts(Row doc, List<string> fields, string lang)
    {
        bool original = lang != "O", translated = lang is "O" or "I";
        if (original && fields.Contains("title")) yield return doc["title"];
        foreach (var ft in Data["fullTexts"].Where(f => f.Int("docid") == doc.Int("docid")))
            if (ft.Bool("mt") ? translated : original)
                foreach (var f in fields) yield return ft[f];
    }

    static bool IsOperator(string w) => Regex.IsMatch(w, @"^(and|or|not|near\d*|span\d*)$", RegexOptions.IgnoreCase);

    /// <summary>A word or phrase with the wildcards * (any letters) and ? (one letter).</summary>
    static Regex WordRegex(string words) =>
        new(@"\b" + string.Join(@"\W+", words.Split(' ', StringSplitOptions.RemoveEmptyEntries)
            .Select(w => Regex.Escape(w).Replace(@"\*", @"\w*").Replace(@"\?", @"\w"))) + @"(?!\w)", RegexOptions.IgnoreCase);

    /// <summary>A full-text query as a tree: terms, and operators and/or/not/near.</summary>
    sealed class QueryParser
    {
        readonly List<string> tokens;
        int pos;

        QueryParser(string query)
        {
            tokens = Regex.Matches(query ?? "", @"""[^""]*""?|[()]|[^\s()""]+").Select(m => m.Value).ToList();
        }

        public static Node Parse(string query)
        {
            var p = new QueryParser(query);
            if (p.tokens.Count == 0) throw new Exception("The query is empty");
            var node = p.Or();
            if (p.pos < p.tokens.Count) throw new Exception($"Unexpected \"{p.tokens[p.pos]}\" at word {p.pos + 1}");
            return node;
        }

        string? Peek => pos < tokens.Count ? tokens[pos] : null;

        Node Or()
        {
            var left = And();
            while (Peek is string t && t.Equals("or", StringComparison.OrdinalIgnoreCase))
            {
                pos++;
                left = new Node("or", left, And());
            }
            return left;
        }

        Node And()
        {
            var left = Unary();
            while (Peek is string t && t != ")" && !t.Equals("or", StringComparison.OrdinalIgnoreCase))
            {
                string op = "and";
                if (IsOperator(t)) { op = t.ToLowerInvariant(); pos++; }
                left = new Node(op, left, Unary());
            }
            return left;
        }

        Node Unary()
        {
            var t = Peek ?? throw new Exception("The query ends after an operator");
            pos++;
            if (t == "(")
            {
                var inner = Or();
                if (Peek != ")") throw new Exception("A bracket is not closed");
                pos++;
                return inner;
            }
            if (t == ")" || IsOperator(t)) throw new Exception($"Unexpected \"{t}\" at word {pos}");
            return new Node(t.Trim('"'));
        }
    }

    sealed class Node
    {
        public readonly string Op = "", Term = "";
        public readonly Node? Left, Right;
        readonly Regex? rx;

        public Node(string term) { Term = term; rx = WordRegex(term); }
        public Node(string op, Node left, Node right) { Op = op; Left = left; Right = right; }

        public bool Matches(string text) => Op switch
        {
            "" => rx!.IsMatch(text),
            "or" => Left!.Matches(text) || Right!.Matches(text),
            "not" => Left!.Matches(text) && !Right!.Matches(text),
            _ => Left!.Matches(text) && Right!.Matches(text),
        };
    }

    // ---- 188: query plan ----

    /// <summary>
    /// info{query, searchSeperated} -> SearchPlan: Search{idx, query} per term, then
    /// Operator{idx, r1, r2, operator} per operator (children first), or Error{text}.
    /// </summary>
    static Reply Explain(Request r)
    {
        var plan = new XElement("SearchPlan");
        try
        {
            var node = QueryParser.Parse(r.Info["query"]);
            var terms = new List<XElement>();
            var ops = new List<XElement>();
            int idx = 0;
            int Walk(Node n)
            {
                if (n.Op == "")
                {
                    terms.Add(new XElement("Search", new XElement("idx", ++idx), new XElement("query", n.Term)));
                    return idx;
                }
                int a = Walk(n.Left!), b = Walk(n.Right!);
                ops.Add(new XElement("Operator", new XElement("idx", 0), new XElement("r1", a), new XElement("r2", b), new XElement("operator", n.Op)));
                return -ops.Count;
            }
            Walk(node);
            // operators are numbered after the terms, in the order they are computed
            var number = new Dictionary<int, int>();
            for (int i = 0; i < ops.Count; i++)
            {
                number[-(i + 1)] = idx + i + 1;
                ops[i].Element("idx")!.Value = (idx + i + 1).ToString();
                foreach (var side in new[] { "r1", "r2" })
                    if (int.Parse(ops[i].Element(side)!.Value) is int v && v < 0) ops[i].Element(side)!.Value = number[v].ToString();
            }
            plan.Add(terms, ops);
        }
        catch (Exception ex)
        {
            plan.Add(new XElement("Error", ex.Message));
        }
        return Reply.Ok(plan.ToString(SaveOptions.DisableFormatting));
    }

    // ---- result tables ----

    /// <summary>The members of a result table.</summary>
    static List<int> TableMembers(int svrTabId, int user)
    {
        if (!Data["resultTables"].Any(t => t.Int("svrtabid") == svrTabId)) throw new Exception($"Result table {svrTabId} not found");
        return Data["resultMembers"].Where(m => m.Int("svrtabid") == svrTabId).Select(m => m.Int("memid")).ToList();
    }

    /// <summary>A result table of an earlier part of the same search (svrtab "RES_id").</summary>
    static IEnumerable<int> TempTable(XElement col, List<int> unlink, int user)
    {
        var name = Attr(col, "svrtab");
        if (!name.StartsWith("RES_") || !int.TryParse(name[4..], out var id)) throw new Exception($"Result table {name} not found");
        var members = TableMembers(id, user);
        if (Attr(col, "unlinkafter") is "true" or "1") unlink.Add(id);
        return MemberDocs(members);
    }

    static void DropTable(int id)
    {
        Data["resultTables"].RemoveAll(t => t.Int("svrtabid") == id && !t.Bool("saved"));
        Data["resultMembers"].RemoveAll(m => m.Int("svrtabid") == id && !Data["resultTables"].Any(t => t.Int("svrtabid") == id));
    }

    /// <summary>
    /// A result table of the hit documents: one row a member (its latest hit document), newest
    /// first; the reply with its counts and the first fetch rows.
    /// </summary>
    static string NewResult(int user, HashSet<int> hits, int fetch)
    {
        var docs = Docs.Where(d => hits.Contains(d.Int("docid"))).ToList();
        var members = docs.GroupBy(d => d.Int("memid"))
            .Select(g => g.OrderByDescending(d => d["pubdat"]).First())
            .OrderByDescending(d => d["pubdat"]).ThenBy(d => d.Int("memid")).ToList();
        int id = Math.Max(Data.NextId("resultTables", "svrtabid"), Data.NextId("resultMembers", "svrtabid"));
        Data["resultTables"].Add(new Row { ["svrtabid"] = id.ToString(), ["usrid"] = user.ToString(), ["saved"] = "0" });
        Data["resultMembers"].AddRange(members.Select(d => new Row { ["svrtabid"] = id.ToString(), ["memid"] = d["memid"], ["docid"] = d["docid"] }));
        return ResultDoc(id, user, 0, fetch, docs.Count);
    }

    static string ResultDoc(int id, int user, int min, int count, int docCount)
    {
        var rows = Data["resultMembers"].Where(m => m.Int("svrtabid") == id).ToList();
        var fams = rows.Select(m => Member(m)?.Int("famid") ?? 0).Distinct().Count();
        var info = new XElement("V", new XAttribute("svrtabid", id), new XAttribute("svrtab", "RES_" + id),
            new XAttribute("maxdoc", docCount), new XAttribute("maxmem", rows.Count), new XAttribute("maxfam", fams),
            new XAttribute("min", min));
        var result = new XElement("result");
        foreach (var m in rows.Skip(min).Take(count))
            if (Member(m) is Row d) result.Add(ResultRow(d, user));
        return new XElement("Search", new XElement("info", info), result).ToString(SaveOptions.DisableFormatting);
    }

    /// <summary>The document of a result row (its docid, else the member's latest document).</summary>
    static Row? Member(Row m) =>
        Docs.FirstOrDefault(d => d.Int("docid") == m.Int("docid") && m["docid"] != "")
        ?? Docs.Where(d => d.Int("memid") == m.Int("memid")).OrderByDescending(d => d["pubdat"]).FirstOrDefault();

    static XElement ResultRow(Row d, int user)
    {
        var prio = Data["priorities"].Where(p => p.Int("memid") == d.Int("memid")).OrderBy(p => p["prioFiled"]).FirstOrDefault();
        var granted = Docs.Where(x => x.Int("memid") == d.Int("memid") && x["kd"].StartsWith("B")).Select(x => x["pubdat"]).DefaultIfEmpty("").Min();
        var stat = Data["memberStatus"].FirstOrDefault(s => s.Int("usrid") == user && s.Int("memid") == d.Int("memid"));
        var cited = Data["citations"].Count(c => c.Int("citedMemid") == d.Int("memid"));
        return new XElement("V",
            new XAttribute("famid", d["famid"]), new XAttribute("memid", d["memid"]), new XAttribute("docid", d["docid"]),
            new XAttribute("cc", d["cc"]), new XAttribute("docno", d["docno"]), new XAttribute("kd", d["kd"]),
            new XAttribute("appcc", d["appcc"]), new XAttribute("appno", d["appno"]), new XAttribute("appkd", d["appkd"]),
            new XAttribute("filed", d["filed"]), new XAttribute("pubdat", d["pubdat"]), new XAttribute("granted", granted ?? ""),
            new XAttribute("priocc", prio?["prioCc"] ?? ""), new XAttribute("priono", prio?["prioNo"] ?? ""),
            new XAttribute("priofiled", prio?["prioFiled"] ?? ""), new XAttribute("rs", d["rs"]),
            new XAttribute("title", d["title"]), new XAttribute("applicant", d["applicant"]),
            new XAttribute("readstat", stat?["stat"] ?? "0"), new XAttribute("citfrw", cited));
    }

    // ---- 3: more rows ----

    /// <summary>par{min, cnt, svrtabid}: rows min to min+cnt; past the end "all data's read".</summary>
    static Reply More(Request r)
    {
        var par = r.Rows("par").FirstOrDefault() ?? throw new Exception("par is missing");
        int id = par.Int("svrtabid");
        var members = TableMembers(id, r.UserId);
        if (par.Int("min") >= members.Count) return new Reply(-1, "all data's read");
        var docs = MemberDocs(members).Count();
        return Reply.Ok(ResultDoc(id, r.UserId, par.Int("min"), par.Int("cnt"), docs));
    }

    // ---- 1/124: number search ----

    /// <summary>
    /// patSearchinfo{searchOptions} + patlist{cc, dn, kd}: 0 publication numbers (the kind when
    /// given); 1 publication, 2 application, 3 both numbers as patterns (* ?); 124 adds the
    /// families. Unknown numbers are left out.
    /// </summary>
    static Reply Numbers(Request r, bool withFamily)
    {
        int options = r.Rows("patSearchinfo").FirstOrDefault()?.Int("searchOptions") ?? 0;
        var hits = new HashSet<int>();
        foreach (var p in r.Rows("patlist"))
        {
            var rx = new Regex("^" + Regex.Escape(p["dn"].Trim()).Replace(@"\*", ".*").Replace(@"\?", ".") + "$", RegexOptions.IgnoreCase);
            foreach (var d in Docs)
            {
                bool pub = d["cc"].Equals(p["cc"].Trim(), StringComparison.OrdinalIgnoreCase) && rx.IsMatch(d["docno"])
                    && (options != 0 || p["kd"].Trim() == "" || d["kd"].Equals(p["kd"].Trim(), StringComparison.OrdinalIgnoreCase));
                bool app = d["appcc"].Equals(p["cc"].Trim(), StringComparison.OrdinalIgnoreCase) && rx.IsMatch(d["appno"]);
                if (options == 2 ? app : options == 3 ? pub || app : pub) hits.Add(d.Int("docid"));
            }
        }
        if (withFamily) hits = WithFamilies(hits);
        return Reply.Ok(NewResult(r.UserId, hits, 100));
    }

    // ---- 7: name lookup ----

    /// <summary>
    /// &lt;search&gt;&lt;cnd&gt;&lt;brk&gt;&lt;col val="ass|assorg|inv"&gt;&lt;val val="text"/&gt;: the
    /// applicants (Result{auid, ass}) or inventors (Result{iuid, inv}) whose name holds every word.
    /// </summary>
    static Reply Lookup(Request r)
    {
        var col = Dialect.Parse(r.Text)?.Descendants().FirstOrDefault(e => e.Name.LocalName.Equals("col", StringComparison.OrdinalIgnoreCase))
                  ?? throw new Exception("The lookup has no column");
        var kind = Attr(col, "val").ToLowerInvariant();
        var text = string.Join(" ", col.Elements().Select(v => Attr(v, "val")));
        var t = new Tables();
        t.Table("Result");
        var words = Words(text);
        if (kind == "inv")
        {
            foreach (var i in Data["patentInventors"].Where(i => words.All(w => Like(i["name"], w))).GroupBy(i => i["iuid"]).Select(g => g.First()))
                t.Row("Result", ("iuid", i["iuid"]), ("inv", i["name"]));
        }
        else
        {
            var names = kind == "assorg" ? Data["applicants"].Where(a => !Data["applicantTerms"].Any(x => x.Int("auid") == a.Int("auid")))
                                         : Data["applicants"].Where(a => Data["applicantTerms"].Any(x => x.Int("auid") == a.Int("auid")));
            foreach (var a in names.Where(a => words.Count > 0 && words.All(w => Like(a["name"], w))))
                t.Row("Result", ("auid", a["auid"]), ("ass", a["name"]));
        }
        return Reply.Ok(t);
    }
}
