// SipServer (stand-in for the program's server): applicants, their normalisation and the users'
// applicant groups, as read and written by 041_VelneZa/src/UserAss.vb and Sipstd.vb.
// Data tables: applicants{auid, name} (original and normalised names), applicantTerms{atid, name,
// auid} (normalised applicants; auid: the normalised name's applicant), termApplicants{atid, auid},
// patentApplicants{docid, auid}, applicantGroups{agid, usrid, name, pms}, applicantGroupMembers
// {agid, auid}. Family counts are counted from the patents of the applicants.
// 146: applicant groups (UserAss actions 1-4, 6, 10, 14, 16, 18, 20);
// 136: search of normalised applicants (action 1) and their applicants (action 2);
// 153: normalised applicant of terms (action 1), applicants of legacy names (action 2).
using System.Text.RegularExpressions;
using static SipServer.Server;

namespace SipServer;

static class ApplicantProcesses
{
    public static void Register()
    {
        Handlers[146] = Groups;
        Handlers[136] = Classification;
        Handlers[153] = Standard;
    }

    static bool Same(string a, string b) => string.Equals(a, b, StringComparison.OrdinalIgnoreCase);

    static string Name(int auid) => Data["applicants"].FirstOrDefault(a => a.Int("auid") == auid)?["name"] ?? "";

    static IEnumerable<int> TermApplicants(int atid) =>
        Data["termApplicants"].Where(r => r.Int("atid") == atid).Select(r => r.Int("auid"));

    /// <summary>The families with a document of one of the applicants.</summary>
    static HashSet<int> Families(IEnumerable<int> auids)
    {
        var docs = Data["patentApplicants"].Where(p => auids.Contains(p.Int("auid"))).Select(p => p.Int("docid")).ToHashSet();
        return Data["patents"].Where(d => docs.Contains(d.Int("docid"))).Select(d => d.Int("famid")).ToHashSet();
    }

    static HashSet<int> TermFamilies(int atid) => Families(TermApplicants(atid).ToList());

    /// <summary>
    /// Terms{atid, name, cnt} with their applicants AssUni{auid, name}, AssRel{atid, auid} and
    /// partners (terms sharing families) RefLst{atid, refid, cnt}, RefTerms{atid, name, cnt}.
    /// </summary>
    static Tables Terms(IEnumerable<Row> terms)
    {
        var t = new Tables();
        var main = terms.ToList();
        var refs = new Dictionary<int, Row>();
        var seen = new HashSet<int>();
        foreach (var term in main)
        {
            int atid = term.Int("atid");
            var fams = TermFamilies(atid);
            t.Row("Terms", ("atid", atid), ("name", term["name"]), ("cnt", fams.Count));
            foreach (var auid in TermApplicants(atid))
            {
                t.Row("AssRel", ("atid", atid), ("auid", auid));
                if (seen.Add(auid)) t.Row("AssUni", ("auid", auid), ("name", Name(auid)));
            }
            foreach (var other in Data["applicantTerms"].Where(o => o.Int("atid") != atid))
            {
                int shared = TermFamilies(other.Int("atid")).Count(fams.Contains);
                if (shared == 0) continue;
                t.Row("RefLst", ("atid", atid), ("refid", other["atid"]), ("cnt", shared));
                if (!main.Any(m => m.Int("atid") == other.Int("atid"))) refs[other.Int("atid")] = other;
            }
        }
        foreach (var r in refs.Values) t.Row("RefTerms", ("atid", r["atid"]), ("name", r["name"]), ("cnt", TermFamilies(r.Int("atid")).Count));
        return t;
    }

    /// <summary>The groups the user sees: their own and those their network shares (pms 1).</summary>
    static IEnumerable<Row> VisibleGroups(Request r) =>
        Data["applicantGroups"].Where(g => g.Int("usrid") == r.UserId ||
            (g.Int("pms") == 1 && SessionProcesses.User(g.Int("usrid")).Int("treeid") == SessionProcesses.User(r.UserId).Int("treeid")));

    static Row OwnGroup(Request r, int agid) =>
        Data["applicantGroups"].FirstOrDefault(g => g.Int("agid") == agid && g.Int("usrid") == r.UserId)
        ?? throw new InvalidOperationException("No permission on the applicant group " + agid);

