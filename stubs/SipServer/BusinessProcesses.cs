// SipServer (stand-in for the program's server): process 6, the generic store of the entities of
// 002_BusinessLogic (protocol.md section 10: Create, Update, Delete and Get of entities, with
// follow flags), and process 107, the workflow history of a document (001
// WorkFlowHistoryWindowViewModel). Written from the client's converters: each entity's fields are
// listed in Spec; its rows live in the data table of the entity's name (or the table named after
// "="), relations as the key of the row they point to, lists found through the field that points
// back (or through a link entity).
using System.Text.RegularExpressions;
using System.Xml.Linq;
using static SipServer.Server;

namespace SipServer;

/// <summary>A field: scalar (kind s text, i number, b 1/0, d date, f decimal, x Base64), r
/// relation to Target, l list of Target found through Target's field Back or, with Link, through
/// the link entity's fields Back (the owner) and Other (the item).</summary>
sealed record Field(string Name, char Kind, string Target = "", string Back = "", string Link = "", string Other = "");

sealed class Entity
{
    public string Name = "", Table = "";
    public Entity? Base;
    public bool Abstract;
    public List<Field> Key = new(), Own = new();
    public IEnumerable<Field> Fields => Key.Concat(Base?.Own ?? new()).Concat(Own);
    public Entity Root => Base ?? this;
    public Field? Find(string name) => Fields.FirstOrDefault(f => f.Name == name);
}

