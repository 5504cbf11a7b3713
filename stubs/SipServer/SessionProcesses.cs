// SipServer (stand-in for the program's server): the processes of start-up and session: maintenance
// times, login, logout, password, user and network options, error report, help links, request
// manager, client address, the network's users (189, UserConfig action 4). Formats as read and
// written by the client (041_VelneZa/src).
using System.Globalization;
using System.Xml.Linq;
using static SipServer.Server;

namespace SipServer;

static class SessionProcesses
{
    public static void Register()
    {
        Handlers[11] = PlannedTimes;
        Handlers[4] = Handlers[181] = Login; // the TCP client sends 4 as 181
        Handlers[105] = Logout;
        Handlers[10] = ChangePassword;
        Handlers[132] = r => Options(r, "userOptions", "usrid", r.UserId);
        Handlers[133] = r => Options(r, "networkOptions", "treeid", r.Info.Int("treeid") > 0 ? r.Info.Int("treeid") : r.TreeId);
        Handlers[157] = ErrorReport;
        Handlers[161] = HelpLink;
        Handlers[117] = RequestManager;
        Handlers[182] = r => { var t = new Tables(); t.Table("ClientIP").Value = r.Client; return Reply.Ok(t); };
        Handlers[189] = UserConfig;
        BeforeLogin.UnionWith(new[] { 11, 4, 181, 157, 161, 182 });
    }

    static bool Same(string a, string b) => string.Equals(a, b, StringComparison.OrdinalIgnoreCase);

    public static Row User(int id) => Data["users"].First(u => u.Int("usrid") == id);

    static Row Network(int id) => Data["networks"].FirstOrDefault(n => n.Int("treeid") == id) ?? new Row();

    /// <summary>11: maintenance times not yet over (BusinessLogic dialect; success means "connected").</summary>
    static Reply PlannedTimes(Request r)
    {
        var root = new XElement("RN");
        foreach (var d in Data["downTimes"].Where(d => Utc(d["end"]) > DateTime.UtcNow))
            root.Add(new XElement("ServerDownTime", new XElement("ID", d["id"]), new XElement("Start", d["start"]),
                new XElement("End", d["end"]), new XElement("Information", d["information"]),
                new XElement("IsUpdate", d.Bool("isUpdate") ? "1" : "0")));
        return Reply.Ok(root.ToString(SaveOptions.DisableFormatting));
    }

    /// <summary>"yyyy-MM-ddTHH:mm:ss+H" (whole-hour offset) as UTC.</summary>
    static DateTime Utc(string s) =>
        DateTime.ParseExact(s[..19], "s", CultureInfo.InvariantCulture).AddHours(-int.Parse(s[19..]));

    /// <summary>181: checks name and password; answers the user's fields and the start-up tables.</summary>
    static Reply Login(Request r)
    {
        var info = r.Info;
        var user = Data["users"].FirstOrDefault(u => Same(u["usrnme"], info["usrnme"]));
        if (user == null || user["pw"] != info["pw"])
            return new Reply(-6, "Invalid user name or password");
        int id = user.Int("usrid"), tree = user.Int("treeid");
        Sessions.Add(id);
        var t = new Tables().Row("result",
            ("usrid", id), ("treeid", tree), ("tname", Network(tree)["tname"]),
            ("prename", user["prename"]), ("name", user["name"]), ("email", user["email"]),
            ("isSuperAdm", user.Bool("isSuperAdm")),
            // Licence and subscriptions stay in force: no licence tier, no running subscription,
            // no paid service; no data changes this.
            ("inavtype", 0), ("dwnldvalid", ""), ("srchvalid", ""), ("lsvalid", ""),
            ("dwnld", false), ("srch", false), ("lsdwnld", false), ("pubKey", ""),
            ("PROCESSACTIVE", false), ("ONDEMANDTRANSACTIVE", false), ("LIGHTHOUSETRANSACTIVE", false),
            ("SearchHistoryMigrated", true));
        OptionRows(t, "UserOptionList", Data["userOptions"].Where(o => o.Int("usrid") == id));
        OptionRows(t, "NetworkOptionList", Data["networkOptions"].Where(o => o.Int("treeid") == tree));
        if (Network(tree)["logo"] != "") t.Row("logo", ("logo", Network(tree)["logo"]));
        foreach (var f in Data["fields"].Where(f => f.Int("treeid") == tree)) t.Row("FieldList", f, "id", "name");
        NetworkUsers(t, tree);
        return Reply.Ok(t);
    }

