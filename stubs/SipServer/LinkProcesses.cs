// SipServer (stand-in for the program's server): links of folders and of documents, kept in the
// data file's tables segmentLinks and documentLinks; folder rights as FolderProcesses grants them.
// 159: folder links (041_VelneZa/src/SegmentLink.vb, SegmentLinkEditor; used by 036);
// 135: document links (041_VelneZa/src/DocumentLinkEditor.vb; used by 036's FormDocumentLinkBrowser).
using static SipServer.Server;

namespace SipServer;

static class LinkProcesses
{
    public static void Register()
    {
        Handlers[159] = SegmentLinks;
        Handlers[135] = DocumentLinks;
    }

    const int Write = 4; // SegmentPermissionType: 1 read, 2 assign, 4 write, 8 admin, 16 super

    static string Now => DateTime.Now.ToString("yyyyMMddHHmmss");

    static Row? UserOrNull(string id) => Data["users"].FirstOrDefault(u => u["usrid"] == id);

    /// <summary>The rights of a user on a folder, as the folder tree grants them.</summary>
    static int FolderPms(int sgtId, int userId) => FolderProcesses.Rights(sgtId, userId);

    /// <summary>
    /// 159: SegmentLink{usrid, action 0 view, 1 add, 2 update, 3 delete, 4 permission, sgtid,
    /// title, docpath, info, linkid} -> segmentlink{id, title, dest, info, crusr, crtme, lmodusr,
    /// lmodtme} (users by name) or segmentpermission{pms}. Changes need write rights on the folder.
    /// </summary>
    static Reply SegmentLinks(Request r)
    {
        var q = r.Rows("SegmentLink").FirstOrDefault() ?? new Row();
        var links = Data["segmentLinks"];
        var t = new Tables();
        int action = q.Int("action");
        if (action == 4)
            return Reply.Ok(t.Row("segmentpermission", ("pms", FolderPms(q.Int("sgtid"), r.UserId))));
        if (action == 0)
        {
            t.Table("segmentlink");
            foreach (var l in links.Where(l => l.Int("sgtid") == q.Int("sgtid"))) SegmentLinkRow(t, l);
            return Reply.Ok(t);
        }
        var link = action == 1 ? new Row { ["id"] = Data.NextId("segmentLinks", "id").ToString(), ["sgtid"] = q["sgtid"], ["crusr"] = r.UserId.ToString(), ["crtme"] = Now }
                               : links.FirstOrDefault(l => l["id"] == q["linkid"]);
        if (link == null) return new Reply(-1, "Link " + q["linkid"] + " not found");
        if (FolderPms(link.Int("sgtid"), r.UserId) < Write) return new Reply(-1, "No permission");
        if (action == 3)
        {
            links.Remove(link);
            return Reply.Ok(t);
        }
        link["title"] = q["title"];
        link["dest"] = q["docpath"];
        link["info"] = q["info"];
        link["lmodusr"] = r.UserId.ToString();
        link["lmodtme"] = Now;
        if (action == 1) links.Add(link);
        return Reply.Ok(SegmentLinkRow(t, link));
    }

    static Tables SegmentLinkRow(Tables t, Row l)
    {
        string Name(string id) => UserOrNull(id) is Row u ? u["prename"] + " " + u["name"] : "";
        return t.Row("segmentlink", ("id", l["id"]), ("title", l["title"]), ("dest", l["dest"]), ("info", l["info"]),
            ("crusr", Name(l["crusr"])), ("crtme", l["crtme"]), ("lmodusr", Name(l["lmodusr"])), ("lmodtme", l["lmodtme"]));
    }

    /// <summary>
    /// 135: info{usrid, action 0 one link, 1 all, 2 of a document, 3 add, 4 update, 5 delete,
    /// 6 of the document's family; docid, title, href, info, linkid} -> DocumentLink{id, docid,
    /// crusr, lmodusr, crtme, lmodtme, title, dest, info} with docIdinfo{docid, cc, docno, kd} of
    /// their documents and user{usrid, usrnme, prenme, nme, email} of their authors. Links are
    /// shared within the network of their author.
    /// </summary>
    static Reply DocumentLinks(Request r)
    {
        var info = r.Info;
        int tree = SessionProcesses.User(r.UserId).Int("treeid");
        var all = Data["documentLinks"];
        var mine = all.Where(l => UserOrNull(l["crusr"])?.Int("treeid") == tree).ToList();
        Row? Link() => mine.FirstOrDefault(l => l["id"] == info["linkid"]);
        List<Row> result;
        switch (info.Int("action"))
        {
            case 0: result = mine.Where(l => l["id"] == info["linkid"]).ToList(); break;
            case 1: result = mine; break;
            case 2: result = mine.Where(l => l["docid"] == info["docid"]).ToList(); break;
            case 6:
                var fam = Data["patents"].FirstOrDefault(d => d["docid"] == info["docid"])?["famid"];
                var docs = Data["patents"].Where(d => d["famid"] == fam).Select(d => d["docid"]).ToHashSet();
                result = mine.Where(l => docs.Contains(l["docid"])).ToList();
                break;
            case 3:
                var added = new Row { ["id"] = Data.NextId("documentLinks", "id").ToString(), ["docid"] = info["docid"], ["crusr"] = r.UserId.ToString(), ["crtme"] = Now };
                all.Add(added);
                result = new List<Row> { Change(added, info, r.UserId) };
                break;
            case 4:
                result = Link() is Row l4 ? new List<Row> { Change(l4, info, r.UserId) } : new List<Row>();
                break;
            case 5:
                if (Link() is Row l5) all.Remove(l5);
                result = new List<Row>();
                break;
            default:
                return new Reply(-1, "Unknown action " + info["action"]);
        }
        var t = new Tables();
        t.Table("DocumentLink");
        foreach (var l in result) t.Row("DocumentLink", l, "id", "docid", "crusr", "lmodusr", "crtme", "lmodtme", "title", "dest", "info");
        t.Table("docIdinfo");
        foreach (var d in Data["patents"].Where(d => result.Any(l => l["docid"] == d["docid"])))
            t.Row("docIdinfo", d, "docid", "cc", "docno", "kd");
        t.Table("user");
        foreach (var u in Data["users"].Where(u => result.Any(l => l["crusr"] == u["usrid"] || l["lmodusr"] == u["usrid"])))
            t.Row("user", ("usrid", u["usrid"]), ("usrnme", u["usrnme"]), ("prenme", u["prename"]), ("nme", u["name"]), ("email", u["email"]));
        return Reply.Ok(t);
    }

    static Row Change(Row link, Row info, int userId)
    {
        link["title"] = info["title"];
        link["dest"] = info["href"];
        link["info"] = info["info"];
        link["lmodusr"] = userId.ToString();
        link["lmodtme"] = Now;
        return link;
    }
}