static class BusinessProcesses
{
    /// <summary>
    /// Name(Base)! (abstract) =table [key fields]: fields. A field is Name, Name:kind, Name>Target
    /// (relation), Name*Target.Back (list) or Name*Target@Link.Back.Other (list through a link).
    /// </summary>
    static readonly string[] Spec =
    {
        "Action: Name, ActionItems*ActionItem.Action",
        "ActionItem!: Action>Action",
        "AddDocCmt(ActionItem): Status>DocumentStatus, Text",
        "AppendToResult(ActionItem): Append:b, ResultSet>ResultSet",
        "AssignToFolder(ActionItem): Folder>Folder, Assign:b",
        "AssignToTask(ActionItem): Assign:b, Task>Task, InitialStatus>TaskStatus, StatusComment, Groups*ProjectGroup@AssignToTaskGroupRelation.AssignToTask.Group",
        "SendMail(ActionItem): MailTemplate>MailTemplate, Mail",
        "SendMailToUser(ActionItem): MailTemplate>MailTemplate, User>User",
        "SetAddField(ActionItem): Value, Overwrite:b, Field>AdditionalField",
        "AssignToTaskGroupRelation[AssignToTask>AssignToTask, Group>ProjectGroup]:",
        "AdditionalField=fields: Name",
        "Applicant: Name:i",
        "ApplicantOrginal: Name:i",
        "AutoSearch: Name, Comment, Search>Search, AppendAfterResult>ResultSet, AppendAfterResult_wholefam:b, MinDate:d, Period:f, AfterUpdate:b, lastrun:d, nextrun:d, IsActive:b, Action>Action, Runs*AutoSearchLog.Search",
        "AutoSearchFolder: Folder>Folder, Search>Search, PeriodInDays:f, AfterUpdate:b, lastrun:d",
        "AutoSearchLog[Run:i, Search>AutoSearch]: Started:d, Completed:d, IsError:b, ErrorMessage, MemCount:i, AssignCount:i",
        "Company: Name, COUNTRY, STR, PCODE, TOWN, PHONE, FAX, EMAIL, USTID",
        "Document: MEMID:i, FAMID:i, VersionDate:d, RS:i, CC, DOCNO, KD, FiledDate:d, LastPubDate:d, ApplicantionNumber, Title, Applicant, Inventor, Priodate:d, Pubdate:d, Grantdate:d, ForwaredRefCount:i",
        "DocumentLink: Document>Document, Title, CreatedUser>User, LastModifiedUser>User, Created:d, LastModified:d, Info, Destination",
        "DocumentStatus: Text, Color:i, Value:i, Icon:x",
        "DocCommentStatus: Description, Value:i, Icon:x",
        "Folder: Parent>Folder, SubFolders*Folder.Parent, Name, Description, Text, Events*TaskFolderEvent.Folder",
        "FolderLink: Segment>Folder, Title, CreatedUser>User, LastModifiedUser>User, Created:d, LastModified:d, Info, Destination",
        "HighlightingFormat: Name, IsBold:b, IsUnderlined:b, IsItalic:b, IsStrikeout:b, FontName, FontSize:i, ForeColor, BackColor",
        "HighlightingSchema: Name, SynonymGroups*HighlightingSynonymGroup.Schema",
        "HighlightingSynonym: Group>HighlightingSynonymGroup, Expression, IsRegex:b, IsPositive:b, IsVisible:b, Priority:i, CaseSensitive:b, MarkWholeWord:b",
        "HighlightingSynonymGroup: Name, Schema>HighlightingSchema, Synonyms*HighlightingSynonym.Group, Format>HighlightingFormat",
        "MailTemplate: Subject, Plaintext, HtmlText",
        "Network: Name, User*User@NetworkUserRel.Network.User",
        "NetworkUserRel[User>User, Network>Network]: IsSuperAdmin:b",
        "Project: Name, Owner>User, CreationTime:d, Description, Groups*ProjectGroup.Project",
        "ProjectGroup: Project>Project, Name",
        "ResultSet: Name",
        "Search: Name, Created:d, LastModified:d, Owner>User, SearchXml, LastModifiedUser>User, Action>Action, ISNEWXML:b, ISVISIBLE:b, WHOLEFAM:b, ResultSetName, CITOPTIONS",
        "SearchHistoryItem: Text, Condition, Created:d",
        "SearchHistorySession: Name, IsTemporary:b, Created:d, IsActive:b",
        "ServerDownTime=downTimes: Start:d, End:d, Information, IsUpdate:b",
        "SimpleEvaluation: Document>Document, MemID:i, Status>DocumentStatus, Text, CreationDate:d, CreationUser>User, LastModified:d, LastModUser>User",
        "Process: Name, Tasks*Task.Process, ResearchTasks*ResearchTask.Process",
        "ProcessTaskRelation[Process>Process, Task>Task]:",
        "ResearchTask: Name, Process>Process, LastModified:d, LastModifiedUser>User, CreationDate:d, CreationUser>User",
        "Task: Text, Type:i, Description, Icon:x, DefaultPriority:i, UseDefaultDeadline:b, CreatedBy>User, CreationTime:d, LastModifiedBy>User, LastModifiedDate:d, AvailableStatus*TaskStatus@TaskStatusRel.Task.TaskStatus, Process>Process, Events*TaskFolderEvent.Task, Items*TaskItem.Task, UserItems*UserTaskItem.Task",
        "TaskFolderEvent: Task>Task, CmtStat>DocCommentStatus, Status>TaskStatus, Folder>Folder, Action>Action",
        "TaskItem[Task>Task, Document>Document]: StatusComment, Priority:i, Deadline:d, Deadlineset:b, Status>TaskStatus",
        "TaskStatus: Icon:x, Text, IsFinish:b, Type:i, Color, SortValue:i",
        "TaskStatusRel[Task>Task, TaskStatus>TaskStatus]:",
        "UserTaskItem[Task>Task, Project>Project, User>User, Document>Document]: CreationUser>User, CreationTime:d, LastModified:d, LastModifiedUser>User, Status>TaskStatus, statcmt",
        "User: LoginName, Prename, LastName, Phone, Fax, EMail, Company>Company, IsMale, Networks*Network@NetworkUserRel.User.Network",
        "UserApplicantGroup: Name",
        "UserGroup[Id:i]: Name, GroupRelations*UserGroupRelation.Group",
        "UserGroupRelation[Group>UserGroup, User>User]:",
    };

    static readonly Dictionary<string, Entity> Defs = new();

    public static void Register()
    {
        var line = new Regex(@"^(\w+)(?:\((\w+)\))?(!)?(?:=(\w+))?(?:\[(.*)\])?:\s*(.*)$");
        foreach (var s in Spec)
        {
            var m = line.Match(s);
            var e = new Entity { Name = m.Groups[1].Value, Abstract = m.Groups[3].Success };
            e.Base = m.Groups[2].Success ? Defs[m.Groups[2].Value] : null;
            e.Table = m.Groups[4].Success ? m.Groups[4].Value : e.Name;
            e.Key = Parse(m.Groups[5].Success ? m.Groups[5].Value : "ID:i");
            e.Own = Parse(m.Groups[6].Value);
            Defs[e.Name] = e;
        }
        Handlers[6] = Entities;
        Handlers[107] = WorkflowHistory;
    }