    /// <summary>Users and user groups of a network: tables Usr, NetworkGroups, NetworkGroupRel.</summary>
    public static void NetworkUsers(Tables t, int tree)
    {
        var users = Data["users"].Where(u => u.Int("treeid") == tree).ToList();
        foreach (var u in users)
            t.Row("Usr", ("usrid", u["usrid"]), ("usrnme", u["usrnme"]), ("email", u["email"]), ("prenme", u["prename"]), ("nme", u["name"]));
        var groups = Data["groups"].Where(g => g.Int("treeid") == tree).ToList();
        foreach (var g in groups) t.Row("NetworkGroups", g, "usrgrpid", "grpterm");
        foreach (var gu in Data["groupUsers"].Where(gu => groups.Any(g => g["usrgrpid"] == gu["usrgrpid"])))
            t.Row("NetworkGroupRel", gu, "usrgrpid", "usrid");
    }

    /// <summary>189: info{action 4} -> the users of the caller's network (Usr, as NetworkUsers).</summary>
    static Reply UserConfig(Request r)
    {
        if (r.Info.Int("action") != 4) return new Reply(-1, "Unknown action " + r.Info["action"]);
        var t = new Tables();
        NetworkUsers(t, r.TreeId);
        return Reply.Ok(t);
    }

    static Reply Logout(Request r)
    {
        Sessions.Remove(r.UserId);
        return Reply.Ok("");
    }

    /// <summary>10: info{oldpw, newpw} -> result{pwchange TRUE|FALSE, reason}.</summary>
    static Reply ChangePassword(Request r)
    {
        var user = User(r.UserId);
        var info = r.Info;
        if (user["pw"] != info["oldpw"])
            return Reply.Ok(new Tables().Row("result", ("pwchange", "FALSE"), ("reason", "The old password is wrong")));
        user["pw"] = info["newpw"];
        return Reply.Ok(new Tables().Row("result", ("pwchange", "TRUE"), ("reason", "")));
    }

    static void OptionRows(Tables t, string table, IEnumerable<Row> options)
    {
        t.Table(table);
        foreach (var o in options) t.Row(table, o, "name", "type", "value");
    }

    /// <summary>
    /// 132/133: info{action 16 get (allOptions or the names of optionList), 15 set} + optionList
    /// {name, type, value}; answers optionList{name, type, value}. Options are kept per owner.
    /// </summary>
    static Reply Options(Request r, string table, string ownerField, int owner)
    {
        var info = r.Info;
        var names = r.Rows("optionList");
        var own = Data[table].Where(o => o.Int(ownerField) == owner).ToList();
        var t = new Tables();
        switch (info.Int("action"))
        {
            case 16:
                OptionRows(t, "optionList", own.Where(o => info.Bool("allOptions") || names.Any(n => Same(n["name"], o["name"]))));
                break;
            case 15:
                t.Table("optionList");
                foreach (var n in names.Where(n => n["type"] != ""))
                {
                    var o = own.FirstOrDefault(x => Same(x["name"], n["name"]));
                    if (o == null)
                    {
                        own.Add(o = new Row { [ownerField] = owner.ToString(), ["name"] = n["name"] });
                        Data[table].Add(o);
                    }
                    o["type"] = n["type"];
                    o["value"] = n["value"];
                    t.Row("optionList", o, "name", "type", "value");
                }
                break;
            default:
                return new Reply(-1, "Unknown action " + info["action"]);
        }
        return Reply.Ok(t);
    }

    /// <summary>157: plain text "userid username" line, then the report; kept in errorReports.</summary>
    static Reply ErrorReport(Request r)
    {
        Data["errorReports"].Add(new Row { ["usrid"] = r.UserId.ToString(), ["time"] = DateTime.Now.ToString("yyyyMMddHHmmss"), ["text"] = r.Text });
        Console.WriteLine("error report: " + r.Text);
        return Reply.Ok("");
    }

    /// <summary>161: info{helpname, version} -> helplinks{url, helpname, version}.</summary>
    static Reply HelpLink(Request r)
    {
        var info = r.Info;
        var t = new Tables();
        t.Table("helplinks");
        foreach (var h in Data["helpLinks"].Where(h => Same(h["helpname"], info["helpname"])))
            t.Row("helplinks", ("url", h["url"]), ("helpname", h["helpname"]), ("version", info["version"]));
        return Reply.Ok(t);
    }

    /// <summary>117: Info{} + RequestList{id, key, xmlReq, procNo}; runs each request in id order
    /// and answers ResponseList{key, retId, response}.</summary>
    static Reply RequestManager(Request r)
    {
        var t = new Tables();
        t.Table("ResponseList");
        foreach (var q in r.Rows("RequestList").OrderBy(q => q.Int("id")))
        {
            var sub = Dispatch(new Request { Proc = q.Int("procNo"), Sid = r.Sid, UserId = r.UserId, TreeId = r.TreeId, Text = q["xmlReq"], Client = r.Client });
            t.Row("ResponseList", ("key", q["key"]), ("retId", sub.Id), ("response", sub.Text));
        }
        return Reply.Ok(t);
    }
}
