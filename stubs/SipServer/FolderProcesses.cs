// SipServer (stand-in for the program's server): the folder ("segment") tree, kept in the data
// file's tables folders, folderPatents, folderObservers, folderNotify and filters; as read and
// written by 041_VelneZa/src/SegmentSelection.vb, SegmentAssign.vb, SegmentModel.vb,
// ServerSegmentDetail.vb and 007_SIPServerTreeWPF/src/SegmentTree.vb.
// 50 tree (and counts), 55 add/move, 64 delete, 154 copy, 75 details, 76 mail notification,
// 51/63/155 assign and de-assign patents, 119 result table from a folder.
// A patent assigned to a folder is assigned to each of its parents too (a row each); de-assigning
// (and deleting or moving with "deassign") takes it from a parent only when no other subfolder of
// that parent still holds it. A folder's count is its families (members, if member based).
using static SipServer.Server;

namespace SipServer;

static class FolderProcesses
{
    public static void Register()
    {
        Handlers[50] = r => r.Info.Int("action") == 2 ? Counts(r) : Tree(r);
        Handlers[55] = r => r.Info.Bool("movesgt") ? Move(r) : Add(r);
        Handlers[64] = Delete;
        Handlers[154] = Copy;
        Handlers[75] = r => r.Info.Int("procid") == 2 ? SetDetails(r) : Details(r);
        Handlers[76] = Notify;
        Handlers[51] = Assign;
        Handlers[63] = r => Deassign(r, r.Info.Int("sgtid"), "famid", r.Rows("famidlst").Select(x => x.Int("fid")));
        Handlers[155] = r => Deassign(r, r.Info.Int("targetId"), "memid", r.Rows("memsgt").Select(x => x.Int("memId")));
        Handlers[119] = ResultFromFolder;
    }

    // SegmentPermissionType: 1 read, 2 assign, 4 write, 8 admin, 16 super.
    const int Read = 1, AssignRight = 2, Write = 4, Super = 16;
    // Parent of the top folder of a network (041 SegmentModel.IsTopNtwFolder).
    const int NetworkRoot = 100000001;
    // SegmentType: 0 network folder, 1 top my-folder, 2 my-folder, 3 top project folder, 4 project folder.
    const int MyFolderTop = 1, MyFolder = 2, ProjectTop = 3, ProjectFolder = 4;

    static List<Row> Folders => Data["folders"];
    static List<Row> Patents => Data["folderPatents"];

    static Row? Folder(int id) => Folders.FirstOrDefault(f => f.Int("id") == id);

    static Row FolderOrThrow(int id) => Folder(id) ?? throw new Exception($"Folder {id} not found");

    static IEnumerable<Row> Children(int id) => Folders.Where(f => f.Int("parid") == id);

    /// <summary>The folder and all folders below it.</summary>
    static List<Row> Subtree(Row f) => new[] { f }.Concat(Children(f.Int("id")).SelectMany(Subtree)).ToList();

    /// <summary>The parents of a folder, nearest first.</summary>
    static List<Row> Parents(Row f)
    {
        var list = new List<Row>();
        for (var p = Folder(f.Int("parid")); p != null && !list.Contains(p); p = Folder(p.Int("parid"))) list.Add(p);
        return list;
    }

    static bool IsSuperAdmin(int user) => SessionProcesses.User(user).Bool("isSuperAdm");

    /// <summary>
    /// A user's rights on a folder: all for a super admin and on the user's own my-folders; on a
    /// network folder the user's rows in segmentPermissions, else the folder's pms (the rights of
    /// the network's users), else those of its parent.
    /// </summary>
    public static int Rights(int sgtId, int user)
    {
        if (IsSuperAdmin(user)) return Super;
        for (var f = Folder(sgtId); f != null; f = Folder(f.Int("parid")))
        {
            int type = f.Int("sgtType");
            if (type is MyFolderTop or MyFolder) return f.Int("usrid") == user ? Super : 0;
            var own = Data["segmentPermissions"].Where(p => p.Int("sgtid") == f.Int("id") && p.Int("usrid") == user).ToList();
            if (own.Count > 0) return own.Aggregate(0, (b, p) => b | p.Int("pms"));
            if (f["pms"] != "") return f.Int("pms");
        }
        return 0;
    }

