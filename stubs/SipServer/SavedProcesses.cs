// SipServer (stand-in for the program's server): saved searches and saved result lists, kept in the
// data file's tables searches, searchRels, searchPms and resultTables, resultMembers, resultPms,
// publishUsers.
// 118: saved searches (016_InGlobSearch/src/SearchManager6.vb, 041_VelneZa/src/GlobalSearch/*);
// 16, 17, 23, 24, 106: result lists (041_VelneZa/src/ResultSet/SBO_ResultSet.server.vb);
// 17 with a srchId: where a saved search is used (032_SearchArea/src/SearchIO.vb GetSearchInfo);
// 18-21: publishing result lists (032_SearchArea/src/FormPublishResultSet.vb, ServerUserChecker.vb,
// 005_DownloadArea/src/ServerUserChecker_Unused.vb).
using static SipServer.Server;

namespace SipServer;

static class SavedProcesses
{
    public static void Register()
    {
        Handlers[118] = Searches;
        Handlers[17] = r => r.Info["srchId"] != "" ? SearchUsage(r) : ResultOverview(r);
        Handlers[23] = SaveResult;
        Handlers[16] = AppendResult;
        Handlers[24] = RenameResult;
        Handlers[106] = RemoveResult;
        Handlers[18] = SetResultRight;
        Handlers[19] = AddPublishUser;
        Handlers[20] = UsersByName;
        Handlers[21] = PublishInfo;
    }

    static string Now => DateTime.Now.ToString("yyyyMMddHHmmss");

    static Row? UserRow(int id) => Data["users"].FirstOrDefault(u => u.Int("usrid") == id);

    static string UserName(int id) => UserRow(id)?["usrnme"] ?? "";

    static void UserFields(Tables t, string table, Row u) =>
        t.Row(table, ("usrnme", u["usrnme"]), ("usrid", u["usrid"]), ("prenme", u["prename"]), ("nme", u["name"]),
            ("cmpnme", u["company"]), ("email", u["email"]));

    // ---- 118: saved searches. Rights: the owner 4, others as in searchPms (1 read, 2 write). ----

    static Row? Search(int id) => Data["searches"].FirstOrDefault(s => s.Int("id") == id);

    static int Right(Row s, int user) => s.Int("owner") == user ? 4 :
        Data["searchPms"].Where(p => p.Int("srchId") == s.Int("id") && p.Int("usrid") == user).Select(p => p.Int("pms")).FirstOrDefault();

    static Row SearchFor(int id, int user, int right)
    {
        var s = Search(id) ?? throw new Exception($"Search {id} not found");
        if (Right(s, user) < right) throw new Exception($"No permission for search \"{s["name"]}\"");
        return s;
    }

    static IEnumerable<Row> Children(int id) =>
        Data["searchRels"].Where(x => x.Int("parId") == id).Select(x => Search(x.Int("id"))).OfType<Row>();

