// SipServer (stand-in for the program's server): the processes of the search history, projects,
// workflows and evaluations, as the managers of 041_VelneZa/src write and read them:
// 114 search history (History/sbo_search_history_classes.vb, History/Entry/Base.vb), 162 projects
// (Projects/*), 171 processes (Processes/*), 169 tasks (Tasks/TaskManager.vb, Task.vb, XML/*),
// 31 task items (Tasks/Items/*), 170 research tasks (Tasks/Research/*), 163 advanced evaluations
// (AdvancedEvaluation/*), 165 document comments and their statuses (Evaluation/DocCmt.vb, XML/*,
// Status/*), 58 family comments (ServerFamComment.vb, ServerFamCmtList.vb, ServerDocComment.vb),
// 134 additional fields (InAdditionalField.vb) and 116, their older number that also keeps the read
// state of members (ServerMemStat.vb), 168 address book (NetworkGroups/*); and the start-up tables of
// these areas in the login reply (027 WeldaBexApp.InitSharedObjects reads them there).
// Processes, tasks, task statuses, projects, project groups, comment statuses, task items and
// research tasks are the rows of the entity tables of process 6 (BusinessProcesses.cs), with the
// fields this protocol adds; dates there are yyyy-MM-ddTHH:mm:ss+H, here yyyyMMddHHmmss.
using System.Xml.Linq;
using static SipServer.Server;

namespace SipServer;

static class CoreProcesses
{
    public static void Register()
    {
        var login = Handlers[181];
        Handlers[4] = Handlers[181] = r => Login(r, login(r));
        Handlers[114] = History;
        Handlers[162] = Projects;
        Handlers[171] = Processes;
        Handlers[169] = Tasks;
        Handlers[31] = TaskItems;
        Handlers[170] = ResearchTasks;
        Handlers[163] = Evaluations;
        Handlers[165] = DocComments;
        Handlers[58] = FamilyComments;
        Handlers[116] = Handlers[134] = AdditionalFields;
        Handlers[168] = r => { var t = new Tables(); SessionProcesses.NetworkUsers(t, r.TreeId); return Reply.Ok(t); };
    }

    // ---- helpers ----

    static string Now => DateTime.Now.ToString("yyyyMMddHHmmss");

    /// <summary>Now as the entity tables write it.</summary>
    static string EntityNow => DateTime.Now.ToString("yyyy-MM-dd'T'HH:mm:ss+") + (int)TimeZoneInfo.Local.GetUtcOffset(DateTime.Now).TotalHours;

    /// <summary>An entity date (yyyy-MM-ddTHH:mm:ss+H) as yyyyMMddHHmmss.</summary>
    static string Date(string d) => d.Length < 19 ? "" : d[..19].Replace("-", "").Replace("T", "").Replace(":", "");

    static Row Add(string table, params (string Name, object? Value)[] fields)
    {
        var row = new Row();
        foreach (var f in fields) row[f.Name] = Dialect.Text(f.Value);
        Data[table].Add(row);
        return row;
    }

    static Row? UserRow(int id) => Data["users"].FirstOrDefault(u => u.Int("usrid") == id);
    static string UserName(int id) => UserRow(id)?["usrnme"] ?? "";
    static bool SuperAdmin(int user) => UserRow(user)?.Bool("isSuperAdm") ?? false;
    static Row? Patent(int docId) => Data["patents"].FirstOrDefault(p => p.Int("docid") == docId);
    static Reply Unknown(Request r) => new(-1, "Unknown action " + r.Info["action"]);

    /// <summary>The project the client works in (its INavInfo row), 0 for none.</summary>
    static int ActiveProject(Request r) => r.Rows("INavInfo").FirstOrDefault()?.Int("prjId") ?? 0;

    /// <summary>A result table (resultTables, resultMembers) of the members of the documents; the
    /// reply a search gives: /Search/info/V{svrtabid, svrtab, maxdoc, maxmem, maxfam}.</summary>
    static Reply SearchResult(Request r, IEnumerable<int> docIds)
    {
        var ids = docIds.ToHashSet();
        var mems = Data["patents"].Where(p => ids.Contains(p.Int("docid"))).Select(p => p.Int("memid")).Distinct().ToList();
        var docs = Data["patents"].Where(p => mems.Contains(p.Int("memid"))).ToList();
        int id = Math.Max(Data.NextId("resultTables", "svrtabid"), Data.NextId("resultMembers", "svrtabid"));
        Add("resultTables", ("svrtabid", id), ("usrid", r.UserId), ("saved", 0));
        Data["resultMembers"].AddRange(mems.Select(m => new Row { ["svrtabid"] = id.ToString(), ["memid"] = m.ToString() }));
        var v = new XElement("V", new XAttribute("svrtabid", id), new XAttribute("svrtab", "RES_" + id), new XAttribute("maxdoc", docs.Count),
            new XAttribute("maxmem", mems.Count), new XAttribute("maxfam", docs.Select(d => d.Int("famid")).Distinct().Count()));
        return Reply.Ok(new XElement("Search", new XElement("info", v)).ToString(SaveOptions.DisableFormatting));
    }

    /// <summary>The login reply with the tables of projects, tasks, processes, history and
    /// research tasks of the user added.</summary>
    static Reply Login(Request r, Reply reply)
    {
        if (reply.Id != 0) return reply;
        var root = XElement.Parse(reply.Text);
        int user = int.Parse(root.Element("result")!.Element("Row")!.Element("usrid")!.Value);
        var t = new Tables();
        ProjectTables(t, VisibleProjects(user));
        TaskTables(t, Data["Task"]);
        foreach (var s in Data["TaskStatus"])
            t.Row("InpTaskStat", ("statid", s["ID"]), ("text", s["Text"]), ("ico", s["Icon"]), ("isfinish", s.Bool("IsFinish")),
                ("type", s["Type"]), ("color", s["Color"]), ("value", s["SortValue"]));
        ProcessTables(t, Data["Process"]);
        HistoryTables(t, user);
        ResearchTables(t, VisibleResearchTasks(user));
        root.Add(XElement.Parse(t.ToString()).Elements());
        return new Reply(0, root.ToString(SaveOptions.DisableFormatting));
    }

    // ---- 114: search history. shSessions{shId, usrid, name, isTemp, crTime}, shEntries{id, shId,
    // cond, svrTabId, crTime}. Each user works in a temporary session; saving copies it to a named
    // session, opening copies a named session into it. cond is the entry's shEntry table as XML. ----

    static Row TempSession(int user) =>
        Data["shSessions"].FirstOrDefault(s => s.Int("usrid") == user && s.Bool("isTemp"))
        ?? Add("shSessions", ("shId", Data.NextId("shSessions", "shId")), ("usrid", user), ("name", ""), ("isTemp", true), ("crTime", Now));

    static List<Row> Entries(Row session) => Data["shEntries"].Where(e => e["shId"] == session["shId"]).ToList();

    static Row OwnSession(Request r, int shId) =>
        Data["shSessions"].FirstOrDefault(s => s.Int("shId") == shId && s.Int("usrid") == r.UserId) ?? throw new Exception($"Session {shId} not found");

    static Row OwnEntry(Request r, int id) =>
        Data["shEntries"].FirstOrDefault(e => e.Int("id") == id && Data["shSessions"].Any(s => s["shId"] == e["shId"] && s.Int("usrid") == r.UserId))
        ?? throw new Exception($"History entry {id} not found");

    static void EntryRows(Tables t, IEnumerable<Row> entries)
    {
        t.Table("SHEntries");
        foreach (var e in entries) t.Row("SHEntries", e, "id", "shId", "cond", "svrTabId", "crTime");
    }

    static void HistoryTables(Tables t, int user)
    {
        TempSession(user);
        var sessions = Data["shSessions"].Where(s => s.Int("usrid") == user).OrderBy(s => !s.Bool("isTemp")).ToList();
        t.Table("SHIndex");
        foreach (var s in sessions) t.Row("SHIndex", s, "shId", "name", "isTemp", "crTime");
        EntryRows(t, sessions.SelectMany(Entries));
    }