    static IEnumerable<int> Members(int agid) =>
        Data["applicantGroupMembers"].Where(m => m.Int("agid") == agid).Select(m => m.Int("auid"));

    static string GroupName(string name) =>
        name.Trim() == "" ? throw new InvalidOperationException("The group needs a name") : name.Trim();

    /// <summary>146: the applicant groups of the user, by info{action}.</summary>
    static Reply Groups(Request r)
    {
        var info = r.Info;
        var t = new Tables();
        switch (info.Int("action"))
        {
            case 1: // userassgrp{id, name, permission}
                t.Table("userassgrp");
                foreach (var g in VisibleGroups(r)) t.Row("userassgrp", ("id", g["agid"]), ("name", g["name"]), ("permission", g.Int("pms")));
                break;
            case 2: // info{agid} -> assunis{auid, ass}
                t.Table("assunis");
                var shown = VisibleGroups(r).FirstOrDefault(g => g.Int("agid") == info.Int("agid"))
                    ?? throw new InvalidOperationException("No permission on the applicant group " + info["agid"]);
                foreach (var auid in Members(shown.Int("agid"))) t.Row("assunis", ("auid", auid), ("ass", Name(auid)));
                break;
            case 3: // info{grpNme, netpms} -> assgroup{id, status}
                int agid = Data.NextId("applicantGroups", "agid");
                Data["applicantGroups"].Add(new Row { ["agid"] = agid.ToString(), ["usrid"] = r.UserId.ToString(), ["name"] = GroupName(info["grpNme"]), ["pms"] = info.Int("netpms").ToString() });
                t.Row("assgroup", ("id", agid), ("status", "CREATED"));
                break;
            case 4: // assgroup{id} -> assgroup{status}
                foreach (var id in r.Rows("assgroup").Select(g => g.Int("id")).ToList())
                {
                    Data["applicantGroups"].Remove(OwnGroup(r, id));
                    Data["applicantGroupMembers"].RemoveAll(m => m.Int("agid") == id);
                    t.Row("assgroup", ("status", "DELETED"));
                }
                break;
            case 6: // info{agid} + assrel{auid}
                int target = OwnGroup(r, info.Int("agid")).Int("agid");
                foreach (var auid in r.Rows("assrel").Select(a => a.Int("auid")).Distinct().Except(Members(target)).ToList())
                    Data["applicantGroupMembers"].Add(new Row { ["agid"] = target.ToString(), ["auid"] = auid.ToString() });
                t.Row("status", ("status", "OK"));
                break;
            case 10: // RenameG{agid, newName, netwPms}
                foreach (var q in r.Rows("RenameG"))
                {
                    var g = OwnGroup(r, q.Int("agid"));
                    g["name"] = GroupName(q["newName"]);
                    g["pms"] = q.Int("netwPms").ToString();
                }
                t.Row("status", ("status", "RENAMED"));
                break;
            case 14: // groups{id, name, pms} + assa{agid, auid, assa}
                t.Table("groups");
                t.Table("assa");
                foreach (var g in VisibleGroups(r))
                {
                    t.Row("groups", ("id", g["agid"]), ("name", g["name"]), ("pms", g.Int("pms")));
                    foreach (var auid in Members(g.Int("agid"))) t.Row("assa", ("agid", g["agid"]), ("auid", auid), ("assa", Name(auid)));
                }
                break;
            case 16: // info{svrtabid} -> Terms{atid, name, cnt, rcnt} + relations{atid, agid}, most result families first
                t.Table("Terms");
                t.Table("relations");
                var resultFams = ResultFamilies(info.Int("svrtabid"));
                var groups = VisibleGroups(r).ToList();
                var ranked = Data["applicantTerms"].Select(term => (term, fams: TermFamilies(term.Int("atid"))))
                    .Select(x => (x.term, x.fams, rcnt: x.fams.Count(resultFams.Contains))).Where(x => x.rcnt > 0).OrderByDescending(x => x.rcnt);
                foreach (var (term, fams, rcnt) in ranked)
                {
                    t.Row("Terms", ("atid", term["atid"]), ("name", term["name"]), ("cnt", fams.Count), ("rcnt", rcnt));
                    var auids = TermApplicants(term.Int("atid")).ToList();
                    foreach (var g in groups.Where(g => Members(g.Int("agid")).Intersect(auids).Any()))
                        t.Row("relations", ("atid", term["atid"]), ("agid", g["agid"]));
                }
                break;
            case 18: // info{agid} + ass{auid}
                var removed = r.Rows("ass").Select(a => a.Int("auid")).ToHashSet();
                int group = OwnGroup(r, info.Int("agid")).Int("agid");
                Data["applicantGroupMembers"].RemoveAll(m => m.Int("agid") == group && removed.Contains(m.Int("auid")));
                t.Row("status", ("status", "REMOVED"));
                break;
            case 20: // auids{auid} -> the terms of those applicants (original or normalised)
                var asked = r.Rows("auids").Select(a => a.Int("auid")).ToHashSet();
                return Reply.Ok(Terms(Data["applicantTerms"].Where(term =>
                    asked.Contains(term.Int("auid")) || TermApplicants(term.Int("atid")).Any(asked.Contains))));
            default:
                return new Reply(-1, "Unknown action " + info["action"]);
        }
        return Reply.Ok(t);
    }