    static Reply Searches(Request r)
    {
        var info = r.Info;
        int user = r.UserId, id = info.Int("srchId");
        var t = new Tables();
        switch (info.Int("action"))
        {
            case 1:
                return SaveSearch(r);
            case 2: // the visible searches the user may open
            case 8: // all of them, sub-searches too
                t.Table("SearchIndex");
                foreach (var s in Data["searches"].Where(s => Right(s, user) > 0 && (info.Int("action") == 8 || s.Bool("isVisible"))))
                    SearchRow(t, s, user);
                break;
            case 9: // one search with its sub-searches and their relations
                var tree = new List<Row> { SearchFor(id, user, 1) };
                for (int i = 0; i < tree.Count; i++)
                    tree.AddRange(Children(tree[i].Int("id")).Where(c => !tree.Contains(c)));
                foreach (var s in tree) SearchRow(t, s, user);
                t.Table("SearchRel");
                foreach (var x in Data["searchRels"].Where(x => tree.Any(s => s.Int("id") == x.Int("parId"))))
                    t.Row("SearchRel", x, "parId", "id", "pos", "op");
                break;
            case 3:
                var renamed = SearchFor(id, user, 2);
                renamed["name"] = info["srchNme"];
                Touch(renamed, user);
                break;
            case 5:
                return DeleteSearch(SearchFor(id, user, 4));
            case 6: // usrPms{idx, usrId, pms}: pms 0 takes the right away
                foreach (var p in r.Rows("usrPms"))
                {
                    var s = SearchFor(p.Int("idx"), user, 2);
                    if (p.Int("usrId") == s.Int("owner")) continue;
                    Data["searchPms"].RemoveAll(x => x.Int("srchId") == s.Int("id") && x.Int("usrid") == p.Int("usrId"));
                    if (p.Int("pms") > 0)
                        Data["searchPms"].Add(new Row { ["srchId"] = s["id"], ["usrid"] = p["usrId"], ["pms"] = p["pms"] });
                }
                break;
            case 7:
                var shared = SearchFor(id, user, 1);
                t.Row("usrPms", ("idx", id), ("usrid", shared["owner"]), ("usrnme", UserName(shared.Int("owner"))), ("pms", 4));
                foreach (var p in Data["searchPms"].Where(p => p.Int("srchId") == id))
                    t.Row("usrPms", ("idx", id), ("usrid", p["usrid"]), ("usrnme", UserName(p.Int("usrid"))), ("pms", p["pms"]));
                break;
            default:
                return new Reply(-1, "Unknown action " + info["action"]);
        }
        return Reply.Ok(t);
    }

    static void Touch(Row s, int user)
    {
        s["lmodtme"] = Now;
        s["lmoduser"] = user.ToString();
    }

    static void SearchRow(Tables t, Row s, int user) =>
        t.Row("SearchIndex", ("id", s["id"]), ("name", s["name"]), ("appResId", s["appResId"]), ("sveResId", s["sveResId"]),
            ("actionId", s["actionId"]), ("owner", s["owner"]), ("ownerName", UserName(s.Int("owner"))),
            ("lmoduser", s["lmoduser"]), ("lModUserName", UserName(s.Int("lmoduser"))), ("lmodtme", s["lmodtme"]), ("crTme", s["crTme"]),
            ("isVisible", s.Bool("isVisible")), ("wholeFam", s.Bool("wholeFam")), ("dateBehind", s.Bool("dateBehind")),
            ("sveResName", s["sveResName"]), ("pms", Right(s, user)), ("citoptions", s["citoptions"]),
            ("searchInNetwork", s.Bool("searchInNetwork")), ("cond", s["cond"]));

    /// <summary>
    /// SearchIndex rows (ids the client's own unless isNew is off and the user may write that
    /// search) + SearchRel{parId, id, pos, op} in those ids -> NewIndexList{LocalId, NewId}.
    /// </summary>
    static Reply SaveSearch(Request r)
    {
        int user = r.UserId;
        var ids = new Dictionary<int, int>();
        var t = new Tables();
        t.Table("NewIndexList");
        foreach (var q in r.Rows("SearchIndex"))
        {
            var s = q.Bool("isNew") || Search(q.Int("id")) == null ? null : SearchFor(q.Int("id"), user, 2);
            if (s == null)
            {
                // Server ids lie above the client's local ids (1 to 999999).
                s = new Row { ["id"] = Math.Max(1000000, Data.NextId("searches", "id")).ToString(), ["owner"] = user.ToString(), ["crTme"] = Now };
                Data["searches"].Add(s);
            }
            foreach (var f in new[] { "name", "appResId", "sveResId", "actionId", "cond", "isVisible", "wholeFam", "sveResName", "dateBehind", "citoptions", "searchInNetwork" })
                s[f] = q[f];
            Touch(s, user);
            ids[q.Int("id")] = s.Int("id");
            t.Row("NewIndexList", ("LocalId", q["id"]), ("NewId", s["id"]));
        }
        var before = Data["searchRels"].Where(x => ids.ContainsValue(x.Int("parId"))).Select(x => x.Int("id")).ToList();
        Data["searchRels"].RemoveAll(x => ids.ContainsValue(x.Int("parId")));
        foreach (var q in r.Rows("SearchRel"))
            if (ids.TryGetValue(q.Int("parId"), out var par) && ids.TryGetValue(q.Int("id"), out var child))
                Data["searchRels"].Add(new Row { ["parId"] = par.ToString(), ["id"] = child.ToString(), ["pos"] = q["pos"], ["op"] = q["op"] });
        DropOrphans(before);
        return Reply.Ok(t);
    }