    /// <summary>Copies the entries of one session into another (new ids).</summary>
    static List<Row> CopyEntries(Row from, Row to) => Entries(from).Select(e =>
        Add("shEntries", ("id", Data.NextId("shEntries", "id")), ("shId", to["shId"]), ("cond", e["cond"]), ("svrTabId", e["svrTabId"]), ("crTime", e["crTime"]))).ToList();

    static void DeleteSession(Row s)
    {
        Data["shEntries"].RemoveAll(e => e["shId"] == s["shId"]);
        Data["shSessions"].Remove(s);
    }

    static Reply History(Request r)
    {
        var info = r.Info;
        var t = new Tables();
        var temp = TempSession(r.UserId);
        var ids = r.Rows("Entries").Select(e => e.Int("serverId")).ToHashSet();
        switch (info.Int("action"))
        {
            case 1: HistoryTables(t, r.UserId); break;
            case 3: // the temporary session saved under a name; one of that name is replaced
                foreach (var old in Data["shSessions"].Where(s => s.Int("usrid") == r.UserId && !s.Bool("isTemp") && s["name"] == info["shName"]).ToList())
                    DeleteSession(old);
                var saved = Add("shSessions", ("shId", Data.NextId("shSessions", "shId")), ("usrid", r.UserId), ("name", info["shName"]), ("isTemp", false), ("crTime", Now));
                t.Row("Session", ("id", saved["shId"]));
                EntryRows(t, CopyEntries(temp, saved));
                break;
            case 4: DeleteSession(OwnSession(r, info.Int("shId"))); break;
            case 5: // a saved session opened: its entries replace those of the temporary one
                var open = OwnSession(r, info.Int("shId"));
                Data["shEntries"].RemoveAll(e => e["shId"] == temp["shId"]);
                CopyEntries(open, temp);
                break;
            case 6:
                var entries = Entries(temp);
                var cond = new Tables().Row("shEntry", ("searchQuery", info["shCond"]), ("idx", entries.Count + 1), ("svrTabId", info["svrTabid"]));
                var e = Add("shEntries", ("id", Data.NextId("shEntries", "id")), ("shId", temp["shId"]), ("cond", cond.ToString()), ("svrTabId", info.Int("svrTabid")), ("crTime", Now));
                t.Row("Info", e, "id", "crTime");
                break;
            case 7: OwnSession(r, info.Int("shId"))["name"] = info["shName"]; break;
            case 8:
                var upd = OwnEntry(r, info.Int("serverId"));
                upd["cond"] = info["shCond"];
                upd["svrTabId"] = info["svrTabid"];
                break;
            case 9: EntryRows(t, new[] { OwnEntry(r, info.Int("serverId")) }); break;
            case 13: Data["shEntries"].RemoveAll(x => x["shId"] == temp["shId"]); break;
            case 14: EntryRows(t, ids.Select(id => OwnEntry(r, id))); break;
            case 15: foreach (var id in ids) Data["shEntries"].Remove(OwnEntry(r, id)); break;
            case 17:
                var found = Data["shEntries"].Where(x => x.Int("svrTabId") == info.Int("rstId") && x.Int("svrTabId") != 0)
                    .Select(x => Data["shSessions"].First(s => s["shId"] == x["shId"])).FirstOrDefault(s => s.Int("usrid") == r.UserId);
                if (found != null) t.Row("SHIndex", found, "shId", "name", "isTemp", "crTime");
                break;
            default: return Unknown(r);
        }
        return Reply.Ok(t);
    }

    // ---- 162: projects. Project{ID, Name, Owner, CreationTime, Description, docCmtShowOpt},
    // projectFolders{pid, sgtid}, ProjectGroup{ID, Project, Name, type}, projectGroupUsers{grpid,
    // usrid}, projectGroupNetworkGroups{grpid, netwgrpid}, projectFolderPms{grpid, sgtid, pms}. A
    // user sees the projects he owns or is in a group of (directly or through a network group). ----

    static IEnumerable<Row> Groups(Row project) => Data["ProjectGroup"].Where(g => g["Project"] == project["ID"]);

    static bool InGroup(Row g, int user) =>
        Data["projectGroupUsers"].Any(u => u["grpid"] == g["ID"] && u.Int("usrid") == user) ||
        Data["projectGroupNetworkGroups"].Any(n => n["grpid"] == g["ID"] && Data["groupUsers"].Any(u => u["usrgrpid"] == n["netwgrpid"] && u.Int("usrid") == user));

    static List<Row> VisibleProjects(int user) => Data["Project"]
        .Where(p => SuperAdmin(user) || p.Int("Owner") == user || Groups(p).Any(g => InGroup(g, user))).ToList();

    static void ProjectTables(Tables t, IEnumerable<Row> projects)
    {
        foreach (var name in new[] { "Projects", "InpProjSgtRel", "InpGroup", "InpGrpRel", "InpNetwGrpRel", "InpSgtPms" }) t.Table(name);
        foreach (var p in projects)
        {
            t.Row("Projects", ("pid", p["ID"]), ("name", p["Name"]), ("dsc", p["Description"]), ("crtme", Date(p["CreationTime"])),
                ("usrid", p["Owner"]), ("usrnme", UserName(p.Int("Owner"))));
            foreach (var f in Data["projectFolders"].Where(f => f["pid"] == p["ID"])) t.Row("InpProjSgtRel", f, "pid", "sgtid");
            foreach (var g in Groups(p))
            {
                t.Row("InpGroup", ("grpid", g["ID"]), ("pid", p["ID"]), ("name", g["Name"]), ("type", g.Int("type")));
                foreach (var u in Data["projectGroupUsers"].Where(u => u["grpid"] == g["ID"])) t.Row("InpGrpRel", u, "grpid", "usrid");
                foreach (var n in Data["projectGroupNetworkGroups"].Where(n => n["grpid"] == g["ID"])) t.Row("InpNetwGrpRel", n, "grpid", "netwgrpid");
                foreach (var s in Data["projectFolderPms"].Where(s => s["grpid"] == g["ID"])) t.Row("InpSgtPms", s, "grpid", "sgtid", "pms");
            }
        }
    }

    static void DeleteGroup(Row g)
    {
        foreach (var table in new[] { "projectGroupUsers", "projectGroupNetworkGroups", "projectFolderPms" })
            Data[table].RemoveAll(x => x["grpid"] == g["ID"]);
        Data["ProjectGroup"].Remove(g);
    }

    /// <summary>Folders, groups and their users, network groups and folder permissions of a
    /// project as the request lists them (groups by the request's ids, new ones get server ids).</summary>
    static void SetProjectContent(Request r, Row p)
    {
        Data["projectFolders"].RemoveAll(f => f["pid"] == p["ID"]);
        foreach (var f in r.Rows("Folders")) Add("projectFolders", ("pid", p["ID"]), ("sgtid", f["folderId"]));
        var ids = new Dictionary<string, string>();
        foreach (var g in r.Rows("Groups"))
        {
            var row = Groups(p).FirstOrDefault(x => x["ID"] == g["grpid"]);
            if (g.Bool("delete")) { if (row != null) DeleteGroup(row); continue; }
            row ??= Add("ProjectGroup", ("ID", Data.NextId("ProjectGroup", "ID")), ("Project", p["ID"]));
            row["Name"] = g["name"];
            row["type"] = g["type"];
            ids[g["grpid"]] = row["ID"];
            foreach (var table in new[] { "projectGroupUsers", "projectGroupNetworkGroups", "projectFolderPms" })
                Data[table].RemoveAll(x => x["grpid"] == row["ID"]);
        }
        foreach (var u in r.Rows("GroupRel").Where(u => ids.ContainsKey(u["grpId"]))) Add("projectGroupUsers", ("grpid", ids[u["grpId"]]), ("usrid", u["usrId"]));
        foreach (var n in r.Rows("GroupNetwGroupRel").Where(n => ids.ContainsKey(n["grpId"]))) Add("projectGroupNetworkGroups", ("grpid", ids[n["grpId"]]), ("netwgrpid", n["netwGrpId"]));
        foreach (var s in r.Rows("SegmentPms").Where(s => ids.ContainsKey(s["grpId"]))) Add("projectFolderPms", ("grpid", ids[s["grpId"]]), ("sgtid", s["sgtId"]), ("pms", s["pms"]));
    }

