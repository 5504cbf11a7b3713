// SipServer (stand-in for the program's server): the analysis counts of the charts and top lists of
// 003_ChartCreator, as the requests of 041_VelneZa/src/SpecificClasses/Analyse/*,
// ServerTopEvaluation.vb and 003's TopApplicantsPerYear/TopAppBuilder*/TopCountriesPerYear ask.
// A request names a result table par{svrtabid} (its members in resultMembers), optionally only the
// chosen members of it (useSelMem, selMem{memId}); memBased counts members, else families (with
// all their members). The year of a member is taken from the date the DateType table names (filed
// when none: isFiled, isPubDat, isGranted, isPrio, isFirstPubdat), the year of a family is its
// earliest member's. Data tables: countryCodes{ccid, cc} (the ids of the client's const.xml),
// ipcClasses{clsid, parid, lvl, type} (the client's classification catalogue; type bits 1 IPC,
// 8 CPC), memberClasses{memid, clsid}; documents, priorities, applicants, folders and comments as
// the other processes keep them.
// 138 top countries, 139 top folders, 140 patents per year, 141 top applicants, 142 applicants per
// year, 144 evaluations, 145 legal status, 152 top classes.
using System.Xml.Linq;
using static SipServer.Server;

namespace SipServer;

static class AnalysisProcesses
{
    public static void Register()
    {
        Handlers[138] = TopCountries;
        Handlers[139] = TopFolders;
        Handlers[140] = PerYear;
        Handlers[141] = TopApplicants;
        Handlers[142] = ApplicantsPerYear;
        Handlers[144] = Evaluations;
        Handlers[145] = LegalStatus;
        Handlers[152] = TopClasses;
    }

    static Row Par(Request r) => r.Rows("par").FirstOrDefault() ?? new Row();

    static List<Row> DocsOf(IEnumerable<int> mems)
    {
        var set = mems.ToHashSet();
        return Data["patents"].Where(d => set.Contains(d.Int("memid"))).ToList();
    }

    static List<int> FamilyMembers(int famId) =>
        Data["patents"].Where(d => d.Int("famid") == famId).Select(d => d.Int("memid")).Distinct().ToList();

    /// <summary>
    /// The units a request counts: each member of the table (or of its chosen members) with itself,
    /// or each family of them with all its members; unit id -> member ids.
    /// </summary>
    static Dictionary<int, List<int>> Units(Request r, Row par)
    {
        var mems = Data["resultMembers"].Where(m => m["svrtabid"] == par["svrtabid"]).Select(m => m.Int("memid")).Distinct().ToList();
        if (par.Bool("useSelMem"))
        {
            var sel = r.Rows("selMem").Select(m => m.Int("memId")).ToHashSet();
            mems = mems.Where(sel.Contains).ToList();
        }
        return Group(mems, par.Bool("memBased"));
    }

    static Dictionary<int, List<int>> Group(IEnumerable<int> mems, bool memBased)
    {
        if (memBased) return mems.Distinct().ToDictionary(m => m, m => new List<int> { m });
        return DocsOf(mems).Select(d => d.Int("famid")).Distinct().ToDictionary(f => f, FamilyMembers);
    }

    /// <summary>All units of the data, for the counts over all patents.</summary>
    static Dictionary<int, List<int>> AllUnits(bool memBased) =>
        Group(Data["patents"].Select(d => d.Int("memid")), memBased);

    // ---- dates ----

    static int Year(string date) => date.Length >= 4 && int.TryParse(date[..4], out var y) ? y : 0;

    static string Min(IEnumerable<string> dates) => dates.Where(d => d != "").DefaultIfEmpty("").Min()!;

    /// <summary>The field of the request's DateType table that is set, "isFiled" when none is.</summary>
    static string DateType(Request r)
    {
        var row = r.Rows("DateType").FirstOrDefault();
        foreach (var f in new[] { "isFiled", "isPubDat", "isGranted", "isPrio", "isFirstPubdat" })
            if (row != null && row.Bool(f)) return f;
        return "isFiled";
    }