    /// <summary>A search used in another is kept: info{searchHasParent} and the parents' names in SearchRel{ParName}.</summary>
    static Reply DeleteSearch(Row s)
    {
        int id = s.Int("id");
        var t = new Tables();
        var parents = Data["searchRels"].Where(x => x.Int("id") == id).Select(x => Search(x.Int("parId"))).OfType<Row>().ToList();
        t.Row("info", ("searchHasParent", parents.Count > 0));
        if (parents.Count > 0)
        {
            foreach (var p in parents) t.Row("SearchRel", ("ParName", p["name"]));
            return Reply.Ok(t);
        }
        var children = Children(id).Select(c => c.Int("id")).ToList();
        Data["searches"].Remove(s);
        Data["searchRels"].RemoveAll(x => x.Int("parId") == id);
        Data["searchPms"].RemoveAll(x => x.Int("srchId") == id);
        DropOrphans(children);
        return Reply.Ok(t);
    }

    /// <summary>Hidden sub-searches that no search uses any more go with their own sub-searches.</summary>
    static void DropOrphans(IEnumerable<int> ids)
    {
        foreach (var id in ids.Distinct().ToList())
        {
            var s = Search(id);
            if (s != null && !s.Bool("isVisible") && !Data["searchRels"].Any(x => x.Int("id") == id))
                DeleteSearch(s);
        }
    }

    /// <summary>17 with info{srchId}: searchinfo{info}, a line for each search that uses it.</summary>
    static Reply SearchUsage(Request r)
    {
        var t = new Tables();
        t.Table("searchinfo");
        foreach (var x in Data["searchRels"].Where(x => x.Int("id") == r.Info.Int("srchId")))
            if (Search(x.Int("parId")) is { } p)
                t.Row("searchinfo", ("info", $"Used in search \"{p["name"]}\""));
        return Reply.Ok(t);
    }

    // ---- Result lists: resultTables{svrtabid, usrid, saved, name, lmodsvr} are the results of
    // searches and, saved, the named lists; resultMembers{svrtabid, memid} their members. Rights: the owner 4 (shown as 0 in the
    // lists, where 0 means owner), others as in resultPms (1 read, 2 write). ----

    static Row ResultTable(int id, int user, int right)
    {
        var t = Data["resultTables"].FirstOrDefault(x => x.Int("svrtabid") == id);
        if (t == null && Data["resultMembers"].Any(m => m.Int("svrtabid") == id)) // a search's result: the caller's
            Data["resultTables"].Add(t = new Row { ["svrtabid"] = id.ToString(), ["usrid"] = user.ToString(), ["saved"] = "0" });
        if (t == null) throw new Exception($"Result list {id} not found");
        if (ResultRight(t, user) < right) throw new Exception($"No permission for result list \"{t["name"]}\"");
        return t;
    }

    static int ResultRight(Row t, int user) => t.Int("usrid") == user ? 4 :
        Data["resultPms"].Where(p => p.Int("rstid") == t.Int("svrtabid") && p.Int("usrid") == user).Select(p => p.Int("pms")).FirstOrDefault();