    static void Need(int sgtId, int user, int right)
    {
        if (Rights(sgtId, user) < right) throw new Exception($"No permission for folder \"{FolderOrThrow(sgtId)["txt"]}\"");
    }

    /// <summary>The folders a user's tree holds: the network's, the user's my-folders, the project's.</summary>
    static bool InTree(Row f, int user, int tree, int project) => f.Int("sgtType") switch
    {
        MyFolderTop or MyFolder => f.Int("usrid") == user,
        ProjectTop or ProjectFolder => project > 0 && f.Int("prjId") == project,
        _ => f.Int("treeid") == tree,
    };

    static int Count(Row f)
    {
        var rows = Patents.Where(p => p.Int("sgtid") == f.Int("id"));
        return (f.Bool("isMemberBased") ? rows.Select(p => p.Int("memid")) : rows.Select(p => p.Int("famid"))).Distinct().Count();
    }

    static string Now => DateTime.Now.ToString("yyyyMMddHHmmss");

    /// <summary>
    /// 50: info{misspar, ignorepms, prjId, fstsgtid, lvlcnt} -> info{issuperadmin, notRelId},
    /// sgt{...} of the folders the user may read (from fstsgtid down lvlcnt levels, 0 all; all
    /// rights with ignorepms) and, with misspar, missSgt{...} of their parents the user may not.
    /// </summary>
    static Reply Tree(Request r)
    {
        var info = r.Info;
        int tree = SessionProcesses.User(r.UserId).Int("treeid");
        var mine = Folders.Where(f => InTree(f, r.UserId, tree, info.Int("prjId"))).ToList();
        if (info.Int("fstsgtid") > 0)
        {
            var first = FolderOrThrow(info.Int("fstsgtid"));
            int levels = info.Int("lvlcnt");
            mine = mine.Where(f => f == first || (Parents(f).IndexOf(first) is int i && i >= 0 && (levels == 0 || i < levels))).ToList();
        }
        var shown = mine.Where(f => info.Bool("ignorepms") || Rights(f.Int("id"), r.UserId) >= Read).ToList();
        var missing = info.Bool("misspar")
            ? shown.SelectMany(Parents).Distinct().Where(p => !shown.Contains(p) && InTree(p, r.UserId, tree, info.Int("prjId"))).ToList()
            : new List<Row>();
        var notRel = Folders.FirstOrDefault(f => f.Bool("notRelevant") && f.Int("treeid") == tree);
        var t = new Tables().Row("info", ("issuperadmin", IsSuperAdmin(r.UserId)), ("notRelId", notRel?.Int("id") ?? 0));
        t.Table("sgt");
        foreach (var f in shown) FolderRow(t, "sgt", f, Rights(f.Int("id"), r.UserId));
        foreach (var f in missing) FolderRow(t, "missSgt", f, 0);
        return Reply.Ok(t);
    }

    static void FolderRow(Tables t, string table, Row f, int pms)
    {
        bool memBased = f.Bool("isMemberBased");
        int id = f.Int("id");
        t.Row(table, ("id", id), ("parid", f.Int("parid")), ("pms", pms), ("sgtType", f.Int("sgtType")),
            ("famcnt", memBased ? 0 : Count(f)), ("memCnt", memBased ? Count(f) : 0), ("isMemberBased", memBased),
            ("lmoduid", f.Int("lmoduid")), ("lmodtme", f["lmodtme"]), ("txt", f["txt"]), ("dsc", f["dsc"]), ("cmt", f["cmt"]),
            ("srchId", f.Int("srchId")), ("FilterId", f.Int("FilterId")),
            ("isObs", Data["folderObservers"].Any(o => o.Int("sgtid") == id)), ("prjId", f.Int("prjId")),
            ("hasSegmentLink", Data["segmentLinks"].Count(l => l.Int("sgtid") == id)), ("period", f.Int("period")));
    }