    static Reply Projects(Request r)
    {
        var info = r.Info;
        var t = new Tables();
        var project = Data["Project"].FirstOrDefault(p => p.Int("ID") == info.Int("pid"));
        if (info.Int("action") is 2 or 3 && project == null) throw new Exception($"Project {info["pid"]} not found");
        switch (info.Int("action"))
        {
            case 1:
                project = Add("Project", ("ID", Data.NextId("Project", "ID")), ("Name", info["name"]), ("Description", info["dsc"]),
                    ("docCmtShowOpt", info["docCmtShowOpt"]), ("Owner", r.UserId), ("CreationTime", EntityNow));
                SetProjectContent(r, project);
                ProjectTables(t, new[] { project });
                break;
            case 2:
                project!["Name"] = info["name"];
                project["Description"] = info["dsc"];
                SetProjectContent(r, project);
                ProjectTables(t, new[] { project });
                break;
            case 3:
                foreach (var g in Groups(project!).ToList()) DeleteGroup(g);
                Data["projectFolders"].RemoveAll(f => f["pid"] == project!["ID"]);
                Data["Project"].Remove(project!);
                break;
            case 4: ProjectTables(t, VisibleProjects(r.UserId)); break;
            default: return Unknown(r);
        }
        return Reply.Ok(t);
    }

    // ---- 171: processes. Process{ID, Name}, processAdmins{procid, usrid}. ----

    static void ProcessTables(Tables t, IEnumerable<Row> processes)
    {
        t.Table("InpProcess");
        t.Table("InpProcessAdminRel");
        foreach (var p in processes)
        {
            t.Row("InpProcess", ("procid", p["ID"]), ("text", p["Name"]));
            foreach (var a in Data["processAdmins"].Where(a => a["procid"] == p["ID"])) t.Row("InpProcessAdminRel", a, "procid", "usrid");
        }
    }

    static void SetAdmins(Request r, string procId)
    {
        Data["processAdmins"].RemoveAll(a => a["procid"] == procId);
        foreach (var a in r.Rows("ProcessAdminRel")) Add("processAdmins", ("procid", procId), ("usrid", a["usrId"]));
    }

    static Reply Processes(Request r)
    {
        var t = new Tables();
        var row = r.Rows("Process").FirstOrDefault() ?? new Row();
        var process = Data["Process"].FirstOrDefault(p => p.Int("ID") == row.Int("procId"));
        if (r.Info.Int("action") is 3 or 4 && process == null) throw new Exception($"Process {row["procId"]} not found");
        switch (r.Info.Int("action"))
        {
            case 101: ProcessTables(t, Data["Process"]); break;
            case 2:
                process = Add("Process", ("ID", Data.NextId("Process", "ID")), ("Name", row["name"]));
                SetAdmins(r, process["ID"]);
                t.Row("Process", ("id", process["ID"]), ("name", process["Name"]));
                break;
            case 3:
                process!["Name"] = row["name"];
                SetAdmins(r, process["ID"]);
                break;
            case 4:
                foreach (var task in Data["Task"].Where(x => x["Process"] == process!["ID"]).ToList()) DeleteTask(task);
                Data["processAdmins"].RemoveAll(a => a["procid"] == process!["ID"]);
                Data["Process"].Remove(process!);
                break;
            default: return Unknown(r);
        }
        return Reply.Ok(t);
    }

    // ---- 169: tasks. Task{ID, Process, Text, Type, Description, DefaultPriority, useDefPrio,
    // defDeadline, UseDefaultDeadline, taskStatOpt, evalId, CreatedBy, CreationTime, LastModifiedBy,
    // LastModifiedDate}; taskUsers{taskid, prjid, usrid}, taskGroups{taskid, prjid, grpid},
    // taskCmtStatus{taskid, statid, required}, taskFolders{taskid, sgtid}, TaskStatusRel{Task,
    // TaskStatus}: the statuses of a task (TaskStatus). ----

    static readonly string[] TaskRelations = { "taskUsers", "taskGroups", "taskCmtStatus", "taskFolders" };

    static void TaskTables(Tables t, IEnumerable<Row> tasks)
    {
        foreach (var name in new[] { "InpTask", "InpTaskUsrRel", "InpTaskGrpRel", "InpTaskDocCmtStatRel", "InpTaskStatRel", "InpTaskSgtRel" }) t.Table(name);
        foreach (var x in tasks)
        {
            t.Row("InpTask", ("taskid", x["ID"]), ("procid", x["Process"]), ("text", x["Text"]), ("type", x.Int("Type")), ("dsc", x["Description"]),
                ("crusr", x["CreatedBy"]), ("crtme", Date(x["CreationTime"])), ("lmodusr", x["LastModifiedBy"]), ("lmodtme", Date(x["LastModifiedDate"])),
                ("defprio", x.Int("DefaultPriority")), ("usedefprio", x.Bool("useDefPrio")), ("defdeadline", x.Int("defDeadline")),
                ("usedefdeadline", x.Bool("UseDefaultDeadline")), ("taskstatopt", x.Int("taskStatOpt")), ("evalid", x.Int("evalId")));
            foreach (var u in Data["taskUsers"].Where(u => u["taskid"] == x["ID"])) t.Row("InpTaskUsrRel", u, "taskid", "prjid", "usrid");
            foreach (var g in Data["taskGroups"].Where(g => g["taskid"] == x["ID"])) t.Row("InpTaskGrpRel", g, "taskid", "prjid", "grpid");
            foreach (var c in Data["taskCmtStatus"].Where(c => c["taskid"] == x["ID"])) t.Row("InpTaskDocCmtStatRel", c, "taskid", "statid", "required");
            foreach (var s in Data["TaskStatusRel"].Where(s => s["Task"] == x["ID"])) t.Row("InpTaskStatRel", ("taskid", x["ID"]), ("statid", s["TaskStatus"]));
            foreach (var f in Data["taskFolders"].Where(f => f["taskid"] == x["ID"])) t.Row("InpTaskSgtRel", f, "taskid", "sgtid");
        }
    }

    static void SetTaskFields(Row task, Row x, int user)
    {
        task["Text"] = x["name"];
        task["Type"] = x["type"];
        task["Description"] = x["dsc"];
        task["DefaultPriority"] = x["defPrio"];
        task["useDefPrio"] = Dialect.Text(x.Bool("useDefPrio"));
        task["defDeadline"] = x["defDeadline"];
        task["UseDefaultDeadline"] = Dialect.Text(x.Bool("useDefDeadline"));
        task["taskStatOpt"] = x["taskStatOpt"];
        task["evalId"] = x["evalId"];
        task["LastModifiedBy"] = user.ToString();
        task["LastModifiedDate"] = EntityNow;
    }

    static void DeleteTask(Row task)
    {
        foreach (var table in TaskRelations) Data[table].RemoveAll(x => x["taskid"] == task["ID"]);
        foreach (var table in new[] { "TaskStatusRel", "TaskItem", "UserTaskItem" }) Data[table].RemoveAll(x => x["Task"] == task["ID"]);
        Data["Task"].Remove(task);
    }

    static Reply Tasks(Request r)
    {
        var info = r.Info;
        var t = new Tables();
        var row = r.Rows("Task").FirstOrDefault() ?? new Row();
        var task = Data["Task"].FirstOrDefault(x => x.Int("ID") == info.Int("taskId"));
        if (info.Int("action") is 2 or 3 && task == null) throw new Exception($"Task {info["taskId"]} not found");
        switch (info.Int("action"))
        {
            case 1:
                if (!Data["Process"].Any(p => p.Int("ID") == row.Int("procId"))) throw new Exception($"Process {row["procId"]} not found");
                task = Add("Task", ("ID", Data.NextId("Task", "ID")), ("Process", row["procId"]), ("CreatedBy", r.UserId), ("CreationTime", EntityNow));
                SetTaskFields(task, row, r.UserId);
                TaskTables(t, new[] { task });
                break;
            case 2:
                SetTaskFields(task!, row, r.UserId);
                foreach (var table in TaskRelations) Data[table].RemoveAll(x => x["taskid"] == task!["ID"]);
                Data["TaskStatusRel"].RemoveAll(x => x["Task"] == task!["ID"]);
                foreach (var u in r.Rows("TaskUsrRel")) Add("taskUsers", ("taskid", task!["ID"]), ("prjid", u["pId"]), ("usrid", u["usrId"]));
                foreach (var g in r.Rows("TaskGrpRel")) Add("taskGroups", ("taskid", task!["ID"]), ("prjid", g["pId"]), ("grpid", g["grpId"]));
                foreach (var c in r.Rows("TaskDocCmtStatRel")) Add("taskCmtStatus", ("taskid", task!["ID"]), ("statid", c["statId"]), ("required", c.Bool("required")));
                foreach (var f in r.Rows("TaskSgtRel")) Add("taskFolders", ("taskid", task!["ID"]), ("sgtid", f["sgtId"]));
                foreach (var s in r.Rows("TaskStatRel")) Add("TaskStatusRel", ("Task", task!["ID"]), ("TaskStatus", s["statId"]));
                TaskTables(t, new[] { task! });
                break;
            case 3: DeleteTask(task!); break;
            case 4: TaskTables(t, Data["Task"]); break;
            default: return Unknown(r);
        }
        return Reply.Ok(t);
    }

