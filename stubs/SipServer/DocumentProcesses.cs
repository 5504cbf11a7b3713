// SipServer (stand-in for the program's server): document texts from the data file's tables patents
// (title, lg, applicant), fullTexts (docid, lg, mt = machine translation, title, abst, clm, dsc) and
// citations; 128 also reads patentInventors, memberClasses, folders and docComments as the other
// processes keep them. 128: document data by flags (041_VelneZa/src/DocDataDownload/DataDownloader.vb);
// 130: translation (041_VelneZa/src/ServerDocTranslation.vb), no translation service here;
// 115: word list (041_VelneZa/src/WordList.vb).
using System.Text.RegularExpressions;
using static SipServer.Server;

namespace SipServer;

static class DocumentProcesses
{
    public static void Register()
    {
        Handlers[128] = DocData;
        Handlers[130] = Translation;
        Handlers[115] = WordList;
    }

    static IEnumerable<Row> Docs => Data["patents"];

    static Row? Doc(int docId) => Docs.FirstOrDefault(d => d.Int("docid") == docId);

    static bool Same(string a, string b) => string.Equals(a, b, StringComparison.OrdinalIgnoreCase);

    /// <summary>Text parts by DownloadParameter flag and TextType number: field of fullTexts, reply table.</summary>
    static readonly (int Flag, int Type, string Field, string Table)[] Parts =
        { (2, 1, "title", "Title"), (4, 2, "abst", "Abstract"), (8, 3, "clm", "Claims"), (16, 4, "dsc", "Description") };

    /// <summary>The texts of a part of a document: the title of patents, then the rows of fullTexts.</summary>
    static IEnumerable<Row> Texts(int docId, string field)
    {
        var doc = Doc(docId);
        if (field == "title" && doc != null && doc["title"] != "")
            yield return new Row { ["lg"] = doc["lg"], ["title"] = doc["title"] };
        foreach (var t in Data["fullTexts"].Where(t => t.Int("docid") == docId && t[field] != ""))
            yield return t;
    }