    /// <summary>50 with action 2: sgtidlst{sgtid} -> sgtidlst{sgtid, count, sgtNme} of the folders that exist.</summary>
    static Reply Counts(Request r)
    {
        var t = new Tables();
        t.Table("sgtidlst");
        foreach (var f in r.Rows("sgtidlst").Select(x => Folder(x.Int("sgtid"))).OfType<Row>())
            t.Row("sgtidlst", ("sgtid", f.Int("id")), ("count", Count(f)), ("sgtNme", f["txt"]));
        return Reply.Ok(t);
    }

    /// <summary>A new folder below parent: a my-folder below a my-folder, a project folder below one.</summary>
    static Row NewFolder(Row parent, Row like, int user)
    {
        int type = parent.Int("sgtType") switch { MyFolderTop or MyFolder => MyFolder, ProjectTop or ProjectFolder => ProjectFolder, _ => 0 };
        var f = new Row
        {
            ["id"] = Math.Max(NextFolderId(), 100000002).ToString(), ["parid"] = parent["id"], ["sgtType"] = type.ToString(),
            ["treeid"] = parent["treeid"], ["usrid"] = parent["usrid"], ["prjId"] = parent["prjId"],
            ["txt"] = like["txt"], ["dsc"] = like["dsc"], ["cmt"] = like["cmt"], ["isMemberBased"] = like.Bool("isMemberBased") ? "1" : "0",
            ["lmoduid"] = user.ToString(), ["lmodtme"] = Now,
        };
        Folders.Add(f);
        return f;
    }

    static int NextFolderId() => Data.NextId("folders", "id");

    /// <summary>55: info{parid} + newsgt{txt, dsc, cmt, isMemberBased} -> newsgt{newid, newparid}; needs write rights on the parent.</summary>
    static Reply Add(Request r)
    {
        var parent = FolderOrThrow(r.Info.Int("parid"));
        Need(parent.Int("id"), r.UserId, Write);
        var f = NewFolder(parent, r.Rows("newsgt").FirstOrDefault() ?? new Row(), r.UserId);
        return Reply.Ok(new Tables().Row("newsgt", ("newid", f["id"]), ("newparid", f["parid"])));
    }

    /// <summary>
    /// 55 with movesgt: info{parid (new), deassign} + newsgt{id}; the folder keeps its patents,
    /// its new parents gain them, and with deassign the old ones lose them. Needs write rights on
    /// both; a folder can't go below itself.
    /// </summary>
    static Reply Move(Request r)
    {
        var f = FolderOrThrow((r.Rows("newsgt").FirstOrDefault() ?? new Row()).Int("id"));
        var target = FolderOrThrow(r.Info.Int("parid"));
        Need(f.Int("id"), r.UserId, Write);
        Need(target.Int("id"), r.UserId, Write);
        if (Subtree(f).Contains(target)) return new Reply(-1, "A folder cannot be moved into one of its own subfolders.");
        var oldParents = Parents(f);
        var held = Patents.Where(p => p.Int("sgtid") == f.Int("id")).ToList();
        f["parid"] = target["id"];
        f["lmoduid"] = r.UserId.ToString();
        f["lmodtme"] = Now;
        if (r.Info.Bool("deassign")) TakeFromParents(oldParents, held);
        AddToFolders(new[] { target }.Concat(Parents(target)), held);
        return Reply.Ok(new Tables().Row("newsgt", ("newid", f["id"]), ("newparid", f["parid"])));
    }

    /// <summary>64: info{sgtid, deassign}: deletes the folder with its subfolders; needs write rights.</summary>
    static Reply Delete(Request r)
    {
        var f = FolderOrThrow(r.Info.Int("sgtid"));
        Need(f.Int("id"), r.UserId, Write);
        if (f.Bool("notRelevant") || f.Int("sgtType") == MyFolderTop) return new Reply(-1, "This folder cannot be deleted.");
        var parents = Parents(f);
        var held = Patents.Where(p => p.Int("sgtid") == f.Int("id")).ToList();
        var ids = Subtree(f).Select(x => x.Int("id")).ToHashSet();
        Folders.RemoveAll(x => ids.Contains(x.Int("id")));
        foreach (var table in new[] { "folderPatents", "folderObservers", "folderNotify" })
            Data[table].RemoveAll(x => ids.Contains(x.Int("sgtid")));
        if (r.Info.Bool("deassign")) TakeFromParents(parents, held);
        return Reply.Ok("");
    }