    static List<Field> Parse(string fields) => fields.Split(',', StringSplitOptions.TrimEntries | StringSplitOptions.RemoveEmptyEntries)
        .Select(f => Regex.Match(f, @"^(\w+)(?::(\w)|>(\w+)|\*(\w+)(?:@(\w+))?(?:\.(\w+))?(?:\.(\w+))?)?$"))
        .Select(m => m.Groups[2].Success ? new Field(m.Groups[1].Value, m.Groups[2].Value[0])
            : m.Groups[3].Success ? new Field(m.Groups[1].Value, 'r', m.Groups[3].Value)
            : m.Groups[4].Success ? new Field(m.Groups[1].Value, 'l', m.Groups[4].Value, m.Groups[6].Value, m.Groups[5].Value, m.Groups[7].Value)
            : new Field(m.Groups[1].Value, 's'))
        .ToList();

    // ---- rows ----

    static string Id(Entity e, Row r) => r[e.Key[0].Name];

    /// <summary>The rows of an entity; of an abstract one those of each kind, in the order of their IDs.</summary>
    static IEnumerable<(Entity E, Row R)> All(Entity e) => e.Abstract
        ? Defs.Values.Where(s => s.Base == e).SelectMany(All).OrderBy(x => x.R.Int(e.Key[0].Name))
        : Data[e.Table].Select(r => (e, r));

    static (Entity E, Row R)? Find(Entity e, Dictionary<string, string> key) =>
        All(e).Cast<(Entity E, Row R)?>().FirstOrDefault(x => key.All(k => x!.Value.R[k.Key] == k.Value));

    /// <summary>The key of an entity element: ID, or each key field (a relation by its target's ID).</summary>
    static Dictionary<string, string> KeyOf(Entity e, XElement x) => e.Key.ToDictionary(k => k.Name, k =>
    {
        var v = x.Element(k.Name) ?? throw new InvalidOperationException($"{x.Name} has no {k.Name}");
        return k.Kind == 'r' ? Target(v) : v.Value;
    });

    /// <summary>The ID of the entity inside a relation element ("" when empty); a full one is written first.</summary>
    static string Target(XElement wrapper, HashSet<string>? written = null)
    {
        var t = wrapper.Elements().FirstOrDefault();
        if (t == null) return "";
        var (e, r) = Write(t, written ?? new());
        return Id(e, r);
    }

    static (Entity E, bool IsReference) Kind(XElement x)
    {
        var n = x.Name.LocalName;
        if (Defs.TryGetValue(n, out var e)) return (e, false);
        if (n.EndsWith("Reference") && Defs.TryGetValue(n[..^9], out e)) return (e, true);
        throw new InvalidOperationException("Unknown entity " + n);
    }

    /// <summary>
    /// Stores an entity element: a reference is looked up; a full element with ID 0 (or a new key)
    /// is created, else updated with the fields it holds. Relations and list items written in
    /// full are stored the same way; their follow names go into written, so the reply shows them.
    /// </summary>
    static (Entity E, Row R) Write(XElement x, HashSet<string> written)
    {
        var (e, isRef) = Kind(x);
        var key = KeyOf(e, x);
        var found = Find(e, key);
        bool byId = e.Key.Count == 1 && e.Key[0].Kind == 'i';
        if (found == null && (isRef || byId && key.First().Value != "0"))
            throw new InvalidOperationException($"{e.Name} {string.Join(" ", key.Values)} not found");
        if (isRef) return found!.Value;
        var row = found?.R;
        if (row == null)
        {
            row = new Row();
            foreach (var k in key) row[k.Key] = k.Value;
            if (byId)
                row[e.Key[0].Name] = (Defs.Values.Where(d => d.Root == e.Root && !d.Abstract)
                    .SelectMany(d => Data[d.Table]).Select(r => r.Int(e.Key[0].Name)).DefaultIfEmpty(0).Max() + 1).ToString();
            Data[e.Table].Add(row);
        }
        foreach (var c in x.Elements().Where(c => !e.Key.Any(k => k.Name == c.Name.LocalName)))
        {
            var f = e.Find(c.Name.LocalName) ?? throw new InvalidOperationException($"{e.Name} has no field {c.Name}");
            if (f.Kind == 'l') WriteList(f, Id(e, row), c, written);
            else if (f.Kind != 'r') row[f.Name] = c.Value;
            else row[f.Name] = Target(c, written);
            if (f.Kind == 'l' || f.Kind == 'r' && c.Elements().Any(t => !Kind(t).IsReference))
                written.Add(e.Name + "_" + f.Name);
        }
        return (e, row);
    }