    /// <summary>The families of the members of a result table.</summary>
    static HashSet<int> ResultFamilies(int svrTabId)
    {
        var members = Data["resultMembers"].Where(m => m.Int("svrtabid") == svrTabId).Select(m => m.Int("memid")).ToHashSet();
        return Data["patents"].Where(d => members.Contains(d.Int("memid"))).Select(d => d.Int("famid")).ToHashSet();
    }

    /// <summary>
    /// 136: info{action 1, srchexp (part of the name, * and ? as wildcards), atid (0: any)} -> the
    /// matching normalised applicants; info{action 2, atidlst "1,2"} -> AssUni{auid, name} of those.
    /// </summary>
    static Reply Classification(Request r)
    {
        var info = r.Info;
        switch (info.Int("action"))
        {
            case 1:
                var rx = new Regex(Regex.Escape(info["srchexp"].Trim()).Replace(@"\*", ".*").Replace(@"\?", "."), RegexOptions.IgnoreCase);
                return Reply.Ok(Terms(Data["applicantTerms"].Where(term =>
                    (info.Int("atid") == 0 || term.Int("atid") == info.Int("atid")) && rx.IsMatch(term["name"]))));
            case 2:
                var t = new Tables();
                t.Table("AssUni");
                var atids = info["atidlst"].Split(',', StringSplitOptions.RemoveEmptyEntries).Select(int.Parse);
                foreach (var auid in atids.SelectMany(TermApplicants).Distinct()) t.Row("AssUni", ("auid", auid), ("name", Name(auid)));
                return Reply.Ok(t);
            default:
                return new Reply(-1, "Unknown action " + info["action"]);
        }
    }

    /// <summary>
    /// 153: info{action 1} + atlist{atid} -> atidToAuidList{atid, auid} (each term's normalised
    /// applicant); info{action 2} + assnames{assname} -> ass{auid, assa} (applicants of that name).
    /// </summary>
    static Reply Standard(Request r)
    {
        var t = new Tables();
        switch (r.Info.Int("action"))
        {
            case 1:
                t.Table("atidToAuidList");
                foreach (var atid in r.Rows("atlist").Select(a => a.Int("atid")).Distinct())
                {
                    var term = Data["applicantTerms"].FirstOrDefault(x => x.Int("atid") == atid);
                    if (term != null) t.Row("atidToAuidList", ("atid", atid), ("auid", term["auid"]));
                }
                break;
            case 2:
                t.Table("ass");
                foreach (var name in r.Rows("assnames").Select(a => a["assname"].Trim()))
                    foreach (var a in Data["applicants"].Where(a => Same(a["name"], name)))
                        t.Row("ass", ("auid", a["auid"]), ("assa", a["name"]));
                break;
            default:
                return new Reply(-1, "Unknown action " + r.Info["action"]);
        }
        return Reply.Ok(t);
    }
}