    static List<int> Members(Row t) =>
        Data["resultMembers"].Where(m => m.Int("svrtabid") == t.Int("svrtabid")).Select(m => m.Int("memid")).ToList();

    static void SetMembers(Row t, IEnumerable<int> members)
    {
        Data["resultMembers"].RemoveAll(m => m.Int("svrtabid") == t.Int("svrtabid"));
        Data["resultMembers"].AddRange(members.Distinct().Select(m => new Row { ["svrtabid"] = t["svrtabid"], ["memid"] = m.ToString() }));
    }

    /// <summary>17: rstresult{rstid, nme, lmod, lmodsvr, cnt, svrtab, pms, owner, publishcount} of the lists the user may see.</summary>
    static Reply ResultOverview(Request r)
    {
        var t = new Tables();
        t.Table("rstresult");
        foreach (var x in Data["resultTables"].Where(x => x.Bool("saved") && ResultRight(x, r.UserId) > 0))
        {
            int right = ResultRight(x, r.UserId);
            t.Row("rstresult", ("rstid", x["svrtabid"]), ("nme", x["name"]), ("lmod", x["lmodsvr"]), ("lmodsvr", x["lmodsvr"]),
                ("cnt", Members(x).Count), ("svrtab", "RES_" + x["svrtabid"]), ("pms", right == 4 ? 0 : right),
                ("owner", UserName(x.Int("usrid"))),
                ("publishcount", Data["resultPms"].Count(p => p.Int("rstid") == x.Int("svrtabid") && p.Int("pms") > 0)));
        }
        return Reply.Ok(t);
    }

    /// <summary>
    /// 23: info{rstid (a result table, -1 none), replaceId (a list to overwrite, 0 a new list),
    /// rstnme} -> result{rstid, rstcnt}: the list holds the members of rstid under the name.
    /// </summary>
    static Reply SaveResult(Request r)
    {
        var info = r.Info;
        var members = info.Int("rstid") == -1 ? new List<int>() : Members(ResultTable(info.Int("rstid"), r.UserId, 1));
        Row list;
        if (info.Int("replaceId") > 0)
            list = ResultTable(info.Int("replaceId"), r.UserId, 2);
        else
            Data["resultTables"].Add(list = new Row { ["svrtabid"] = Math.Max(Data.NextId("resultTables", "svrtabid"), Data.NextId("resultMembers", "svrtabid")).ToString(), ["usrid"] = r.UserId.ToString(), ["saved"] = "1" });
        list["name"] = info["rstnme"];
        SetMembers(list, members);
        list["lmodsvr"] = Now;
        return Reply.Ok(new Tables().Row("result", ("rstid", list["svrtabid"]), ("rstcnt", members.Count)));
    }

    /// <summary>16: info{rstsrcid, rsttarid} -> result{cnt}: the target list gains the source's members it lacks; cnt is its new size.</summary>
    static Reply AppendResult(Request r)
    {
        var info = r.Info;
        var source = Members(ResultTable(info.Int("rstsrcid"), r.UserId, 1));
        var list = ResultTable(info.Int("rsttarid"), r.UserId, 2);
        var members = Members(list).Union(source).ToList();
        SetMembers(list, members);
        list["lmodsvr"] = Now;
        return Reply.Ok(new Tables().Row("result", ("cnt", members.Count)));
    }

    /// <summary>24: info{rstid, nme}.</summary>
    static Reply RenameResult(Request r)
    {
        var list = ResultTable(r.Info.Int("rstid"), r.UserId, 2);
        list["name"] = r.Info["nme"];
        list["lmodsvr"] = Now;
        return Reply.Ok("");
    }