    /// <summary>
    /// 128: Info{lng} + DocList{docId, parameter (DownloadParameter flags)} -> per asked flag a table
    /// of the documents asking it: Title/Abstract/Claims/Description{docId, title|abst|clm|dsc, lg,
    /// isMt, orgCC, orgDocNo, orgKd, orgLg} in the language lng where the document has it, else in
    /// its first; a document without the text takes that of its family's first member with it
    /// (org* name that member). Applicant{docId, auId, ass}, Family{famId, memId, docId, cc, docNo,
    /// kd, filed, pubDat, rs, appcc, appno, appkd, memStat} of the whole families,
    /// Biblio{docId, pubDat, filed, rs, prio*, app*, fwdCit (citing members)}, FullTextLG{docId, t, lg},
    /// Inventor{docId, iuId, inv} (patentInventors), IPC/CPC{docId, itId} (the member's
    /// memberClasses by their catalogue type: 1 IPC, 8 CPC), Segment{docId, sgtId, sgtTxt, sgtPath}
    /// (Segment or SegmentAssignment: the folders the user may read that hold the member, or its
    /// family where the folder is not member based; the path from the top folder, joined by "\"),
    /// and for DocCmtStat CmtStatusList and the DocCommentList of the families' documents (as 127).
    /// </summary>
    static Reply DocData(Request r)
    {
        string lng = r.Rows("Info").FirstOrDefault()?["lng"] ?? "";
        var asked = r.Rows("DocList").Select(d => (Doc: Doc(d.Int("docId")), Flags: d.Int("parameter"))).Where(d => d.Doc != null).ToList();
        IEnumerable<Row> With(int flag) => asked.Where(a => (a.Flags & flag) != 0).Select(a => a.Doc!).Distinct();
        var t = new Tables();
        foreach (var (flag, _, field, table) in Parts)
            foreach (var d in With(flag))
            {
                var source = d;
                var texts = Texts(d.Int("docid"), field).ToList();
                if (texts.Count == 0)
                {
                    source = Docs.Where(m => m.Int("famid") == d.Int("famid")).FirstOrDefault(m => Texts(m.Int("docid"), field).Any());
                    if (source == null) continue;
                    texts = Texts(source.Int("docid"), field).ToList();
                }
                var text = texts.FirstOrDefault(x => Same(x["lg"], lng)) ?? texts[0];
                bool own = source == d;
                t.Row(table, ("docId", d["docid"]), (field, text[field]), ("lg", text["lg"]), ("isMt", text.Bool("mt")),
                    ("orgCC", own ? "" : source["cc"]), ("orgDocNo", own ? "" : source["docno"]), ("orgKd", own ? "" : source["kd"]),
                    ("orgLg", own ? "" : text["lg"]));
            }
        var applicants = Docs.Select(d => d["applicant"]).Distinct().ToList();
        foreach (var d in With(32).Where(d => d["applicant"] != ""))
            t.Row("Applicant", ("docId", d["docid"]), ("auId", applicants.IndexOf(d["applicant"]) + 1), ("ass", d["applicant"]));
        foreach (var f in With(256).Select(d => d.Int("famid")).Distinct())
            foreach (var m in Docs.Where(m => m.Int("famid") == f))
                t.Row("Family", ("famId", f), ("memId", m["memid"]), ("docId", m["docid"]), ("cc", m["cc"]), ("docNo", m["docno"]),
                    ("kd", m["kd"]), ("filed", m["filed"]), ("pubDat", m["pubdat"]), ("rs", m.Int("rs")), ("appcc", m["appcc"]),
                    ("appno", m["appno"]), ("appkd", m["appkd"]), ("memStat", Data["memberStatus"].FirstOrDefault(s =>
                        s.Int("usrid") == r.UserId && s.Int("memid") == m.Int("memid"))?.Int("stat") ?? 0));
        foreach (var d in With(512))
        {
            var prio = Data["priorities"].Where(p => p.Int("memid") == d.Int("memid")).OrderBy(p => p["prioFiled"]).FirstOrDefault() ?? new Row();
            t.Row("Biblio", ("docId", d["docid"]), ("pubDat", d["pubdat"]), ("filed", d["filed"]), ("rs", d.Int("rs")),
                ("priocc", prio["prioCc"]), ("priono", prio["prioNo"]), ("priokd", prio["prioKd"]), ("priofiled", prio["prioFiled"]),
                ("appCC", d["appcc"]), ("appNo", d["appno"]), ("appKD", d["appkd"]),
                ("fwdCit", Data["citations"].Count(c => c.Int("citedMemid") == d.Int("memid"))));
        }
        foreach (var d in With(64))
            foreach (var i in Data["patentInventors"].Where(i => i.Int("docid") == d.Int("docid")))
                t.Row("Inventor", ("docId", d["docid"]), ("iuId", i["iuid"]), ("inv", i["name"]));
        foreach (var d in With(128))
            foreach (var c in Data["memberClasses"].Where(c => c.Int("memid") == d.Int("memid")))
            {
                int type = Data["ipcClasses"].FirstOrDefault(x => x.Int("clsid") == c.Int("clsid"))?.Int("type") ?? 0;
                if ((type & 1) != 0) t.Row("IPC", ("docId", d["docid"]), ("itId", c["clsid"]));
                if ((type & 8) != 0) t.Row("CPC", ("docId", d["docid"]), ("itId", c["clsid"]));
            }
        foreach (var d in With(2048).Union(With(65536)))
            foreach (var f in Data["folders"].Where(f => FolderProcesses.Rights(f.Int("id"), r.UserId) > 0 && Data["folderPatents"].Any(p =>
                         p["sgtid"] == f["id"] && (f.Bool("isMemberBased") ? p.Int("memid") == d.Int("memid") : p.Int("famid") == d.Int("famid")))))
                t.Row("Segment", ("docId", d["docid"]), ("sgtId", f["id"]), ("sgtTxt", f["txt"]), ("sgtPath", FolderPath(f)));
        if (With(4096).Any())
        {
            var fams = With(4096).Select(d => d.Int("famid")).ToHashSet();
            var famDocs = Docs.Where(m => fams.Contains(m.Int("famid"))).Select(m => m.Int("docid")).ToHashSet();
            DocCommentProcesses.StatusList(t);
            DocCommentProcesses.CommentList(t, Data["docComments"].Where(c => famDocs.Contains(c.Int("docid"))));
        }
        foreach (var d in With(16384))
            foreach (var (_, type, field, _) in Parts)
                foreach (var lg in Texts(d.Int("docid"), field).Select(x => x["lg"]).Distinct(StringComparer.OrdinalIgnoreCase))
                    t.Row("FullTextLG", ("docId", d["docid"]), ("t", type), ("lg", lg));
        return Reply.Ok(t);
    }