    /// <summary>
    /// 154: par{sourceId, targetId, onlyStruct} -> cpysgt{cpyid, newparid}: a copy of the folder
    /// and its subfolders below the target, with their patents unless onlyStruct (the target and
    /// its parents gain them). Needs read rights on the source and write rights on the target.
    /// </summary>
    static Reply Copy(Request r)
    {
        var par = r.Rows("par").FirstOrDefault() ?? r.Info;
        var source = FolderOrThrow(par.Int("sourceId"));
        var target = FolderOrThrow(par.Int("targetId"));
        Need(source.Int("id"), r.UserId, Read);
        Need(target.Int("id"), r.UserId, Write);
        if (Subtree(source).Contains(target)) return new Reply(-1, "A folder cannot be copied into one of its own subfolders.");
        var copy = CopyTree(source, target, par.Bool("onlyStruct"), r.UserId);
        if (!par.Bool("onlyStruct"))
            AddToFolders(new[] { target }.Concat(Parents(target)), Patents.Where(p => p.Int("sgtid") == copy.Int("id")).ToList());
        return Reply.Ok(new Tables().Row("cpysgt", ("cpyid", copy["id"]), ("newparid", copy["parid"])));
    }

    static Row CopyTree(Row source, Row parent, bool onlyStruct, int user)
    {
        var children = Children(source.Int("id")).ToList();
        var copy = NewFolder(parent, source, user);
        copy["srchId"] = source["srchId"];
        copy["FilterId"] = source["FilterId"];
        if (!onlyStruct)
            foreach (var p in Patents.Where(p => p.Int("sgtid") == source.Int("id")).ToList())
                Patents.Add(new Row { ["sgtid"] = copy["id"], ["memid"] = p["memid"], ["famid"] = p["famid"] });
        foreach (var c in children) CopyTree(c, copy, onlyStruct, user);
        return copy;
    }

    static void AddToFolders(IEnumerable<Row> folders, List<Row> patents)
    {
        foreach (var f in folders)
            foreach (var p in patents)
                if (!Patents.Any(x => x.Int("sgtid") == f.Int("id") && x.Int("memid") == p.Int("memid")))
                    Patents.Add(new Row { ["sgtid"] = f["id"], ["memid"] = p["memid"], ["famid"] = p["famid"] });
    }

    /// <summary>Each parent (nearest first) loses the patents that none of its subfolders holds any more.</summary>
    static void TakeFromParents(List<Row> parents, List<Row> patents)
    {
        foreach (var parent in parents)
        {
            var below = Children(parent.Int("id")).SelectMany(Subtree).Select(x => x.Int("id")).ToHashSet();
            foreach (var p in patents)
                if (!Patents.Any(x => below.Contains(x.Int("sgtid")) && x.Int("memid") == p.Int("memid")))
                    Patents.RemoveAll(x => x.Int("sgtid") == parent.Int("id") && x.Int("memid") == p.Int("memid"));
        }
    }

    /// <summary>The folders whose counts changed, for the client's tree: Semgents{sgtid, count}.</summary>
    static Reply Changed(IEnumerable<Row> folders)
    {
        var t = new Tables();
        t.Table("Semgents");
        foreach (var f in folders.Distinct()) t.Row("Semgents", ("sgtid", f.Int("id")), ("count", Count(f)));
        return Reply.Ok(t);
    }

    /// <summary>51: famsgt{s (folder), m (member)}: each member goes into the folder and its parents; needs assign rights.</summary>
    static Reply Assign(Request r)
    {
        var touched = new List<Row>();
        foreach (var q in r.Rows("famsgt"))
        {
            var f = FolderOrThrow(q.Int("s"));
            Need(f.Int("id"), r.UserId, AssignRight);
            var doc = Data["patents"].FirstOrDefault(d => d.Int("memid") == q.Int("m")) ?? throw new Exception($"Patent member {q["m"]} not found");
            var chain = new[] { f }.Concat(Parents(f)).ToList();
            AddToFolders(chain, new List<Row> { new Row { ["memid"] = doc["memid"], ["famid"] = doc["famid"] } });
            touched.AddRange(chain);
        }
        return Changed(touched);
    }

