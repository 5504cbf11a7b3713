// SipServer (stand-in for the program's server): process 127, document comments and their
// statuses in the older form of 041_VelneZa/src/ServerDocComment.vb, as 019's evaluation import
// reads the statuses and writes the comments and 005's comment history changes and removes them.
// info{action}: 5 the status list, 6 a new comment {docId, memId, statid, cmttext}, 7 removes a
// comment {cmtid}, 8 changes one {cmtid, statid, cmttext}, 9 the comments of a document {docid,
// memid}. The comments and statuses are those of process 165 (tables docComments and
// DocCommentStatus, CoreProcesses.cs).
using static SipServer.Server;

namespace SipServer;

static class DocCommentProcesses
{
    public static void Register()
    {
        Handlers[127] = DocComments;
    }

    static Reply DocComments(Request r)
    {
        var info = r.Info;
        var t = new Tables();
        switch (info.Int("action"))
        {
            case 5:
                StatusList(t);
                break;
            case 6:
                if (!Data["patents"].Any(p => p.Int("docid") == info.Int("docId") && p.Int("memid") == info.Int("memId")))
                    throw new Exception($"Document {info["docId"]} of member {info["memId"]} not found");
                if (!Data["DocCommentStatus"].Any(s => s.Int("ID") == info.Int("statid"))) throw new Exception($"Status {info["statid"]} not found");
                var now = DateTime.Now.ToString("yyyyMMddHHmmss");
                var c = new Row
                {
                    ["cmtid"] = Data.NextId("docComments", "cmtid").ToString(), ["docid"] = info["docId"], ["memid"] = info["memId"],
                    ["statid"] = info["statid"], ["cmt"] = info["cmttext"], ["isAdv"] = "0", ["crUsr"] = r.UserId.ToString(), ["crDte"] = now,
                    ["lModUsr"] = r.UserId.ToString(), ["lMod"] = now,
                };
                Data["docComments"].Add(c);
                t.Row("info", ("success", true), ("cmtId", c["cmtid"]));
                break;
            case 7:
                if (Data["docComments"].RemoveAll(x => x.Int("cmtid") == info.Int("cmtid")) == 0) throw new Exception($"Comment {info["cmtid"]} not found");
                break;
            case 8:
                var e = Data["docComments"].FirstOrDefault(x => x.Int("cmtid") == info.Int("cmtid")) ?? throw new Exception($"Comment {info["cmtid"]} not found");
                if (!Data["DocCommentStatus"].Any(s => s.Int("ID") == info.Int("statid"))) throw new Exception($"Status {info["statid"]} not found");
                (e["statid"], e["cmt"], e["lModUsr"], e["lMod"]) = (info["statid"], info["cmttext"], r.UserId.ToString(), DateTime.Now.ToString("yyyyMMddHHmmss"));
                break;
            case 9:
                CommentList(t, Data["docComments"].Where(x => x.Int("docid") == info.Int("docid") && x.Int("memid") == info.Int("memid")));
                break;
            default: return new Reply(-1, "Unknown action " + info["action"]);
        }
        return Reply.Ok(t);
    }

    /// <summary>CmtStatusList{statId, txt, val, pms, clr, ico}: all statuses (also in 128's reply).</summary>
    public static void StatusList(Tables t)
    {
        t.Table("CmtStatusList");
        foreach (var s in Data["DocCommentStatus"])
            t.Row("CmtStatusList", ("statId", s["ID"]), ("txt", s["Description"]), ("val", s["Value"]), ("pms", s["pms"]), ("clr", s["clr"]), ("ico", s["Icon"]));
    }

    /// <summary>DocCommentList{cmtId, docId, famid, statid, cmtText, cc, docNo, kd, crDte, lMod, crUsr*, lModUsr*} (also in 128's reply).</summary>
    public static void CommentList(Tables t, IEnumerable<Row> comments)
    {
        t.Table("DocCommentList");
        foreach (var c in comments)
        {
            var p = Data["patents"].First(x => x.Int("docid") == c.Int("docid"));
            Row cr = User(c.Int("crUsr")), mod = User(c.Int("lModUsr"));
            t.Row("DocCommentList", ("cmtId", c["cmtid"]), ("docId", c["docid"]), ("famid", p["famid"]), ("statid", c["statid"]),
                ("cmtText", c["cmt"]), ("cc", p["cc"]), ("docNo", p["docno"]), ("kd", p["kd"]), ("crDte", c["crDte"]), ("lMod", c["lMod"]),
                ("crUsr", c["crUsr"]), ("crUsrNme", cr["usrnme"]), ("crEmail", cr["email"]), ("crPreName", cr["prename"]), ("crSurName", cr["name"]),
                ("lModUsr", c["lModUsr"]), ("lModUsrNme", mod["usrnme"]), ("lModEmail", mod["email"]), ("lModPreName", mod["prename"]),
                ("lModSurName", mod["name"]));
        }
    }

    static Row User(int id) => Data["users"].FirstOrDefault(u => u.Int("usrid") == id) ?? new Row();
}