    /// <summary>106: rstlst{resid}: the owner deletes a list; another user only drops it from his lists.</summary>
    static Reply RemoveResult(Request r)
    {
        foreach (var q in r.Rows("rstlst"))
        {
            var list = ResultTable(q.Int("resid"), r.UserId, 1);
            if (list.Int("usrid") == r.UserId)
            {
                Data["resultTables"].Remove(list);
                SetMembers(list, new int[0]);
                Data["resultPms"].RemoveAll(p => p.Int("rstid") == list.Int("svrtabid"));
            }
            else
                Data["resultPms"].RemoveAll(p => p.Int("rstid") == list.Int("svrtabid") && p.Int("usrid") == r.UserId);
        }
        return Reply.Ok("");
    }

    /// <summary>18: rstpub{rstid, usrid, prm}: the user's right on the list (1 read, 2 write; 0 or less none).</summary>
    static Reply SetResultRight(Request r)
    {
        foreach (var q in r.Rows("rstpub"))
        {
            var list = ResultTable(q.Int("rstid"), r.UserId, 2);
            if (UserRow(q.Int("usrid")) == null) throw new Exception($"User {q["usrid"]} not found");
            if (q.Int("usrid") == list.Int("usrid")) continue;
            Data["resultPms"].RemoveAll(p => p.Int("rstid") == list.Int("svrtabid") && p.Int("usrid") == q.Int("usrid"));
            if (q.Int("prm") > 0)
                Data["resultPms"].Add(new Row { ["rstid"] = list["svrtabid"], ["usrid"] = q["usrid"], ["pms"] = q["prm"] });
        }
        return Reply.Ok("");
    }

    /// <summary>19: rstpub{srcusrid, tarusrid}: the target joins the users the caller publishes to.</summary>
    static Reply AddPublishUser(Request r)
    {
        foreach (var q in r.Rows("rstpub"))
        {
            if (UserRow(q.Int("tarusrid")) == null) throw new Exception($"User {q["tarusrid"]} not found");
            if (!Data["publishUsers"].Any(p => p.Int("usrid") == r.UserId && p.Int("tarusrid") == q.Int("tarusrid")))
                Data["publishUsers"].Add(new Row { ["usrid"] = r.UserId.ToString(), ["tarusrid"] = q["tarusrid"] });
        }
        return Reply.Ok("");
    }

    /// <summary>20: rstusrnme{usrnme} -> result{usrnme, usrid, prenme, nme, cmpnme, email} of the names known.</summary>
    static Reply UsersByName(Request r)
    {
        var t = new Tables();
        t.Table("result");
        foreach (var q in r.Rows("rstusrnme"))
            if (Data["users"].FirstOrDefault(u => string.Equals(u["usrnme"], q["usrnme"], StringComparison.OrdinalIgnoreCase)) is { } u)
                UserFields(t, "result", u);
        return Reply.Ok(t);
    }

    /// <summary>
    /// 21: info{rstid} -> assUsr{usrid, pms} (the owner with 0) and pubusr{usrnme, usrid, prenme,
    /// nme, cmpnme, email}: the caller's network, the users he added and those with a right.
    /// </summary>
    static Reply PublishInfo(Request r)
    {
        var list = ResultTable(r.Info.Int("rstid"), r.UserId, 1);
        var rights = Data["resultPms"].Where(p => p.Int("rstid") == list.Int("svrtabid")).ToList();
        var t = new Tables();
        t.Row("assUsr", ("usrid", list["usrid"]), ("pms", 0));
        foreach (var p in rights) t.Row("assUsr", ("usrid", p["usrid"]), ("pms", p["pms"]));
        var tree = UserRow(r.UserId)?.Int("treeid");
        t.Table("pubusr");
        foreach (var u in Data["users"].Where(u => u.Int("treeid") == tree || u.Int("usrid") == list.Int("usrid")
                     || rights.Any(p => p.Int("usrid") == u.Int("usrid"))
                     || Data["publishUsers"].Any(p => p.Int("usrid") == r.UserId && p.Int("tarusrid") == u.Int("usrid"))))
            UserFields(t, "pubusr", u);
        return Reply.Ok(t);
    }
}