    static string MemberDate(int mem, string type)
    {
        var docs = DocsOf(new[] { mem });
        switch (type)
        {
            case "isPubDat": return Min(docs.Select(d => d["pubdat"]));
            case "isGranted": return Min(docs.Where(d => d.Int("rs") == 4).Select(d => d["pubdat"]));
            case "isPrio":
                var prio = Min(Data["priorities"].Where(p => p.Int("memid") == mem).Select(p => p["prioFiled"]));
                return prio != "" ? prio : Min(docs.Select(d => d["filed"]));
            case "isFirstPubdat":
                var fams = docs.Select(d => d.Int("famid")).ToHashSet();
                return Min(Data["patents"].Where(d => fams.Contains(d.Int("famid"))).Select(d => d["pubdat"]));
            default: return Min(docs.Select(d => d["filed"]));
        }
    }

    /// <summary>The year of a unit: its earliest member's (0 when none has the date).</summary>
    static int UnitYear(List<int> mems, string type) => Year(Min(mems.Select(m => MemberDate(m, type))));

    static List<int> Years(Row par) =>
        par.Int("endYear") >= par.Int("startYear") ? Enumerable.Range(par.Int("startYear"), par.Int("endYear") - par.Int("startYear") + 1).ToList() : new List<int>();

    /// <summary>The units within the period of the request, with their years.</summary>
    static Dictionary<int, int> UnitYears(Dictionary<int, List<int>> units, Request r, Row par)
    {
        string type = DateType(r);
        var years = Years(par).ToHashSet();
        return units.Select(u => (u.Key, Year: UnitYear(u.Value, type))).Where(u => years.Contains(u.Year)).ToDictionary(u => u.Key, u => u.Year);
    }

    // ---- 138: top countries ----

    /// <summary>actionId 3: application countries, 4: priority countries, 5: publication countries.</summary>
    static HashSet<int> Countries(List<int> mems, int action)
    {
        IEnumerable<string> ccs = action switch
        {
            4 => Data["priorities"].Where(p => mems.Contains(p.Int("memid"))).Select(p => p["prioCc"]),
            5 => DocsOf(mems).Select(d => d["cc"]),
            _ => DocsOf(mems).Select(d => d["appcc"]),
        };
        var ids = ccs.ToHashSet(StringComparer.OrdinalIgnoreCase);
        return Data["countryCodes"].Where(c => ids.Contains(c["cc"])).Select(c => c.Int("ccid")).ToHashSet();
    }

    /// <summary>
    /// The ten countries with the most units: topCc{cc, cnt}; with useYears, in the period, and one
    /// RN table "years" a year with a row (ccId, cnt) for each of them.
    /// </summary>
    static Reply TopCountries(Request r)
    {
        var par = Par(r);
        var units = Units(r, par);
        int action = par.Int("actionId");
        if (!par.Bool("useYears"))
        {
            var t = new Tables();
            t.Table("topCc");
            foreach (var c in Count(units.Values.Select(m => Countries(m, action))).Take(10)) t.Row("topCc", ("cc", c.Key), ("cnt", c.Value));
            return Reply.Ok(t);
        }
        var inPeriod = UnitYears(units, r, par);
        var perUnit = inPeriod.Keys.ToDictionary(u => u, u => Countries(units[u], action));
        var top = Count(perUnit.Values).Take(10).Select(c => c.Key).ToList();
        var rn = new XElement("RN");
        foreach (var year in Years(par))
            rn.Add(new XElement("years", top.Select(cc => new XElement("Row", new XElement("ccId", cc),
                new XElement("cnt", perUnit.Count(u => inPeriod[u.Key] == year && u.Value.Contains(cc)))))));
        return Reply.Ok(rn.ToString(SaveOptions.DisableFormatting));
    }

    /// <summary>How many of the sets hold each key, most first (ties by key).</summary>
    static List<KeyValuePair<int, int>> Count(IEnumerable<IEnumerable<int>> sets) =>
        sets.SelectMany(s => s.Distinct()).GroupBy(k => k).Select(g => new KeyValuePair<int, int>(g.Key, g.Count()))
            .OrderByDescending(k => k.Value).ThenBy(k => k.Key).ToList();

    // ---- 139: top folders ----