    /// <summary>A folder's path: the names from the top folder down to it, joined by "\".</summary>
    static string FolderPath(Row f)
    {
        var parent = Data["folders"].FirstOrDefault(p => p.Int("id") == f.Int("parid"));
        return parent == null ? f["txt"] : FolderPath(parent) + "\\" + f["txt"];
    }

    /// <summary>
    /// 130: info{docid, lng, title, abst, clm, dsc (parts asked)} -> info{status, errMsg} +
    /// FullText{title, abst, clm, dsc, titleIsMt, ...}. There is no translation service: the parts
    /// come from the texts the data holds in lng (status 1), else status 0 with the reason, which
    /// ends the client's polling.
    /// </summary>
    static Reply Translation(Request r)
    {
        var info = r.Info;
        string lng = info["lng"];
        var t = new Tables();
        var full = new List<(string, object?)>();
        var missing = new List<string>();
        foreach (var (_, _, field, table) in Parts.Where(p => info.Bool(p.Field)))
        {
            var text = Texts(info.Int("docid"), field).FirstOrDefault(x => Same(x["lg"], lng));
            if (text == null) missing.Add(table);
            else full.AddRange(new (string, object?)[] { (field, text[field]), (field + "IsMt", text.Bool("mt")) });
        }
        t.Row("info", ("status", missing.Count == 0),
            ("errMsg", missing.Count == 0 ? "" : $"No machine translation service: {string.Join(", ", missing)} not available in {lng.ToUpper()}"));
        if (missing.Count == 0) t.Row("FullText", full.ToArray());
        return Reply.Ok(t);
    }

    /// <summary>
    /// 115: WordListParams{srchWord (lower case; * any letters, ? one letter; without them the
    /// beginning of words)} -> Total{Cnt} (words found) + WordList{Word, Cnt (occurrences in all texts)}.
    /// </summary>
    static Reply WordList(Request r)
    {
        string word = r.Rows("WordListParams").FirstOrDefault()?["srchWord"].Trim() ?? "";
        var pattern = "^" + Regex.Escape(word).Replace(@"\*", ".*").Replace(@"\?", ".") + (word.IndexOfAny(new[] { '*', '?' }) < 0 ? ".*" : "") + "$";
        var counts = Docs.Select(d => d["title"])
            .Concat(Data["fullTexts"].SelectMany(x => new[] { x["title"], x["abst"], x["clm"], x["dsc"] }))
            .SelectMany(s => Regex.Matches(s.ToLowerInvariant(), @"[\p{L}\p{N}]+").Select(m => m.Value))
            .Where(w => Regex.IsMatch(w, pattern))
            .GroupBy(w => w).OrderBy(g => g.Key, StringComparer.Ordinal).ToList();
        var t = new Tables().Row("Total", ("Cnt", counts.Count));
        foreach (var g in counts)
            t.Row("WordList", ("Word", g.Key), ("Cnt", g.Count()));
        return Reply.Ok(t);
    }
}