    /// <summary>
    /// 63: info{sgtid} + famidlst{fid} (families); 155: info{targetId} + memsgt{memId} (members of
    /// a member-based folder): they leave the folder, its subfolders, and the parents that no
    /// other subfolder gives them. Needs assign rights.
    /// </summary>
    static Reply Deassign(Request r, int sgtId, string field, IEnumerable<int> ids)
    {
        var f = FolderOrThrow(sgtId);
        Need(sgtId, r.UserId, AssignRight);
        var set = ids.ToHashSet();
        var below = Subtree(f);
        var belowIds = below.Select(x => x.Int("id")).ToHashSet();
        var held = Patents.Where(p => p.Int("sgtid") == sgtId && set.Contains(p.Int(field))).ToList();
        Patents.RemoveAll(p => belowIds.Contains(p.Int("sgtid")) && set.Contains(p.Int(field)));
        var parents = Parents(f);
        TakeFromParents(parents, held);
        return Changed(below.Concat(parents));
    }

    /// <summary>
    /// 75 (procid 1): info{sgtid} -> usr{usrId, usrNme, email, nme, preNme} (the network's users),
    /// selusr{usrid, emailflag} (those who observe the folder), fltnet{filterid, name} (the
    /// network's filters), sgt{stdfltid, period}.
    /// </summary>
    static Reply Details(Request r)
    {
        var f = FolderOrThrow(r.Info.Int("sgtid"));
        Need(f.Int("id"), r.UserId, Read);
        var t = new Tables();
        foreach (var name in new[] { "usr", "selusr", "fltnet" }) t.Table(name);
        int tree = SessionProcesses.User(r.UserId).Int("treeid");
        foreach (var u in Data["users"].Where(u => u.Int("treeid") == tree))
            t.Row("usr", ("usrId", u["usrid"]), ("usrNme", u["usrnme"]), ("email", u["email"]), ("nme", u["name"]), ("preNme", u["prename"]));
        foreach (var o in Data["folderObservers"].Where(o => o.Int("sgtid") == f.Int("id")))
            t.Row("selusr", o, "usrid", "emailflag");
        foreach (var x in Data["filters"].Where(x => x.Int("treeid") == tree))
            t.Row("fltnet", x, "filterid", "name");
        t.Row("sgt", ("stdfltid", f.Int("FilterId")), ("period", f.Int("period")));
        return Reply.Ok(t);
    }

    /// <summary>
    /// 75 (procid 2): sgt{dtlchg (title, cmt, dsc), srchchg (srchid, isCriticalSearch),
    /// stdfltchg (stdfltid), usrchg} + sgtsel{issel, usrid, emailflag, fltid} (with usrchg: the
    /// user observes the folder or no longer) -> result{return}; needs write rights.
    /// </summary>
    static Reply SetDetails(Request r)
    {
        var s = r.Rows("sgt").FirstOrDefault() ?? new Row();
        var f = FolderOrThrow(s.Int("sgtid") > 0 ? s.Int("sgtid") : r.Info.Int("sgtid"));
        if (Rights(f.Int("id"), r.UserId) < Write)
            return Reply.Ok(new Tables().Row("result", ("return", "No permission")));
        if (s.Bool("dtlchg"))
        {
            f["txt"] = s["title"];
            f["cmt"] = s["cmt"];
            f["dsc"] = s["dsc"];
        }
        if (s.Bool("srchchg"))
        {
            f["srchId"] = s.Int("srchid").ToString();
            f["period"] = s.Bool("isCriticalSearch") ? "1" : "0";
        }
        if (s.Bool("stdfltchg")) f["FilterId"] = s.Int("stdfltid").ToString();
        if (s.Bool("usrchg"))
            foreach (var sel in r.Rows("sgtsel").Where(x => x.Int("usrid") > 0))
            {
                Data["folderObservers"].RemoveAll(o => o.Int("sgtid") == f.Int("id") && o.Int("usrid") == sel.Int("usrid"));
                if (sel.Bool("issel"))
                    Data["folderObservers"].Add(new Row { ["sgtid"] = f["id"], ["usrid"] = sel["usrid"], ["emailflag"] = sel.Int("emailflag").ToString(), ["fltid"] = sel["fltid"] });
            }
        f["lmoduid"] = r.UserId.ToString();
        f["lmodtme"] = Now;
        return Reply.Ok(new Tables().Row("result", ("return", "ok")));
    }