    // ---- 31: task items. TaskItem{Task, Document, Status} is the status of a document in a task;
    // UserTaskItem{Task, Project, User, Document, Status, statcmt, CreationUser, CreationTime,
    // LastModified, LastModifiedUser} that a user set for a document of a task in a project. ----

    /// <summary>Whether the user takes part in the task: super admin, admin of its process, or
    /// named in it (himself or a project group of his).</summary>
    static bool InTask(Row task, int user) => SuperAdmin(user) ||
        Data["processAdmins"].Any(a => a["procid"] == task["Process"] && a.Int("usrid") == user) ||
        Data["taskUsers"].Any(u => u["taskid"] == task["ID"] && u.Int("usrid") == user) ||
        Data["taskGroups"].Any(g => g["taskid"] == task["ID"] && Data["ProjectGroup"].Any(pg => pg["ID"] == g["grpid"] && InGroup(pg, user)));

    static Row TaskOrThrow(int id) => Data["Task"].FirstOrDefault(x => x.Int("ID") == id) ?? throw new Exception($"Task {id} not found");

    /// <summary>The current item of a document in a task: the user's in the project, else the task's.</summary>
    static Row? Item(int task, int prj, int user, int doc) =>
        Data["UserTaskItem"].FirstOrDefault(i => i.Int("Task") == task && i.Int("Project") == prj && i.Int("User") == user && i.Int("Document") == doc)
        ?? Data["TaskItem"].FirstOrDefault(i => i.Int("Task") == task && i.Int("Document") == doc);

    static void ItemRow(Tables t, Row i) => t.Row("InpUsrTaskItems", ("taskid", i["Task"]), ("docid", i["Document"]), ("statid", i["Status"]),
        ("statcmt", i["statcmt"] != "" ? i["statcmt"] : i["StatusComment"]), ("crusr", i["CreationUser"]), ("crdte", Date(i["CreationTime"])),
        ("lmodusr", i["LastModifiedUser"]), ("lmod", Date(i["LastModified"])));

    static Reply TaskItems(Request r)
    {
        var info = r.Info;
        var t = new Tables();
        int taskId = info.Int("taskId"), prj = info.Int("prjId"), doc = info.Int("docId");
        switch (info.Int("action"))
        {
            case 1:
            case 2:
                TaskOrThrow(taskId);
                foreach (var d in r.Rows("docids").Select(d => d["docId"]))
                {
                    var i = Data["TaskItem"].FirstOrDefault(x => x.Int("Task") == taskId && x["Document"] == d)
                        ?? Add("TaskItem", ("Task", taskId), ("Document", d), ("CreationUser", r.UserId), ("CreationTime", EntityNow));
                    i["Status"] = info["statid"];
                    i["LastModifiedUser"] = r.UserId.ToString();
                    i["LastModified"] = EntityNow;
                }
                break;
            case 3:
                var s = r.Rows("UserTaskItemStat").FirstOrDefault() ?? new Row();
                var task = TaskOrThrow(s.Int("taskId"));
                if (!Data["TaskStatusRel"].Any(x => x["Task"] == task["ID"] && x["TaskStatus"] == s["statId"]))
                    return Reply.Ok(new Tables().Row("error", ("type", 1), ("dsc", $"Status {s["statId"]} is not a status of task \"{task["Text"]}\"")));
                var item = Data["UserTaskItem"].FirstOrDefault(i => i["Task"] == task["ID"] && i["Project"] == s["prjId"] && i.Int("User") == r.UserId && i["Document"] == s["docId"])
                    ?? Add("UserTaskItem", ("Task", task["ID"]), ("Project", s["prjId"]), ("User", r.UserId), ("Document", s["docId"]),
                        ("CreationUser", r.UserId), ("CreationTime", EntityNow));
                item["Status"] = s["statId"];
                item["statcmt"] = s["statCmt"];
                item["LastModifiedUser"] = r.UserId.ToString();
                item["LastModified"] = EntityNow;
                break;
            case 4:
                t.Table("TaskItemOverview");
                var items = Data["UserTaskItem"].Select(i => (Task: i["Task"], Prj: i["Project"], Stat: i["Status"]))
                    .Where(i => Data["Task"].Any(x => x["ID"] == i.Task && InTask(x, r.UserId)));
                foreach (var g in items.GroupBy(i => i))
                    t.Row("TaskItemOverview", ("taskid", g.Key.Task), ("prjid", g.Key.Prj), ("statid", g.Key.Stat), ("cnt", g.Count()));
                break;
            case 5:
                t.Table("InpUsrTaskItems");
                foreach (var d in r.Rows("DocList")) if (Item(taskId, prj, r.UserId, d.Int("docId")) is { } i) ItemRow(t, i);
                break;
            case 6:
                t.Table("TaskItemResult");
                foreach (var x in Data["Task"])
                    if ((Data["UserTaskItem"].FirstOrDefault(u => u["Task"] == x["ID"] && u.Int("User") == r.UserId && u.Int("Document") == doc)
                         ?? Data["TaskItem"].FirstOrDefault(u => u["Task"] == x["ID"] && u.Int("Document") == doc)) is { } found)
                        t.Row("TaskItemResult", ("taskid", x["ID"]), ("statid", found["Status"]));
                break;
            case 7:
                return SearchResult(r, Data["UserTaskItem"].Where(i => i.Int("Project") == prj).Concat(Data["TaskItem"])
                    .Where(i => i.Int("Task") == taskId && (info.Int("statId") == 0 || i.Int("Status") == info.Int("statId"))).Select(i => i.Int("Document")));
            case 8:
                t.Table("InpUsrTaskItems");
                if (Item(taskId, prj, r.UserId, doc) is { } current) ItemRow(t, current);
                t.Table("SourceTaskPatentComments");
                foreach (var c in Data["docComments"].Where(c => c.Int("docid") == doc && c.Int("taskid") != taskId && c.Int("taskid") != 0))
                    t.Row("SourceTaskPatentComments", ("docid", doc), ("cmt", c["cmt"]), ("usrnme", UserName(c.Int("crUsr"))),
                        ("srcTaskNme", Data["Task"].FirstOrDefault(x => x["ID"] == c["taskid"])?["Text"] ?? ""));
                break;
            case 9: // documents in the task's folders whose item is missing or in a status that does not finish
                var mems = Data["taskFolders"].Where(f => f.Int("taskid") == taskId)
                    .SelectMany(f => Data["folderPatents"].Where(p => p["sgtid"] == f["sgtid"]).Select(p => p.Int("memid"))).ToHashSet();
                return SearchResult(r, Data["patents"].Where(p => mems.Contains(p.Int("memid"))).Select(p => p.Int("docid"))
                    .Where(d => Item(taskId, prj, r.UserId, d) is not { } i || !Data["TaskStatus"].Any(s => s["ID"] == i["Status"] && s.Bool("IsFinish"))).ToList());
            default: return Unknown(r);
        }
        return Reply.Ok(t);
    }

    // ---- 170: research tasks. ResearchTask{ID, Name, pId, cmt, archive, CreationDate,
    // CreationUser, LastModified, LastModifiedUser}, researchTaskStatus{resTaskId, statId} (task
    // statuses), researchTaskCmtStatus{resTaskId, statId} (comment statuses), researchTaskPatents
    // {resTaskId, docId, statId, usrid}, researchTaskPosition{resTaskId, usrid, memid}. ----