    /// <summary>
    /// The sub-folders of par{segmentId} (the folder itself when it has none) with their families
    /// (folderPatents). useSimple: topSegm rows (name, id, count, dead, published, granted, utility
    /// model); else topSegm{sgtId, year, famCnt, sgtNme} for each year of the period.
    /// </summary>
    static Reply TopFolders(Request r)
    {
        int id = Par(r).Int("segmentId");
        var anl = r.Rows("segAnl").FirstOrDefault() ?? new Row();
        if (FolderProcesses.Rights(id, r.UserId) < 1) throw new Exception($"No permission for folder {id}");
        var folders = Data["folders"].Where(f => f.Int("parid") == id).ToList();
        if (folders.Count == 0) folders = Data["folders"].Where(f => f.Int("id") == id).ToList();
        var t = new Tables();
        t.Table("topSegm");
        foreach (var f in folders)
        {
            var fams = Data["folderPatents"].Where(p => p["sgtid"] == f["id"]).Select(p => p.Int("famid")).Distinct()
                .ToDictionary(fam => fam, FamilyMembers);
            if (anl.Bool("useSimple"))
            {
                var status = fams.Values.Select(Status).ToList();
                t.Row("topSegm", ("sgtNme", f["txt"]), ("sgtId", f["id"]), ("famCnt", fams.Count), ("dead", status.Count(s => s == "Dead")),
                    ("published", status.Count(s => s == "Published")), ("granted", status.Count(s => s == "Granted")), ("utility", status.Count(s => s == "Utility")));
                continue;
            }
            var years = UnitYears(fams, r, anl);
            foreach (var year in Years(anl))
                t.Row("topSegm", ("sgtId", f["id"]), ("year", year), ("famCnt", years.Values.Count(y => y == year)), ("sgtNme", f["txt"]));
        }
        return Reply.Ok(t);
    }

    // ---- 140: patents per year ----

    /// <summary>topYears{year, cnt}: the units of each year of the period.</summary>
    static Reply PerYear(Request r)
    {
        var par = Par(r);
        var years = UnitYears(Units(r, par), r, par);
        var t = new Tables();
        t.Table("topYears");
        foreach (var year in Years(par)) t.Row("topYears", ("year", year), ("cnt", years.Values.Count(y => y == year)));
        return Reply.Ok(t);
    }

    // ---- 141, 142: applicants ----

    /// <summary>
    /// The applicant groups a request ranks, id -> (name, original applicants): the normalised
    /// applicants of the program's grouping (applicantTerms), or with isUserAss the user's own groups
    /// and those their network shares (applicantGroups).
    /// </summary>
    static Dictionary<int, (string Name, HashSet<int> Auids)> ApplicantGroups(Request r, Row par)
    {
        if (!par.Bool("isUserAss"))
            return Data["applicantTerms"].ToDictionary(t => t.Int("atid"), t => (t["name"],
                Data["termApplicants"].Where(a => a["atid"] == t["atid"]).Select(a => a.Int("auid")).ToHashSet()));
        int tree = SessionProcesses.User(r.UserId).Int("treeid");
        return Data["applicantGroups"].Where(g => g.Int("usrid") == r.UserId || (g.Int("pms") == 1 && SessionProcesses.User(g.Int("usrid")).Int("treeid") == tree))
            .ToDictionary(g => g.Int("agid"), g => (g["name"],
                Data["applicantGroupMembers"].Where(m => m["agid"] == g["agid"]).Select(m => m.Int("auid")).ToHashSet()));
    }

    static HashSet<int> Applicants(List<int> mems)
    {
        var docs = DocsOf(mems).Select(d => d.Int("docid")).ToHashSet();
        return Data["patentApplicants"].Where(p => docs.Contains(p.Int("docid"))).Select(p => p.Int("auid")).ToHashSet();
    }

    static int CountWith(IEnumerable<HashSet<int>> unitApplicants, HashSet<int> auids) => unitApplicants.Count(a => a.Overlaps(auids));

