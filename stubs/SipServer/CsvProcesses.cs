// SipServer (stand-in for the program's server): the CSV download of a result list
// (005_DownloadArea/src/ServerCommunicator.vb DownloadCSV / DownloadDocNoLst, CSVDownloader.vb),
// from the data file's tables resultMembers, patents, priorities, patentApplicants, applicants,
// fields and fieldValues; patentInventors{docid, iuid, name}.
using System.Globalization;
using static SipServer.Server;

namespace SipServer;

static class CsvProcesses
{
    public static void Register()
    {
        Handlers[122] = Download;
    }

    /// <summary>The client's separator between the additional fields' header and the rows.</summary>
    const string HeadSeparator = "§||||§";

    /// <summary>
    /// 122: info{complRes (the whole result list svrTabId, else the members of memlist{mid}),
    /// separator, addfld, docid, excellink, appendexcellink, onlyDocnoLst, asTxtFormat} -> text, one
    /// line a member (its latest document): with onlyDocnoLst "CC DocNo KD" (asTxtFormat) or those
    /// three quoted; else the quoted columns DocNo, title, filing date, first publication, grant,
    /// priority, applicants, inventors, [the network's additional fields,] link (its PDF; with
    /// appendexcellink as the spreadsheet formula named excellink), led by the docid with docid.
    /// With addfld the field names, quoted, come first, ended by §||||§. Text is XML-escaped, as the
    /// client takes tags and entities out of the reply.
    /// </summary>
    static Reply Download(Request r)
    {
        var info = r.Info;
        var members = info.Bool("complRes")
            ? Data["resultMembers"].Where(m => m.Int("svrtabid") == info.Int("svrTabId")).Select(m => m.Int("memid"))
            : r.Rows("memlist").Select(m => m.Int("mid"));
        var docs = members.Distinct()
            .Select(m => Data["patents"].Where(p => p.Int("memid") == m).OrderByDescending(p => p["pubdat"]).FirstOrDefault())
            .OfType<Row>().ToList();
        string sep = info["separator"] != "" ? info["separator"] : ";";
        var text = new System.Text.StringBuilder();

        if (info.Bool("onlyDocnoLst"))
        {
            foreach (var d in docs)
                text.Append(info.Bool("asTxtFormat") ? $"{d["cc"]} {d["docno"]} {d["kd"]}"
                    : string.Join(sep, new[] { d["cc"], d["docno"], d["kd"] }.Select(Quote))).Append("\r\n");
            return Reply.Ok(Escape(text.ToString()));
        }

        var fields = info.Bool("addfld") ? Data["fields"].Where(f => f.Int("treeid") == r.TreeId).ToList() : new List<Row>();
        if (info.Bool("addfld"))
            text.Append(string.Join(sep, fields.Select(f => Quote(f["name"])))).Append(HeadSeparator);
        foreach (var d in docs)
        {
            var memberDocs = Data["patents"].Where(p => p["memid"] == d["memid"]).ToList();
            var granted = memberDocs.Where(p => p["kd"].StartsWith("B") || p["kd"].StartsWith("C")).Select(p => p["pubdat"]).DefaultIfEmpty("").Min();
            var prio = Data["priorities"].Where(p => p["memid"] == d["memid"]).OrderBy(p => p["prioFiled"]).FirstOrDefault();
            var applicants = Data["patentApplicants"].Where(a => a["docid"] == d["docid"])
                .Select(a => Data["applicants"].FirstOrDefault(n => n["auid"] == a["auid"])?["name"]).OfType<string>().ToList();
            if (applicants.Count == 0 && d["applicant"] != "") applicants.Add(d["applicant"]);
            var inventors = Data["patentInventors"].Where(i => i["docid"] == d["docid"]).Select(i => i["name"]);
            string url = $"http://www.imageserver1.example/PDF.aspx?cc={d["cc"]}&docno={d["docno"]}&kd={d["kd"]}";

            var cols = new List<string>();
            if (info.Bool("docid")) cols.Add(d["docid"]);
            cols.AddRange(new[]
            {
                $"{d["cc"]} {d["docno"]} {d["kd"]}", d["title"], Date(d["filed"]), Date(memberDocs.Min(p => p["pubdat"])!), Date(granted ?? ""),
                prio == null ? "" : $"{prio["prioCc"]} {prio["prioNo"]} {prio["prioKd"]} {Date(prio["prioFiled"])}",
                string.Join("; ", applicants), string.Join("; ", inventors),
            });
            cols.AddRange(fields.Select(f => Data["fieldValues"].FirstOrDefault(v => v["fldid"] == f["id"] && v["docid"] == d["docid"])?["value"] ?? ""));
            cols.Add(info.Bool("appendexcellink") && info["excellink"] != "" ? $"={info["excellink"]}(\"{url}\")" : url);
            text.Append(string.Join(sep, cols.Select(Quote))).Append("\r\n");
        }
        return Reply.Ok(Escape(text.ToString()));
    }

    static string Quote(string s) => "\"" + s.Replace("\"", "\"\"") + "\"";

    /// <summary>A data date yyyyMMdd as yyyy-MM-dd; "" when there is none.</summary>
    static string Date(string d) =>
        DateTime.TryParseExact(d, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out var v) ? v.ToString("yyyy-MM-dd") : "";

    static string Escape(string s) => s.Replace("&", "&#38;").Replace("<", "&#60;").Replace(">", "&#62;");
}