    static List<Row> VisibleResearchTasks(int user)
    {
        var projects = VisibleProjects(user).Select(p => p["ID"]).ToHashSet();
        return Data["ResearchTask"].Where(x => projects.Contains(x["pId"]) || x.Int("CreationUser") == user).ToList();
    }

    static void ResearchTables(Tables t, IEnumerable<Row> tasks)
    {
        foreach (var name in new[] { "resTask", "resTaskUsr", "resTaskStat", "resTaskDocCmtStat" }) t.Table(name);
        foreach (var x in tasks)
        {
            t.Row("resTask", ("resTaskid", x["ID"]), ("name", x["Name"]), ("pId", x["pId"]), ("cmt", x["cmt"]), ("archive", x.Bool("archive")),
                ("crTme", Date(x["CreationDate"])), ("crUsr", x["CreationUser"]), ("lMod", Date(x["LastModified"])), ("lModUsr", x["LastModifiedUser"]));
            foreach (var u in Data["researchTaskPatents"].Where(p => p["resTaskId"] == x["ID"]).Select(p => p["usrid"]).Append(x["CreationUser"]).Distinct())
                t.Row("resTaskUsr", ("resTaskid", x["ID"]), ("usrId", u));
            foreach (var s in Data["researchTaskStatus"].Where(s => s["resTaskId"] == x["ID"])) t.Row("resTaskStat", ("resTaskid", x["ID"]), ("statId", s["statId"]));
            foreach (var s in Data["researchTaskCmtStatus"].Where(s => s["resTaskId"] == x["ID"])) t.Row("resTaskDocCmtStat", ("resTaskid", x["ID"]), ("statId", s["statId"]));
        }
    }

    static Reply ResearchTasks(Request r)
    {
        var info = r.Info;
        var t = new Tables();
        var task = Data["ResearchTask"].FirstOrDefault(x => x.Int("ID") == info.Int("resTaskId"));
        if (info.Int("action") is not (1 or 3 or 4) && task == null) throw new Exception($"Research task {info["resTaskId"]} not found");
        void Touch() { task!["LastModified"] = EntityNow; task["LastModifiedUser"] = r.UserId.ToString(); }
        switch (info.Int("action"))
        {
            case 1:
                var row = r.Rows("resTask").FirstOrDefault() ?? new Row();
                task = Add("ResearchTask", ("ID", Data.NextId("ResearchTask", "ID")), ("Name", row["name"]), ("pId", row["pId"]), ("cmt", row["cmt"]),
                    ("archive", false), ("CreationDate", EntityNow), ("CreationUser", r.UserId));
                Touch();
                foreach (var s in r.Rows("resTaskStat")) Add("researchTaskStatus", ("resTaskId", task["ID"]), ("statId", s["statId"]));
                foreach (var s in r.Rows("resTaskdocCmtStat")) Add("researchTaskCmtStatus", ("resTaskId", task["ID"]), ("statId", s["statId"]));
                ResearchTables(t, new[] { task });
                break;
            case 2:
                var patent = Data["researchTaskPatents"].FirstOrDefault(p => p["resTaskId"] == task!["ID"] && p.Int("docId") == info.Int("docId"))
                    ?? Add("researchTaskPatents", ("resTaskId", task!["ID"]), ("docId", info["docId"]));
                patent["statId"] = info["statId"];
                patent["usrid"] = r.UserId.ToString();
                Touch();
                break;
            case 3: ResearchTables(t, VisibleResearchTasks(r.UserId)); break;
            case 4:
                t.Table("ResTaskItemOverview");
                foreach (var x in VisibleResearchTasks(r.UserId))
                {
                    var patents = Data["researchTaskPatents"].Where(p => p["resTaskId"] == x["ID"]).ToList();
                    foreach (var s in Data["researchTaskStatus"].Where(s => s["resTaskId"] == x["ID"]).Select(s => s["statId"]).Union(patents.Select(p => p["statId"])))
                        t.Row("ResTaskItemOverview", ("resTaskId", x["ID"]), ("statId", s), ("pId", x["pId"]), ("cnt", patents.Count(p => p["statId"] == s)));
                }
                break;
            case 5:
                Data["researchTaskPatents"].RemoveAll(p => p["resTaskId"] == task!["ID"] && p.Int("docId") == info.Int("docId"));
                Touch();
                break;
            case 6:
                foreach (var table in new[] { "researchTaskStatus", "researchTaskCmtStatus", "researchTaskPatents", "researchTaskPosition" })
                    Data[table].RemoveAll(x => x["resTaskId"] == task!["ID"]);
                Data["ResearchTask"].Remove(task!);
                break;
            case 7:
                task!["archive"] = Dialect.Text(!task.Bool("archive"));
                Touch();
                break;
            case 8: return SearchResult(r, Data["researchTaskPatents"].Where(p => p["resTaskId"] == task!["ID"]).Select(p => p.Int("docId")));
            case 9:
                var pos = Data["researchTaskPosition"].FirstOrDefault(p => p["resTaskId"] == task!["ID"] && p.Int("usrid") == r.UserId)
                    ?? Add("researchTaskPosition", ("resTaskId", task!["ID"]), ("usrid", r.UserId));
                pos["memid"] = info["memId"];
                break;
            case 10:
                if (Data["researchTaskPosition"].FirstOrDefault(p => p["resTaskId"] == task!["ID"] && p.Int("usrid") == r.UserId) is { } last)
                    t.Row("lastmemid", ("memid", last["memid"]));
                break;
            default: return Unknown(r);
        }
        return Reply.Ok(t);
    }

    // ---- 163: advanced evaluations. advEvals{evalId, name, crUser, crTime, lModUser, lModTime},
    // advCats{catId, evalId, ...}, advFields{fldId, name, type (1 text, 2 slider, 3 check box),
    // isTemplate, allowMultiSel, minval, maxval, fldTypeId}, advPlaced{catId, fldId, required} (a
    // field in a category), advTypes{fldTypeId, fldId, name, points} (the value slots: one of a text
    // or slider field, one per choice of a check box field), advFlags{flagId, evalId, startValue,
    // endValue, mappedStatusId} (a point range mapped to a comment status), advHistory{historyId,
    // evalId, docid, pId, taskId, usrid, lModTime, mappedStatusId, temporary} and advValues
    // {historyId, fldTypeId, valueL, valueT}: each saved evaluation of a document. ----

    static (string, object?)[] Stamp(Row x) =>
        new (string, object?)[] { ("name", x["name"]), ("crUser", x["crUser"]), ("crTime", x["crTime"]), ("lModUser", x["lModUser"]), ("lModTime", x["lModTime"]) };

    static Row AddStamped(string table, int user, params (string, object?)[] fields) =>
        Add(table, fields.Concat(new (string, object?)[] { ("crUser", user), ("crTime", Now), ("lModUser", user), ("lModTime", Now) }).ToArray());

    static List<Row> Types(Row f) => Data["advTypes"].Where(x => x["fldId"] == f["fldId"]).ToList();

    /// <summary>A field's rows: one, or one per choice of a check box field.</summary>
    static void FieldRows(Tables t, string table, Row f, params (string, object?)[] placement)
    {
        var types = Types(f);
        foreach (var ty in types.Count == 0 ? new List<Row> { new() } : types)
            t.Row(table, placement.Concat(new (string, object?)[] { ("fldId", f["fldId"]), ("name", f["name"]), ("type", f["type"]), ("isTemplate", f.Bool("isTemplate")),
                ("allowMultiSel", f.Bool("allowMultiSel")), ("minval", f["minval"]), ("maxval", f["maxval"]), ("fldTypeId", ty["fldTypeId"]), ("typename", ty["name"]) }).ToArray());
    }