    /// <summary>A list's changes: Removed items are deleted (or unlinked), Items updated, Added created (or linked).</summary>
    static void WriteList(Field f, string ownerId, XElement list, HashSet<string> written)
    {
        foreach (var part in list.Elements())
            foreach (var item in part.Elements())
            {
                var (e, r) = Write(item, written);
                if (f.Link == "")
                {
                    if (part.Name == "Removed") Delete(e, r);
                    else r[f.Back] = ownerId;
                    continue;
                }
                var link = Defs[f.Link];
                var rows = Data[link.Table];
                rows.RemoveAll(l => l[f.Back] == ownerId && l[f.Other] == Id(e, r));
                if (part.Name != "Removed") rows.Add(new Row { [f.Back] = ownerId, [f.Other] = Id(e, r) });
            }
    }

    /// <summary>Deletes a row with the items of its lists and the links to it; relations to it are emptied.</summary>
    static void Delete(Entity e, Row row)
    {
        if (!Data[e.Table].Remove(row)) return;
        string id = Id(e, row);
        foreach (var f in e.Fields.Where(f => f.Kind == 'l'))
            if (f.Link == "")
                foreach (var (ce, cr) in All(Defs[f.Target]).Where(c => c.R[f.Back] == id).ToList()) Delete(ce, cr);
        foreach (var d in Defs.Values.Where(d => !d.Abstract))
            foreach (var f in d.Fields.Where(f => f.Kind == 'r' && (f.Target == e.Name || f.Target == e.Root.Name)))
                foreach (var r in Data[d.Table].Where(r => r[f.Name] == id).ToList())
                    if (d.Key.Contains(f)) Data[d.Table].Remove(r);
                    else r[f.Name] = "";
    }

    // ---- replies ----

    static XElement Reference(Entity e, Row r) => new(e.Name + "Reference", e.Key.Select(k =>
        k.Kind == 'r' ? new XElement(k.Name, Reference(Defs[k.Target], r[k.Name])) : new XElement(k.Name, r[k.Name])));

    static object? Reference(Entity target, string id)
    {
        if (id == "") return null;
        var t = Find(target, new() { [target.Key[0].Name] = id });
        return t == null ? new XElement(target.Name + "Reference", new XElement(target.Key[0].Name, id)) : Reference(t.Value.E, t.Value.R);
    }

    /// <summary>
    /// An entity with every field; relations as references unless followed (Entity_Field, also
    /// under the base entity's name), lists only when followed, their items in full. An entity
    /// already on the path is given as a reference.
    /// </summary>
    static XElement Render(Entity e, Row r, HashSet<string> follow, List<Row> path)
    {
        bool Followed(Field f) => follow.Contains(e.Name + "_" + f.Name) || e.Base != null && follow.Contains(e.Base.Name + "_" + f.Name);
        var inner = path.Append(r).ToList();
        XElement Item(Entity te, Row tr) => path.Contains(tr) || tr == r ? Reference(te, tr) : Render(te, tr, follow, inner);
        var x = new XElement(e.Name);
        foreach (var f in e.Fields)
        {
            if (f.Kind == 'l')
            {
                if (!Followed(f)) continue;
                var items = f.Link == ""
                    ? All(Defs[f.Target]).Where(c => c.R[f.Back] == r[e.Key[0].Name]).ToList()
                    : Data[Defs[f.Link].Table].Where(l => l[f.Back] == r[e.Key[0].Name])
                        .Select(l => Find(Defs[f.Target], new() { [Defs[f.Target].Key[0].Name] = l[f.Other] }))
                        .Where(t => t != null).Select(t => t!.Value).ToList();
                x.Add(new XElement(f.Name, items.Select(i => Item(i.E, i.R))));
            }
            else if (f.Kind == 'r')
            {
                var t = r[f.Name] == "" ? null : Find(Defs[f.Target], new() { [Defs[f.Target].Key[0].Name] = r[f.Name] });
                x.Add(new XElement(f.Name, t != null && Followed(f) ? Item(t.Value.E, t.Value.R) : Reference(Defs[f.Target], r[f.Name])));
            }
            else
                x.Add(new XElement(f.Name, r[f.Name] != "" || f.Kind is not ('i' or 'b' or 'f') ? r[f.Name] : "0"));
        }
        return x;
    }