    /// <summary>
    /// RN/topapp rows (id, name, count) of the groups with units in the table (with useYears, in the
    /// period), most first, at most maxCnt when above 0; the program's groups add the count in all
    /// patents.
    /// </summary>
    static Reply TopApplicants(Request r)
    {
        var par = Par(r);
        var units = Units(r, par);
        if (par.Bool("useYears")) units = UnitYears(units, r, par).Keys.ToDictionary(u => u, u => units[u]);
        var inTable = units.Values.Select(Applicants).ToList();
        var all = AllUnits(par.Bool("memBased")).Values.Select(Applicants).ToList();
        var groups = ApplicantGroups(r, par).Select(g => (Id: g.Key, g.Value.Name, Count: CountWith(inTable, g.Value.Auids), g.Value.Auids))
            .Where(g => g.Count > 0).OrderByDescending(g => g.Count).ThenBy(g => g.Name).ToList();
        if (par.Int("maxCnt") > 0) groups = groups.Take(par.Int("maxCnt")).ToList();
        var t = new Tables();
        t.Table("topapp");
        foreach (var g in groups)
        {
            if (par.Bool("isUserAss")) t.Row("topapp", ("id", g.Id), ("name", g.Name), ("cnt", g.Count));
            else t.Row("topapp", ("id", g.Id), ("name", g.Name), ("cnt", g.Count), ("maxcnt", CountWith(all, g.Auids)));
        }
        return Reply.Ok(t);
    }

    /// <summary>One RN table an applicant group of apps{id}, with a row (name, id, year, count) for each year of the period.</summary>
    static Reply ApplicantsPerYear(Request r)
    {
        var par = Par(r);
        var units = Units(r, par);
        var years = UnitYears(units, r, par);
        var groups = ApplicantGroups(r, par);
        var rn = new XElement("RN");
        foreach (var id in r.Rows("apps").Select(a => a.Int("id")))
        {
            if (!groups.TryGetValue(id, out var g)) continue;
            var withApp = years.Keys.Where(u => Applicants(units[u]).Overlaps(g.Auids)).ToList();
            rn.Add(new XElement("app", Years(par).Select(y => new XElement("Row", new XElement("name", g.Name), new XElement("id", id),
                new XElement("year", y), new XElement("cnt", withApp.Count(u => years[u] == y))))));
        }
        return Reply.Ok(rn.ToString(SaveOptions.DisableFormatting));
    }

    // ---- 144: evaluations ----

    /// <summary>The evaluations (statuses of the document comments) of a family's members.</summary>
    static HashSet<string> FamilyEvaluations(int famId)
    {
        var mems = FamilyMembers(famId).ToHashSet();
        var ids = Data["docComments"].Where(c => mems.Contains(c.Int("memid"))).Select(c => c["statid"]).ToHashSet();
        return Data["DocCommentStatus"].Where(s => ids.Contains(s["ID"])).Select(s => s["Description"]).ToHashSet();
    }

    /// <summary>
    /// The families of the table: getMemIds gives fams{famid[, prio (year)]}; else topEv rows
    /// (count, year, evaluation) of the families with each evaluation, per year of the period with
    /// useYears (year 0 without). Without a table, par{isYear} with famPrio{famId, prio} or
    /// fam{famId} names the families.
    /// </summary>
    static Reply Evaluations(Request r)
    {
        var par = Par(r);
        var t = new Tables();
        Dictionary<int, int> famYears;
        if (par["svrtabid"] == "")
        {
            famYears = par.Bool("isYear")
                ? r.Rows("famPrio").GroupBy(f => f.Int("famId")).ToDictionary(f => f.Key, f => f.First().Int("prio"))
                : r.Rows("fam").Select(f => f.Int("famId")).Distinct().ToDictionary(f => f, f => 0);
        }
        else
        {
            par["memBased"] = "0";
            var units = Units(r, par);
            famYears = par.Bool("useYears") ? UnitYears(units, r, par) : units.Keys.ToDictionary(f => f, f => 0);
            if (par.Bool("getMemIds"))
            {
                t.Table("fams");
                foreach (var f in famYears)
                    if (par.Bool("useYears")) t.Row("fams", ("famid", f.Key), ("prio", f.Value)); else t.Row("fams", ("famid", f.Key));
                return Reply.Ok(t);
            }
        }
        t.Table("topEv");
        foreach (var g in famYears.SelectMany(f => FamilyEvaluations(f.Key).Select(e => (Eval: e, Year: f.Value)))
                     .GroupBy(e => e).OrderBy(g => g.Key.Eval).ThenBy(g => g.Key.Year))
            t.Row("topEv", ("cnt", g.Count()), ("year", g.Key.Year), ("eval", g.Key.Eval));
        return Reply.Ok(t);
    }