    /// <summary>Categories, fields (with their placement), points and flags of a form.</summary>
    static void FormTables(Tables t, Row eval)
    {
        foreach (var name in new[] { "categories", "fields", "points", "flags" }) t.Table(name);
        foreach (var c in Data["advCats"].Where(c => c["evalId"] == eval["evalId"]))
        {
            t.Row("categories", new (string, object?)[] { ("catId", c["catId"]) }.Concat(Stamp(c)).ToArray());
            foreach (var p in Data["advPlaced"].Where(p => p["catId"] == c["catId"]))
                if (Data["advFields"].FirstOrDefault(f => f["fldId"] == p["fldId"]) is { } f)
                {
                    FieldRows(t, "fields", f, ("catId", c["catId"]), ("required", p.Bool("required")));
                    foreach (var ty in Types(f)) t.Row("points", ty, "fldTypeId", "points");
                }
        }
        foreach (var flag in Data["advFlags"].Where(x => x["evalId"] == eval["evalId"])) t.Row("flags", flag, "flagId", "startValue", "endValue", "mappedStatusId");
    }

    /// <summary>The form, one saved evaluation's values, the user's temporary values and the
    /// history of the document (the reply GetEvaluation parses).</summary>
    static void EvaluationTables(Tables t, Row eval, Row? saved, Row? temporary, int doc)
    {
        t.Row("evaluation", new (string, object?)[] { ("evalId", eval["evalId"]) }.Concat(Stamp(eval)).ToArray());
        FormTables(t, eval);
        foreach (var (table, h) in new[] { ("values", saved), ("temporaryValues", temporary) })
        {
            t.Table(table);
            foreach (var v in Data["advValues"].Where(v => h != null && v["historyId"] == h["historyId"])) t.Row(table, v, "fldTypeId", "valueL", "valueT");
        }
        t.Table("historyList");
        var p = Patent(doc) ?? new Row();
        foreach (var h in Data["advHistory"].Where(h => h["evalId"] == eval["evalId"] && h.Int("docid") == doc && !h.Bool("temporary")))
            t.Row("historyList", ("historyId", h["historyId"]), ("lModTime", h["lModTime"]), ("usrnme", UserName(h.Int("usrid"))),
                ("cc", p["cc"]), ("docno", p["docno"]), ("kd", p["kd"]), ("mappedStatusId", h["mappedStatusId"]));
    }

    /// <summary>Points of the values: chosen check boxes, slider value times points, a filled text.</summary>
    static long Points(IEnumerable<Row> values) => values.Sum(v =>
    {
        var ty = Data["advTypes"].FirstOrDefault(x => x["fldTypeId"] == v["fldTypeId"]);
        var f = Data["advFields"].FirstOrDefault(x => x["fldId"] == ty?["fldId"]);
        long points = ty?.Int("points") ?? 0;
        return f?.Int("type") switch { 3 => v.Bool("valueL") ? points : 0, 2 => v.Int("valueL") * points, 1 => v["valueT"] != "" ? points : 0, _ => 0 };
    });

    static Reply Evaluations(Request r)
    {
        var info = r.Info;
        var t = new Tables();
        var eval = Data["advEvals"].FirstOrDefault(e => e.Int("evalId") == info.Int("evalId"));
        var cat = Data["advCats"].FirstOrDefault(c => c.Int("catId") == info.Int("catId"));
        var field = Data["advFields"].FirstOrDefault(f => f.Int("fldId") == info.Int("fldId"));
        switch (info.Int("action"))
        {
            case 1:
                t.Table("evaluationOverview");
                foreach (var e in Data["advEvals"]) t.Row("evaluationOverview", new (string, object?)[] { ("evalId", e["evalId"]) }.Concat(Stamp(e)).ToArray());
                break;
            case 2:
                eval = AddStamped("advEvals", r.UserId, ("evalId", Data.NextId("advEvals", "evalId")), ("name", info["name"]));
                t.Row("evaluation", new (string, object?)[] { ("evalid", eval["evalId"]) }.Concat(Stamp(eval)).ToArray());
                break;
            case 3:
                switch (info.Int("evalType"))
                {
                    case 1:
                        foreach (var c in Data["advCats"].Where(c => c["evalId"] == info["evalId"]).ToList()) DeleteCategory(c);
                        Data["advFlags"].RemoveAll(x => x["evalId"] == info["evalId"]);
                        Data["advEvals"].RemoveAll(x => x["evalId"] == info["evalId"]);
                        break;
                    case 2: if (cat != null) DeleteCategory(cat); break;
                    case 3:
                        Data["advPlaced"].RemoveAll(x => x["fldId"] == info["fldId"]);
                        Data["advTypes"].RemoveAll(x => x["fldId"] == info["fldId"]);
                        Data["advFields"].RemoveAll(x => x["fldId"] == info["fldId"]);
                        break;
                    case 4: Data["advTypes"].RemoveAll(x => x["fldTypeId"] == info["fldTypeId"]); break;
                }
                break;
            case 4: FormTables(t, eval ?? throw new Exception($"Evaluation {info["evalId"]} not found")); break;
            case 5:
                t.Table("templates");
                foreach (var f in Data["advFields"].Where(f => f.Bool("isTemplate"))) FieldRows(t, "templates", f);
                break;
            case 6:
                cat = AddStamped("advCats", r.UserId, ("catId", Data.NextId("advCats", "catId")), ("evalId", eval?["evalId"] ?? throw new Exception($"Evaluation {info["evalId"]} not found")), ("name", info["name"]));
                t.Row("category", new (string, object?)[] { ("catId", cat["catId"]) }.Concat(Stamp(cat)).ToArray());
                break;
            case 7:
                if (cat == null) throw new Exception($"Category {info["catId"]} not found");
                field = Add("advFields", ("fldId", Data.NextId("advFields", "fldId")), ("name", info["name"]), ("type", info["fldType"]),
                    ("isTemplate", info.Bool("isFieldTemplate")), ("allowMultiSel", false), ("minval", 0), ("maxval", info.Int("fldType") == 2 ? 10 : 0), ("fldTypeId", 0));
                if (info.Int("fldType") != 3)
                    field["fldTypeId"] = Add("advTypes", ("fldTypeId", Data.NextId("advTypes", "fldTypeId")), ("fldId", field["fldId"]), ("name", field["name"]), ("points", 0))["fldTypeId"];
                Add("advPlaced", ("catId", cat["catId"]), ("fldId", field["fldId"]), ("required", false));
                t.Row("field", field, "fldId", "name", "type", "isTemplate", "fldTypeId", "minval", "maxval", "allowMultiSel");
                break;
            case 8:
                var flag = Add("advFlags", ("flagId", Data.NextId("advFlags", "flagId")), ("evalId", eval?["evalId"] ?? throw new Exception($"Evaluation {info["evalId"]} not found")),
                    ("startValue", 0), ("endValue", 0), ("mappedStatusId", 0));
                t.Row("newFlag", ("id", flag["flagId"]));
                break;
            case 9:
                if (cat == null || field == null) throw new Exception("Category or field not found");
                Add("advPlaced", ("catId", cat["catId"]), ("fldId", field["fldId"]), ("required", false));
                break;
            case 10: Data["advPlaced"].RemoveAll(p => p["catId"] == info["catId"] && p["fldId"] == info["fldId"]); break;
            case 11:
                var ty = Add("advTypes", ("fldTypeId", Data.NextId("advTypes", "fldTypeId")), ("fldId", field?["fldId"] ?? throw new Exception($"Field {info["fldId"]} not found")),
                    ("name", info["name"]), ("points", 0));
                t.Row("fieldType", ty, "fldTypeId", "name");
                break;
            case 12: SaveForm(r, eval ?? throw new Exception($"Evaluation {info["evalId"]} not found")); break;
            case 13:
            case 16:
                var h = info.Int("action") == 16 ? Data["advHistory"].FirstOrDefault(x => x.Int("historyId") == info.Int("hisId")) : null;
                var evalId = h?["evalId"] ?? Data["Task"].FirstOrDefault(x => x.Int("ID") == info.Int("taskId"))?["evalId"];
                if (Data["advEvals"].FirstOrDefault(e => e["evalId"] == evalId) is not { } form) break; // no form: no evaluation
                var key = Data["advHistory"].Where(x => x["evalId"] == form["evalId"] && x.Int("docid") == info.Int("docId") && x["pId"] == info["pId"] && x["taskId"] == info["taskId"]);
                EvaluationTables(t, form, h ?? key.LastOrDefault(x => !x.Bool("temporary")), h == null ? key.FirstOrDefault(x => x.Bool("temporary") && x.Int("usrid") == r.UserId) : null,
                    h?.Int("docid") ?? info.Int("docId"));
                break;
            case 14:
            case 17:
                bool temporary = info.Int("action") == 17;
                var form2 = Data["advEvals"].FirstOrDefault(e => e["evalId"] == Data["Task"].FirstOrDefault(x => x.Int("ID") == info.Int("taskId"))?["evalId"])
                    ?? throw new Exception($"Task {info["taskId"]} has no evaluation form");
                foreach (var old in Data["advHistory"].Where(x => x["evalId"] == form2["evalId"] && x["docid"] == info["docid"] && x["pId"] == info["pId"] &&
                             x["taskId"] == info["taskId"] && x.Bool("temporary") && x.Int("usrid") == r.UserId).ToList())
                {
                    Data["advValues"].RemoveAll(v => v["historyId"] == old["historyId"]);
                    Data["advHistory"].Remove(old);
                }
                var entry = Add("advHistory", ("historyId", Data.NextId("advHistory", "historyId")), ("evalId", form2["evalId"]), ("docid", info["docid"]), ("pId", info["pId"]),
                    ("taskId", info["taskId"]), ("usrid", r.UserId), ("lModTime", Now), ("temporary", temporary));
                var values = r.Rows("fields").Select(f => Add("advValues", ("historyId", entry["historyId"]), ("fldTypeId", f["fldTypeId"]),
                    ("valueL", f.Int("fldType") == 1 ? "" : f["value"]), ("valueT", f.Int("fldType") == 1 ? f["value"] : ""))).ToList();
                long sum = Points(values);
                entry["mappedStatusId"] = Data["advFlags"].FirstOrDefault(x => x["evalId"] == form2["evalId"] && x.Int("startValue") <= sum && sum <= x.Int("endValue"))?["mappedStatusId"] ?? "0";
                break;
            default: return Unknown(r);
        }
        return Reply.Ok(t);
    }