    /// <summary>
    /// 76: info{ntfyproc get|set, sgtid, usrid, ntfy, prd}: get answers result{ntfy, prd} of the
    /// caller (or "No network permission" on a folder the caller can't read); set stores them.
    /// </summary>
    static Reply Notify(Request r)
    {
        var info = r.Info;
        var f = FolderOrThrow(info.Int("sgtid"));
        if (Rights(f.Int("id"), r.UserId) < Read) return Reply.Ok("No network permission");
        int user = info.Int("usrid") > 0 ? info.Int("usrid") : r.UserId;
        var n = Data["folderNotify"].FirstOrDefault(x => x.Int("sgtid") == f.Int("id") && x.Int("usrid") == user);
        if (info["ntfyproc"] == "set")
        {
            if (n == null) Data["folderNotify"].Add(n = new Row { ["sgtid"] = f["id"], ["usrid"] = user.ToString() });
            n["ntfy"] = info.Bool("ntfy") ? "1" : "0";
            n["prd"] = info.Int("prd").ToString();
            return Reply.Ok("");
        }
        // The client reads ntfy with Convert.ToBoolean: "True" or "False".
        return Reply.Ok(new Tables().Row("result", ("ntfy", n != null && n.Bool("ntfy") ? "True" : "False"), ("prd", n?.Int("prd") ?? 0)));
    }

    /// <summary>
    /// 119: info{sgtId, wholeFam} -> /Search/info/V{svrtabid, svrtab, maxdoc, maxmem, maxfam}: a
    /// result table (resultTables, resultMembers) of the folder's members, with wholeFam of all
    /// members of its families. Needs read rights.
    /// </summary>
    static Reply ResultFromFolder(Request r)
    {
        var f = FolderOrThrow(r.Info.Int("sgtId"));
        Need(f.Int("id"), r.UserId, Read);
        var rows = Patents.Where(p => p.Int("sgtid") == f.Int("id")).ToList();
        var members = r.Info.Bool("wholeFam")
            ? Data["patents"].Where(d => rows.Any(p => p.Int("famid") == d.Int("famid"))).Select(d => d.Int("memid"))
            : rows.Select(p => p.Int("memid"));
        var memIds = members.Distinct().ToList();
        int id = Math.Max(Data.NextId("resultTables", "svrtabid"), Data.NextId("resultMembers", "svrtabid"));
        Data["resultTables"].Add(new Row { ["svrtabid"] = id.ToString(), ["usrid"] = r.UserId.ToString(), ["saved"] = "0" });
        Data["resultMembers"].AddRange(memIds.Select(m => new Row { ["svrtabid"] = id.ToString(), ["memid"] = m.ToString() }));
        var docs = Data["patents"].Where(d => memIds.Contains(d.Int("memid"))).ToList();
        var v = new System.Xml.Linq.XElement("V",
            new System.Xml.Linq.XAttribute("svrtabid", id), new System.Xml.Linq.XAttribute("svrtab", "RES_" + id),
            new System.Xml.Linq.XAttribute("maxdoc", docs.Count), new System.Xml.Linq.XAttribute("maxmem", memIds.Count),
            new System.Xml.Linq.XAttribute("maxfam", docs.Select(d => d.Int("famid")).Distinct().Count()));
        return Reply.Ok(new System.Xml.Linq.XElement("Search", new System.Xml.Linq.XElement("info", v)).ToString(System.Xml.Linq.SaveOptions.DisableFormatting));
    }
}