    // ---- 145: legal status ----

    /// <summary>
    /// The legal status of a unit from its documents' rs (LSType: 2 published, 4 granted, 8 dead,
    /// 16 utility model): a member's latest document, a family's best member (granted, utility
    /// model, published, dead); "" when not specified.
    /// </summary>
    static string Status(List<int> mems)
    {
        var statuses = mems.Select(m => DocsOf(new[] { m }).OrderByDescending(d => d["pubdat"]).FirstOrDefault()?.Int("rs") switch
        {
            2 => "Published",
            4 => "Granted",
            8 => "Dead",
            16 => "Utility",
            _ => "",
        }).ToList();
        return new[] { "Granted", "Utility", "Published", "Dead" }.FirstOrDefault(statuses.Contains) ?? "";
    }

    /// <summary>topRs{Published, Granted, Dead, Utility}: the units of the table in each status.</summary>
    static Reply LegalStatus(Request r)
    {
        var status = Units(r, Par(r)).Values.Select(Status).ToList();
        var t = new Tables();
        t.Row("topRs", ("Published", status.Count(s => s == "Published")), ("Granted", status.Count(s => s == "Granted")),
            ("Dead", status.Count(s => s == "Dead")), ("Utility", status.Count(s => s == "Utility")));
        return Reply.Ok(t);
    }

    // ---- 152: top classes ----

    static Row? Class(int id) => Data["ipcClasses"].FirstOrDefault(c => c.Int("clsid") == id);

    /// <summary>A class at level lvl: its parent of that level when it lies deeper (as it is for 0).</summary>
    static int AtLevel(int id, int lvl)
    {
        for (var c = Class(id); c != null && lvl > 0 && c.Int("lvl") > lvl; c = Class(c.Int("parid"))) id = c.Int("parid");
        return id;
    }

    /// <summary>The classes of a unit's members of the type (1 IPC, 8 CPC), at the level asked.</summary>
    static HashSet<int> Classes(List<int> mems, int type, int lvl) =>
        Data["memberClasses"].Where(m => mems.Contains(m.Int("memid")) && ((Class(m.Int("clsid"))?.Int("type") ?? 0) & type) != 0)
            .Select(m => AtLevel(m.Int("clsid"), lvl)).ToHashSet();

    /// <summary>
    /// par{action 0 IPC, 1 CPC, 2 IPC per year, 3 CPC per year, clsLvl, range}: the classes with the
    /// most units, at most range when above 0, as topcls{clsid, cnt, maxcnt} (maxcnt: the units of
    /// all patents in the class) or topcls{clsid, year, cnt} for each year of the period. For CPC,
    /// class 0 counts the units without a CPC class.
    /// </summary>
    static Reply TopClasses(Request r)
    {
        var par = Par(r);
        int action = par.Int("action"), lvl = par.Int("clsLvl"), type = action % 2 == 0 ? 1 : 8;
        bool perYear = action >= 2;
        var units = Units(r, par);
        Dictionary<int, int>? years = null;
        if (perYear)
        {
            years = UnitYears(units, r, par);
            units = years.Keys.ToDictionary(u => u, u => units[u]);
        }
        var classes = units.ToDictionary(u => u.Key, u => Classes(u.Value, type, lvl));
        if (type == 8) foreach (var u in classes.Where(c => c.Value.Count == 0)) u.Value.Add(0);
        var top = Count(classes.Values);
        if (par.Int("range") > 0) top = top.Take(par.Int("range")).ToList();
        var t = new Tables();
        t.Table("topcls");
        if (!perYear)
        {
            var all = AllUnits(par.Bool("memBased")).Values.Select(m => Classes(m, type, lvl)).ToList();
            foreach (var c in top)
                t.Row("topcls", ("clsid", c.Key), ("cnt", c.Value), ("maxcnt", c.Key == 0 ? c.Value : all.Count(s => s.Contains(c.Key))));
        }
        else
        {
            foreach (var c in top)
                foreach (var year in Years(par))
                    t.Row("topcls", ("clsid", c.Key), ("year", year), ("cnt", classes.Count(u => years![u.Key] == year && u.Value.Contains(c.Key))));
        }
        return Reply.Ok(t);
    }
}