    static void DeleteCategory(Row c)
    {
        Data["advPlaced"].RemoveAll(p => p["catId"] == c["catId"]);
        Data["advCats"].Remove(c);
    }

    /// <summary>12: the designed form: name, categories, fields and their placement, choices,
    /// points, flags and field templates.</summary>
    static void SaveForm(Request r, Row eval)
    {
        eval["name"] = r.Info["name"];
        eval["lModUser"] = r.UserId.ToString();
        eval["lModTime"] = Now;
        foreach (var c in r.Rows("categories"))
            if (Data["advCats"].FirstOrDefault(x => x["catId"] == c["catId"]) is { } cat) cat["name"] = c["name"];
        foreach (var f in r.Rows("fields").Concat(r.Rows("templates")))
        {
            if (Data["advFields"].FirstOrDefault(x => x["fldId"] == f["fldId"]) is not { } field) continue;
            field["name"] = f["fldName"];
            if (f.Int("fldType") == 2) { field["minval"] = f["minValue"]; field["maxval"] = f["maxValue"]; }
            if (f.Int("fldType") == 3) field["allowMultiSel"] = Dialect.Text(f.Bool("allowMultiSel"));
            if (f["catId"] != "" && Data["advPlaced"].FirstOrDefault(p => p["catId"] == f["catId"] && p["fldId"] == f["fldId"]) is { } placed)
                placed["required"] = Dialect.Text(f.Bool("required"));
            if (f["points"] != "" && Data["advTypes"].FirstOrDefault(x => x["fldTypeId"] == f["fldTypeId"]) is { } ty) ty["points"] = f["points"];
        }
        foreach (var v in r.Rows("checkBoxValues"))
            if (Data["advTypes"].FirstOrDefault(x => x["fldTypeId"] == v["fldTypeId"]) is { } ty) { ty["name"] = v["fldTypeName"]; ty["points"] = v["points"]; }
        var flags = r.Rows("flags");
        Data["advFlags"].RemoveAll(x => x["evalId"] == eval["evalId"] && !flags.Any(f => f["flagId"] == x["flagId"]));
        foreach (var f in flags)
            if (Data["advFlags"].FirstOrDefault(x => x["flagId"] == f["flagId"]) is { } flag)
            {
                flag["startValue"] = f["startValue"];
                flag["endValue"] = f["endValue"];
                flag["mappedStatusId"] = f["mappedStatusId"] != "" ? f["mappedStatusId"] : "0";
            }
    }

    // ---- 165: document comments. DocCommentStatus{ID, Description, Value, Icon, pms, forResTask}
    // (shared with process 6), docComments{cmtid, docid, memid, statid, cmt, isAdv, taskid, pid,
    // crUsr, crDte, lModUsr, lMod}. ----

    static void StatusList(Tables t, IEnumerable<Row> statuses)
    {
        t.Table("CmtStatusList");
        foreach (var s in statuses)
            t.Row("CmtStatusList", ("statId", s["ID"]), ("txt", s["Description"]), ("val", s["Value"]), ("pms", s["pms"]), ("clr", s["clr"]),
                ("ico", s["Icon"]), ("forResTask", s.Bool("forResTask")));
    }

    static void CommentRows(Tables t, IEnumerable<Row> comments)
    {
        StatusList(t, Data["DocCommentStatus"]);
        t.Table("InpDocCmt");
        foreach (var c in comments)
        {
            var p = Patent(c.Int("docid")) ?? new Row();
            Row cr = UserRow(c.Int("crUsr")) ?? new Row(), mod = UserRow(c.Int("lModUsr")) ?? new Row();
            var task = Data["Task"].FirstOrDefault(x => x["ID"] == c["taskid"]);
            t.Row("InpDocCmt", ("cmtid", c["cmtid"]), ("cmt", c["cmt"]), ("isAdv", c.Bool("isAdv")), ("statid", c["statid"]), ("cc", p["cc"]), ("docno", p["docno"]),
                ("kd", p["kd"]), ("docid", c["docid"]), ("memid", c["memid"]), ("crDte", c["crDte"]), ("crUsr", c["crUsr"]), ("crUsrNme", cr["usrnme"]),
                ("crprename", cr["prename"]), ("crsurname", cr["name"]), ("cremail", cr["email"]), ("lMod", c["lMod"]), ("lModUsr", c["lModUsr"]),
                ("lModUsrNme", mod["usrnme"]), ("lmodprename", mod["prename"]), ("lmodsurname", mod["name"]), ("lmodemail", mod["email"]),
                ("project", Data["Project"].FirstOrDefault(x => x["ID"] == c["pid"])?["Name"] ?? ""), ("task", task?["Text"] ?? ""),
                ("process", Data["Process"].FirstOrDefault(x => x["ID"] == task?["Process"])?["Name"] ?? ""));
        }
    }

    static Reply DocComments(Request r)
    {
        var info = r.Info;
        var t = new Tables();
        var row = r.Rows("DocCmtStatus").FirstOrDefault() ?? new Row();
        var status = Data["DocCommentStatus"].FirstOrDefault(s => s.Int("ID") == row.Int("statId"));
        var mems = r.Rows("memlst").Select(m => m.Int("memId")).ToHashSet();
        switch (info.Int("action"))
        {
            case 1: CommentRows(t, Data["docComments"].Where(c => mems.Contains(c.Int("memid")))); break;
            case 2:
                status = Add("DocCommentStatus", ("ID", Data.NextId("DocCommentStatus", "ID")), ("pms", 15));
                goto case 3;
            case 3:
                if (status == null) throw new Exception($"Status {row["statId"]} not found");
                status["Description"] = row["txt"];
                status["Value"] = row["val"];
                if (row["ico"] != "") status["Icon"] = row["ico"];
                StatusList(t, new[] { status });
                break;
            case 4: Data["DocCommentStatus"].RemoveAll(s => s.Int("ID") == row.Int("statId")); break;
            case 5:
                var c = r.Rows("DocComments").FirstOrDefault() ?? new Row();
                CommentRows(t, new[] { Add("docComments", ("cmtid", Data.NextId("docComments", "cmtid")), ("docid", c["docid"]), ("memid", c["memid"]),
                    ("statid", c["statid"]), ("cmt", c["txt"]), ("isAdv", false), ("taskid", c["taskId"]), ("pid", c["pid"]), ("crUsr", r.UserId),
                    ("crDte", Now), ("lModUsr", r.UserId), ("lMod", Now)) });
                break;
            case 6: CommentRows(t, Data["docComments"].Where(c => mems.Contains(c.Int("memid")) && (info["prjId"] == "" || c["pid"] == info["prjId"]))); break;
            case 7: StatusList(t, Data["DocCommentStatus"]); break;
            case 9:
                t.Table("InpDocCmtStatIco");
                foreach (var ico in Data["DocCommentStatus"].Select(s => s["Icon"]).Where(i => i != "").Distinct()) t.Row("InpDocCmtStatIco", ("ico", ico));
                break;
            case 10: // the users of the client's project (its groups, directly or through network groups), else of the network
                var project = Data["Project"].FirstOrDefault(p => p.Int("ID") == ActiveProject(r));
                t.Table("User");
                foreach (var u in Data["users"].Where(u => u.Int("treeid") == r.TreeId &&
                             (project == null || project.Int("Owner") == u.Int("usrid") || Groups(project).Any(g => InGroup(g, u.Int("usrid"))))))
                    t.Row("User", ("usrId", u["usrid"]), ("usrNme", u["usrnme"]), ("email", u["email"]), ("nme", u["name"]), ("preNme", u["prename"]));
                break;
            default: return Unknown(r);
        }
        return Reply.Ok(t);
    }