    /// <summary>6: the request's root names the operation, its child the entity (protocol.md 10).</summary>
    static Reply Entities(Request q)
    {
        var root = new XElement("RN");
        try
        {
            var op = XDocument.Parse(q.Text).Root!;
            var x = op.Elements().First();
            var written = new HashSet<string>();
            switch (op.Name.LocalName)
            {
                case "Create":
                case "Update":
                    var (e, r) = Write(x, written);
                    root.Add(Render(e, r, written, new()));
                    break;
                case "Delete":
                    var (de, dr) = Write(x, written);
                    Delete(de, dr);
                    break;
                case "Get":
                    var (ge, isRef) = Kind(x);
                    var follow = x.Elements().Where(f => f.Name.LocalName.Contains('_') && f.IsEmpty).Select(f => f.Name.LocalName).ToHashSet();
                    var rows = isRef ? Find(ge, KeyOf(ge, x)) is { } one ? new[] { one } : new (Entity, Row)[0] : All(ge).ToArray();
                    foreach (var (te, tr) in rows) root.Add(Render(te, tr, follow, new()));
                    break;
                default:
                    throw new InvalidOperationException("Unknown operation " + op.Name);
            }
        }
        catch (Exception ex)
        {
            // The client reads an element it does not know as an error and shows its text.
            return new Reply(-1, new XElement("RN", new XElement("Error", ex.Message)).ToString(SaveOptions.DisableFormatting));
        }
        return Reply.Ok(root.ToString(SaveOptions.DisableFormatting));
    }

    /// <summary>
    /// 107: info{action=1, docid, taskid} -> the document's steps in that task in order: step,
    /// TaskId, statid, crusr/lmodusr (User{usrnme, nme, prenme, phone}), statcmt, prio, crdte,
    /// lmoddte, UserItems of each user's entry {prjid, usr, crusr, lmodusr, lmod, crdte, statid}.
    /// </summary>
    static Reply WorkflowHistory(Request q)
    {
        var info = q.Info;
        if (info.Int("action") != 1) return new Reply(-1, "Unknown action " + info["action"]);
        bool Of(Row h) => h["docid"] == info["docid"] && h["taskid"] == info["taskid"];
        XElement User(string id)
        {
            var u = Data["users"].FirstOrDefault(u => u["usrid"] == id);
            return u == null ? new XElement("User") : new XElement("User", new XElement("usrnme", u["usrnme"]),
                new XElement("nme", u["name"]), new XElement("prenme", u["prename"]), new XElement("phone", u["phone"]));
        }
        XElement UserField(string name, string id) => new(name, id == "" ? null : User(id));
        var root = new XElement("RN");
        foreach (var h in Data["workflowHistory"].Where(Of).OrderBy(h => h.Int("step")))
            root.Add(new XElement("Step", new XElement("step", h["step"]), new XElement("TaskId", h["taskid"]),
                new XElement("statid", h["statid"]), UserField("crusr", h["crusr"]), UserField("lmodusr", h["lmodusr"]),
                new XElement("statcmt", h["statcmt"]), new XElement("prio", h["prio"]), new XElement("crdte", h["crdte"]),
                new XElement("lmoddte", h["lmoddte"]), new XElement("UserItems",
                    Data["workflowUserHistory"].Where(u => Of(u) && u["step"] == h["step"]).Select(u => new XElement("Item",
                        new XElement("prjid", u["prjid"]), UserField("usr", u["usrid"]), UserField("crusr", u["crusr"]),
                        UserField("lmodusr", u["lmodusr"]), new XElement("lmod", u["lmod"]), new XElement("crdte", u["crdte"]),
                        new XElement("statid", u["statid"]))))));
        return Reply.Ok(root.ToString(SaveOptions.DisableFormatting));
    }
}