    // ---- 58: family comments (a family's comment in the network). famComments{famid, cmt, crUsr,
    // crtme, lModUsr, lmod}; famCommentHistory: each version set. ----

    static int FamilyOf(int memId) => Data["patents"].FirstOrDefault(p => p.Int("memid") == memId)?.Int("famid") ?? 0;

    static Row? FamilyComment(int famId) => Data["famComments"].FirstOrDefault(c => c.Int("famid") == famId);

    static Reply FamilyComments(Request r)
    {
        var info = r.Info;
        var t = new Tables();
        t.Table("cmtlst");
        if (info.Bool("isgetcmtlst"))
            foreach (var d in r.Rows("doclst"))
            {
                if (Patent(d.Int("docid")) is { } p && FamilyComment(p.Int("famid")) is { } c)
                    t.Row("cmtlst", ("docid", p["docid"]), ("memid", p["memid"]), ("famid", p["famid"]), ("cmt", c["cmt"]));
            }
        else if (info.Bool("getcmt"))
        {
            if (FamilyComment(FamilyOf(r.Rows("memlst").FirstOrDefault()?.Int("memid") ?? 0)) is { } c) t.Row("cmtlst", ("cmt", c["cmt"]));
        }
        else if (info.Bool("setnetcmt"))
            foreach (var n in r.Rows("netcmt"))
            {
                var c = FamilyComment(n.Int("famId")) ?? Add("famComments", ("famid", n["famId"]), ("crUsr", r.UserId), ("crtme", Now));
                c["cmt"] = n["netCmt"];
                c["lModUsr"] = r.UserId.ToString();
                c["lmod"] = Now;
                Add("famCommentHistory", ("famid", c["famid"]), ("cmt", c["cmt"]), ("crUsr", c["crUsr"]), ("crtme", c["crtme"]), ("lModUsr", r.UserId), ("lmod", Now));
            }
        else if (info.Bool("gethstr"))
        {
            int fam = info.Int("famId") != 0 ? info.Int("famId") : FamilyOf(info.Int("memid"));
            t.Table("CommentHistory");
            foreach (var h in Data["famCommentHistory"].Where(h => h.Int("famid") == fam))
                t.Row("CommentHistory", ("famId", fam), ("cmt", h["cmt"]), ("crtme", h["crtme"]), ("lmod", h["lmod"]), ("crUsr", h["crUsr"]),
                    ("crUsrNme", UserName(h.Int("crUsr"))), ("lModUsr", h["lModUsr"]), ("lModUsrNme", UserName(h.Int("lModUsr"))));
        }
        else return new Reply(-1, "Unknown request");
        return Reply.Ok(t);
    }

    // ---- 134 (and 116): additional fields. fields{id, treeid, name}, fieldValues{fldid, docid,
    // memid, value, lModUserId, lModTime}, fieldSuggestions{fldid, val}: the parts (split at ; and ,)
    // of values once set, until deleted. 116 also sets and reads memberStatus{usrid, memid, stat}. ----

    static List<Row> Fields(Request r) => Data["fields"].Where(f => f.Int("treeid") == r.TreeId).ToList();

    static Reply AdditionalFields(Request r)
    {
        var info = r.Info;
        var t = new Tables();
        var field = Fields(r).FirstOrDefault(f => f.Int("id") == info.Int("fieldId"));
        if (info.Int("action") is 3 or 4 or 5 && field == null) throw new Exception($"Field {info["fieldId"]} not found");
        switch (info.Int("action"))
        {
            case 1:
                var docs = r.Rows("doclst").Select(d => d.Int("docid")).ToHashSet();
                var mems = r.Rows("memlst").Select(m => m.Int("memid")).ToHashSet();
                t.Table("FieldList");
                foreach (var f in Fields(r)) t.Row("FieldList", f, "id", "name");
                t.Table("FieldValues");
                foreach (var v in Data["fieldValues"].Where(v => (docs.Contains(v.Int("docid")) || mems.Contains(v.Int("memid"))) && Fields(r).Any(f => f["id"] == v["fldid"])))
                    t.Row("FieldValues", ("id", v["fldid"]), ("value", v["value"]), ("docid", v["docid"]), ("memid", v["memid"]),
                        ("lModUserId", v["lModUserId"]), ("lModUserName", UserName(v.Int("lModUserId"))), ("lModTime", v["lModTime"]));
                break;
            case 2:
                t.Row("Info", ("NEWID", Add("fields", ("id", Data.NextId("fields", "id")), ("treeid", r.TreeId), ("name", info["fieldName"]))["id"]));
                break;
            case 3:
                var doc = Patent(info.Int("docId")) ?? throw new Exception($"Document {info["docId"]} not found");
                Data["fieldValues"].RemoveAll(v => v["fldid"] == field!["id"] && v.Int("docid") == doc.Int("docid"));
                if (info["fieldVal"] != "")
                    Add("fieldValues", ("fldid", field!["id"]), ("docid", doc["docid"]), ("memid", doc["memid"]), ("value", info["fieldVal"]), ("lModUserId", r.UserId), ("lModTime", Now));
                foreach (var part in info["fieldVal"].Split(';', ',').Select(p => p.Trim()).Where(p => p != "").Distinct())
                    if (!Data["fieldSuggestions"].Any(s => s["fldid"] == field!["id"] && s["val"] == part)) Add("fieldSuggestions", ("fldid", field!["id"]), ("val", part));
                break;
            case 4:
                Data["fieldValues"].RemoveAll(v => v["fldid"] == field!["id"]);
                Data["fieldSuggestions"].RemoveAll(v => v["fldid"] == field!["id"]);
                Data["fields"].Remove(field!);
                break;
            case 5: field!["name"] = info["fieldName"]; break;
            case 13: // 116: read state of members
                foreach (var s in r.Rows("statList"))
                {
                    var stat = Data["memberStatus"].FirstOrDefault(m => m.Int("usrid") == r.UserId && m["memid"] == s["memId"])
                        ?? Add("memberStatus", ("usrid", r.UserId), ("memid", s["memId"]));
                    stat["stat"] = s["stat"];
                }
                break;
            case 14:
                t.Table("statList");
                foreach (var s in r.Rows("statList"))
                    t.Row("statList", ("memId", s["memId"]), ("stat", Data["memberStatus"].FirstOrDefault(m => m.Int("usrid") == r.UserId && m["memid"] == s["memId"])?["stat"] ?? "0"));
                break;
            case 17:
                t.Table("FieldList");
                foreach (var f in Fields(r)) t.Row("FieldList", f, "id", "name");
                break;
            case 18:
                t.Table("FieldDistinctVal");
                foreach (var s in Data["fieldSuggestions"].Where(s => Fields(r).Any(f => f["id"] == s["fldid"]))) t.Row("FieldDistinctVal", ("fldId", s["fldid"]), ("val", s["val"]));
                break;
            case 20: Data["fieldSuggestions"].RemoveAll(s => s["fldid"] == info["fieldId"] && s["val"] == info["fieldVal"]); break;
            default: return Unknown(r);
        }
        return Reply.Ok(t);
    }
}
