/*
 * Tasks are kept on the client and sent to and from a remote component as XML messages. Property
 * setters on Task raise per-field change flags, and the child collections track their own added,
 * removed and changed entries. TaskConverter reads those flags so a write carries only what moved,
 * and it clears them when it copies a reply back in. CreateItem, UpdateItem and DeleteItem wrap a
 * Task in a Create, Update or Delete element and send it through VelneZa.SimpleInterface.
 * TaskQuery builds Get requests, adding one empty element for each follow flag that is set, and
 * turns the reply into Task objects.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace BusinessLogic.Tasks
{
    /// <summary>
    /// Task holds scalar fields as protected m_ members, each paired with an m_X_changed flag, plus
    /// four SList collections. A Task whose isReference is true stands for "the task with this ID"
    /// only; in that case the converter writes nothing but the ID.
    /// </summary>
    public class Task
    {
        /// <summary>
        /// Sends the full change set of item and then overwrites item in place with the reply. Its
        /// fields, collections and cleared change flags therefore come from the reply, not from
        /// what the caller set.
        /// </summary>
        public static void CreateItem(Task item)
        {
            // The message is built in memory, and the string taken from stringWriter is the
            // request body.
            TextWriter stringWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            // The root element name, Create, Update or Delete, tells the receiver which operation
            // the single Task element inside it is for.
            xmlWriter.WriteStartElement("Create");
            // The bool result is not checked here, so a create is sent even when no field was
            // changed and the body holds only the ID and empty collection wrappers.
            TaskConverter.ToXml(item, xmlWriter);
            xmlWriter.WriteEndElement();
            // All four request builders in this file pass the same COMMAND_ID_GET_OBJECT id; only
            // the root element name in the body differs.
            VelneZa.MessageCompClient.MessageCompResponse x = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
            XmlDocument xmlRead = new XmlDocument();
            // LoadXml throws an XmlException if ReturnStr is not well-formed XML, which leaves
            // item unchanged.
            xmlRead.LoadXml(x.ReturnStr);
            // The reply is expected as a root element whose first child is a Task or
            // TaskReference. FromXml(item, …) writes into the caller's object rather than creating
            // a new one.
            TaskConverter.FromXml(item, xmlRead.DocumentElement.FirstChild);
        }

        /// <summary>
        /// Same round trip as CreateItem, except that nothing is sent when ToXml reports no
        /// changes.
        /// </summary>
        public static void UpdateItem(Task item)
        {
            TextWriter stringWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");
            // ToXml returns false when only the ID and empty collection wrappers were written. In
            // that case no request is sent and item keeps its change flags. A null item or a
            // reference Task returns true, so an Update is still sent.
            if (TaskConverter.ToXml(item, xmlWriter))
            {
                xmlWriter.WriteEndElement();
                VelneZa.MessageCompClient.MessageCompResponse x = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
                XmlDocument xmlRead = new XmlDocument();
                xmlRead.LoadXml(x.ReturnStr);
                // Refreshing from the reply resets every change flag, so after a successful update
                // a second UpdateItem call sends nothing.
                TaskConverter.FromXml(item, xmlRead.DocumentElement.FirstChild);
            }
        }

        /// <summary>
        /// Asks the receiver to delete item, identified by ID alone.
        /// </summary>
        public static void DeleteItem(Task item)
        {
            TextWriter stringWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");
            // The reference form writes only the ID, so pending field or collection changes on
            // item are not sent with a delete. A null item writes an empty Delete element.
            TaskConverter.ToReferenceXml(item, xmlWriter);
            xmlWriter.WriteEndElement();
            // The reply is parsed but item is not updated from it.
            VelneZa.MessageCompClient.MessageCompResponse x = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
            XmlDocument xmlRead = new XmlDocument();
            xmlRead.LoadXml(x.ReturnStr);
        }

        /// <summary>
        /// TaskConverter maps between Task objects and their XML form: Task with changed fields or
        /// TaskReference with just an ID on the way out, and the same two shapes on the way in.
        /// </summary>
        public class TaskConverter
        {
            /// <summary>
            /// Writes &lt;TaskReference&gt;&lt;ID&gt;n&lt;/ID&gt;&lt;/TaskReference&gt;, for
            /// example ID 42 gives
            /// &lt;TaskReference&gt;&lt;ID&gt;42&lt;/ID&gt;&lt;/TaskReference&gt;. It always
            /// returns true.
            /// </summary>
            static public bool ToReferenceXml(Task u, XmlWriter x)
            {
                // A null task writes nothing at all, not even an empty element, and still counts
                // as having a value.
                if (u == null)
                    return true;
                x.WriteStartElement("TaskReference");

                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();

                x.WriteEndElement();
                return true;
            }

            /// <summary>
            /// Writes a Task element holding the ID and only the changed parts of u. It returns
            /// whether anything beyond the ID and the always-present collection wrappers went out.
            /// omitAttribute names one reference element (CreatedBy, LastModifiedBy or Process) to
            /// leave out even if it changed.
            /// </summary>
            static public bool ToXml(Task u, XmlWriter x, string omitAttribute = null)
            {
                if (u == null)
                    return true;
                // A task marked as a reference is always written in short form, whatever its
                // change flags say.
                if (u.isReference)
                    return ToReferenceXml(u, x);

                // hasValue becomes true the moment any optional element is written. Example: after
                // setting only Text on task 5, the output is
                // <Task><ID>5</ID><Text>…</Text><AvailableStatus/><Events/><Items/><UserItems/></Task>
                // and the method returns true.
                bool hasValue = false;
                x.WriteStartElement("Task");

                // ID is written unconditionally so the receiver can tell which task the partial
                // update applies to.
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();

                // Each scalar block is guarded by its own flag. The setters raise that flag, and
                // FromXml or the initial false value clear it.
                if (u.m_Text_changed)
                {
                    hasValue = true;
                    x.WriteStartElement("Text");
                    x.WriteValue(u.Text);
                    x.WriteEndElement();
                }

                if (u.m_Type_changed)
                {
                    hasValue = true;
                    x.WriteStartElement("Type");
                    x.WriteValue(u.Type);
                    x.WriteEndElement();
                }

                if (u.m_Description_changed)
                {
                    hasValue = true;
                    x.WriteStartElement("Description");
                    x.WriteValue(u.Description);
                    x.WriteEndElement();
                }

                // The icon goes out as base64. When Icon was set to null, an empty Icon element is
                // still written because the flag is set. On read, an empty element decodes to a
                // zero-length array, not null.
                if (u.m_Icon_changed)
                {
                    hasValue = true;
                    x.WriteStartElement("Icon");
                    if (u.Icon != null)
                        x.WriteValue(Convert.ToBase64String(u.Icon));
                    x.WriteEndElement();
                }

                if (u.m_DefaultPriority_changed)
                {
                    hasValue = true;
                    x.WriteStartElement("DefaultPriority");
                    x.WriteValue(u.DefaultPriority);
                    x.WriteEndElement();
                }

                // The bool goes out as the literal text "1" or "0", not through WriteValue(bool).
                if (u.m_UseDefaultDeadline_changed)
                {
                    hasValue = true;
                    x.WriteStartElement("UseDefaultDeadline");
                    if (u.UseDefaultDeadline)
                        x.WriteValue("1");
                    else
                        x.WriteValue("0");
                    x.WriteEndElement();
                }

                // A user reference is written either when the property itself was reassigned or
                // when the referenced User reports its own changes. In the second case
                // UserConverter.ToXml decides how much of that user to include.
                if (u.m_CreatedBy_changed|| (u.CreatedBy != null && u.CreatedBy.Changed))
                {
                    // Skipping the element also leaves hasValue alone, so an omitted attribute
                    // never makes the task count as changed.
                    if (omitAttribute != "CreatedBy")
                    {
                        hasValue = true;
                        x.WriteStartElement("CreatedBy");
                        User.UserConverter.ToXml(u.CreatedBy, x);
                        x.WriteEndElement();
                    }
                }

                // Dates are turned into text through Helper.DateTimeToStr, and FromXml reads them
                // back with Helper.ParseDateTime. These two must stay in agreement.
                if (u.m_CreationTime_changed)
                {
                    hasValue = true;
                    x.WriteStartElement("CreationTime");
                    x.WriteValue(Helper.DateTimeToStr(u.CreationTime));
                    x.WriteEndElement();
                }

                if (u.m_LastModifiedBy_changed|| (u.LastModifiedBy != null && u.LastModifiedBy.Changed))
                {
                    if (omitAttribute != "LastModifiedBy")
                    {
                        hasValue = true;
                        x.WriteStartElement("LastModifiedBy");
                        User.UserConverter.ToXml(u.LastModifiedBy, x);
                        x.WriteEndElement();
                    }
                }

                if (u.m_LastModifiedDate_changed)
                {
                    hasValue = true;
                    x.WriteStartElement("LastModifiedDate");
                    x.WriteValue(Helper.DateTimeToStr(u.LastModifiedDate));
                    x.WriteEndElement();
                }

                // Each collection is always wrapped in its element, even when empty. Inside it go
                // up to three sections: Removed holds references only, Items holds existing
                // entries whose Changed is true, and Added holds new entries in full.
                x.WriteStartElement("AvailableStatus");
                // Removed and Added sections set hasValue once they hold any entry. In the Items
                // section only a changed entry does, so an Items section where no entry changed
                // ends up as an empty element and does not count.
                var removedItems = u.AvailableStatus.GetRemovedItems();
                if (removedItems.Count > 0)
                {
                    x.WriteStartElement("Removed");
                    foreach (var o in removedItems)
                    {
                        hasValue = true;
                        TaskStatus.TaskStatusConverter.ToReferenceXml(o, x);
                    }
                    x.WriteEndElement();
                }
                var items = u.AvailableStatus.GetItems();
                if (items.Count > 0)
                {
                    x.WriteStartElement("Items");
                    foreach (var o in items)
                    {
                        // Unchanged existing entries are skipped individually, so an update sends
                        // only the status entries that were edited.
                        if (!o.Changed)
                            continue;
                        hasValue = true;
                        TaskStatus.TaskStatusConverter.ToXml(o, x);
                    }
                    x.WriteEndElement();
                }
                var addedItems = u.AvailableStatus.GetAddedItems();
                if (addedItems.Count > 0)
                {
                    x.WriteStartElement("Added");
                    foreach (var o in addedItems)
                    {
                        hasValue = true;
                        TaskStatus.TaskStatusConverter.ToXml(o, x);
                    }
                    x.WriteEndElement();
                }
                x.WriteEndElement();

                // Same rule as CreatedBy: the Process element goes out when the property was
                // reassigned or the referenced Process itself reports changes.
                if (u.m_Process_changed|| (u.Process != null && u.Process.Changed))
                {
                    if (omitAttribute != "Process")
                    {
                        hasValue = true;
                        x.WriteStartElement("Process");
                        BusinessLogic.Tasks.Process.ProcessConverter.ToXml(u.Process, x);
                        x.WriteEndElement();
                    }
                }

                // Events, Items and UserItems follow the same Removed/Items/Added layout as
                // AvailableStatus.
                x.WriteStartElement("Events");
                var removedEvents = u.Events.GetRemovedItems();
                if (removedEvents.Count > 0)
                {
                    x.WriteStartElement("Removed");
                    foreach (var o in removedEvents)
                    {
                        hasValue = true;
                        TaskFolderEvent.TaskFolderEventConverter.ToReferenceXml(o, x);
                    }
                    x.WriteEndElement();
                }
                var itemEvents = u.Events.GetItems();
                if (itemEvents.Count > 0)
                {
                    x.WriteStartElement("Items");
                    foreach (var o in itemEvents)
                    {
                        if (!o.Changed)
                            continue;
                        hasValue = true;
                        // Each child is handed "Task" as omitAttribute. This is the same parameter
                        // this method uses to skip a named reference element.
                        TaskFolderEvent.TaskFolderEventConverter.ToXml(o, x, "Task");
                    }
                    x.WriteEndElement();
                }
                var addedEvents = u.Events.GetAddedItems();
                if (addedEvents.Count > 0)
                {
                    x.WriteStartElement("Added");
                    foreach (var o in addedEvents)
                    {
                        hasValue = true;
                        TaskFolderEvent.TaskFolderEventConverter.ToXml(o, x, "Task");
                    }
                    x.WriteEndElement();
                }
                x.WriteEndElement();

                // The inner "Items" section name here sits inside an outer "Items" collection
                // element, giving <Items><Items>…</Items></Items> when existing task items
                // changed.
                x.WriteStartElement("Items");
                var removedTaskItems = u.Items.GetRemovedItems();
                if (removedTaskItems.Count > 0)
                {
                    x.WriteStartElement("Removed");
                    foreach (var o in removedTaskItems)
                    {
                        hasValue = true;
                        TaskItem.TaskItemConverter.ToReferenceXml(o, x);
                    }
                    x.WriteEndElement();
                }
                var itemTaskItems = u.Items.GetItems();
                if (itemTaskItems.Count > 0)
                {
                    x.WriteStartElement("Items");
                    foreach (var o in itemTaskItems)
                    {
                        if (!o.Changed)
                            continue;
                        hasValue = true;
                        TaskItem.TaskItemConverter.ToXml(o, x, "Task");
                    }
                    x.WriteEndElement();
                }
                var addedTaskItems = u.Items.GetAddedItems();
                if (addedTaskItems.Count > 0)
                {
                    x.WriteStartElement("Added");
                    foreach (var o in addedTaskItems)
                    {
                        hasValue = true;
                        TaskItem.TaskItemConverter.ToXml(o, x, "Task");
                    }
                    x.WriteEndElement();
                }
                x.WriteEndElement();

                // Holds the UserTaskItem collection, in the same three-section layout.
                x.WriteStartElement("UserItems");
                var removedUserItems = u.UserItems.GetRemovedItems();
                if (removedUserItems.Count > 0)
                {
                    x.WriteStartElement("Removed");
                    foreach (var o in removedUserItems)
                    {
                        hasValue = true;
                        UserTaskItem.UserTaskItemConverter.ToReferenceXml(o, x);
                    }
                    x.WriteEndElement();
                }
                var itemUserItems = u.UserItems.GetItems();
                if (itemUserItems.Count > 0)
                {
                    x.WriteStartElement("Items");
                    foreach (var o in itemUserItems)
                    {
                        if (!o.Changed)
                            continue;
                        hasValue = true;
                        UserTaskItem.UserTaskItemConverter.ToXml(o, x, "Task");
                    }
                    x.WriteEndElement();
                }
                var addedUserItem = u.UserItems.GetAddedItems();
                if (addedUserItem.Count > 0)
                {
                    x.WriteStartElement("Added");
                    foreach (var o in addedUserItem)
                    {
                        hasValue = true;
                        UserTaskItem.UserTaskItemConverter.ToXml(o, x, "Task");
                    }
                    x.WriteEndElement();
                }
                x.WriteEndElement();

                x.WriteEndElement();
                // False means only the ID and empty collection wrappers were written, which
                // UpdateItem reads as nothing to send.
                return hasValue;
            }

            /// <summary>
            /// Builds a new Task from a Task or TaskReference node and returns null for a null
            /// node. Any other element name throws.
            /// </summary>
            static public Task FromXml(XmlNode x)
            {
                if (x == null)
                    return null;
                // In the full form every scalar element, plus CreatedBy, LastModifiedBy and
                // Process, must be present. A missing one makes the indexer return null, and the
                // next dereference throws NullReferenceException.
                if (x.Name.Equals("Task"))
                {
                    Task u = new Task();
                    // int.Parse throws FormatException on a non-numeric ID.
                    u.ID = int.Parse(x["ID"].InnerText);

                    // Values go straight into the m_ fields so the setters do not raise change
                    // flags. The explicit false assignments keep the object clean even though a
                    // new Task already starts that way.
                    u.m_Text = x["Text"].InnerText;
                    u.m_Text_changed = false;

                    u.m_Type = int.Parse(x["Type"].InnerText);
                    u.m_Type_changed = false;

                    u.m_Description = x["Description"].InnerText;
                    u.m_Description_changed = false;

                    // Convert.FromBase64String("") returns an empty array, so a task written with
                    // a null Icon comes back with a zero-length icon.
                    u.m_Icon = Convert.FromBase64String(x["Icon"].InnerText);
                    u.m_Icon_changed = false;

                    u.m_DefaultPriority = int.Parse(x["DefaultPriority"].InnerText);
                    u.m_DefaultPriority_changed = false;

                    u.m_UseDefaultDeadline = Helper.ParseBool(x["UseDefaultDeadline"].InnerText);
                    u.m_UseDefaultDeadline_changed = false;

                    // FirstChild is the user's own element inside the wrapper. If the wrapper is
                    // empty, FirstChild is null, and whatever UserConverter.FromXml returns for
                    // null is stored.
                    u.m_CreatedBy = User.UserConverter.FromXml(x["CreatedBy"].FirstChild);
                    u.m_CreatedBy_changed = false;

                    u.m_CreationTime = Helper.ParseDateTime(x["CreationTime"].InnerText);
                    u.m_CreationTime_changed = false;

                    u.m_LastModifiedBy = User.UserConverter.FromXml(x["LastModifiedBy"].FirstChild);
                    u.m_LastModifiedBy_changed = false;

                    u.m_LastModifiedDate = Helper.ParseDateTime(x["LastModifiedDate"].InnerText);
                    u.m_LastModifiedDate_changed = false;

                    // The four collections are optional. If one is missing, the list created in
                    // the constructor stays in place, empty.
                    if (x["AvailableStatus"] != null)
                    {
                        var temp = new List<TaskStatus>();
                        foreach (XmlNode xx in x["AvailableStatus"].ChildNodes)
                            temp.Add(TaskStatus.TaskStatusConverter.FromXml(xx));
                        // Each collection comes back as a freshly built SList from the parsed
                        // entries. Status entries are not linked back to the task, unlike the
                        // three collections below.
                        u.AvailableStatus = new SList<TaskStatus>(temp);
                    }

                    u.m_Process = BusinessLogic.Tasks.Process.ProcessConverter.FromXml(x["Process"].FirstChild);
                    u.m_Process_changed = false;
                    // The Events, Items and UserItems children iterate every child node of their
                    // wrapper, not the Removed/Items/Added sections that ToXml writes.
                    if (x["Events"] != null)
                    {
                        var temp = new List<TaskFolderEvent>();
                        foreach (XmlNode xx in x["Events"].ChildNodes)
                        {
                            var itm = TaskFolderEvent.TaskFolderEventConverter.FromXml(xx);
                            // The back link to this task is set with changed false, so rebuilding
                            // the tree does not make any child look edited.
                            itm.SetTask(u, false);
                            temp.Add(itm);
                        }
                        u.Events = new SList<TaskFolderEvent>(temp);
                    }
                    if (x["Items"] != null)
                    {
                        var temp = new List<TaskItem>();
                        foreach (XmlNode xx in x["Items"].ChildNodes)
                        {
                            var itm = TaskItem.TaskItemConverter.FromXml(xx);
                            itm.SetTask(u, false);
                            temp.Add(itm);
                        }
                        u.Items = new SList<TaskItem>(temp);
                    }
                    if (x["UserItems"] != null)
                    {
                        var temp = new List<UserTaskItem>();
                        foreach (XmlNode xx in x["UserItems"].ChildNodes)
                        {
                            var itm = UserTaskItem.UserTaskItemConverter.FromXml(xx);
                            itm.SetTask(u, false);
                            temp.Add(itm);
                        }
                        u.UserItems = new SList<UserTaskItem>(temp);
                    }

                    // A full node always yields a non-reference task, even if u came from a
                    // reference.
                    u.isReference = false;
                    return u;
                }
                else if (x.Name.Equals("TaskReference"))
                {
                    // A reference node gives a Task that carries only the ID. Its collections are
                    // the empty ones from the constructor.
                    Task u = new Task();
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                // A node that is neither Task nor TaskReference, for example an error element
                // returned in place of data, ends the read with an exception.
                throw new Exception("XML Error");
            }

            /// <summary>
            /// Refreshes an existing Task u from x and returns u. With u null it falls back to
            /// building a new one. With x null it returns null and leaves u untouched.
            /// </summary>
            static public Task FromXml(Task u, XmlNode x)
            {
                if (x == null)
                    return null;
                if (u == null)
                    return FromXml(x);
                // The same element rules as the one-argument overload apply: scalar elements and
                // the three reference wrappers are required.
                if (x.Name.Equals("Task"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);

                    u.m_Text = x["Text"].InnerText;
                    u.m_Text_changed = false;

                    u.m_Type = int.Parse(x["Type"].InnerText);
                    u.m_Type_changed = false;

                    u.m_Description = x["Description"].InnerText;
                    u.m_Description_changed = false;

                    u.m_Icon = Convert.FromBase64String(x["Icon"].InnerText);
                    u.m_Icon_changed = false;

                    u.m_DefaultPriority = int.Parse(x["DefaultPriority"].InnerText);
                    u.m_DefaultPriority_changed = false;

                    u.m_UseDefaultDeadline = Helper.ParseBool(x["UseDefaultDeadline"].InnerText);
                    u.m_UseDefaultDeadline_changed = false;

                    // The current CreatedBy object is passed in, so UserConverter can update it in
                    // place rather than creating a new User.
                    u.m_CreatedBy = User.UserConverter.FromXml(u.m_CreatedBy, x["CreatedBy"].FirstChild);
                    u.m_CreatedBy_changed = false;

                    u.m_CreationTime = Helper.ParseDateTime(x["CreationTime"].InnerText);
                    u.m_CreationTime_changed = false;

                    u.m_LastModifiedBy = User.UserConverter.FromXml(u.m_LastModifiedBy, x["LastModifiedBy"].FirstChild);
                    u.m_LastModifiedBy_changed = false;

                    u.m_LastModifiedDate = Helper.ParseDateTime(x["LastModifiedDate"].InnerText);
                    u.m_LastModifiedDate_changed = false;

                    // Collections are replaced, not merged. Any entries added or removed locally
                    // but not reflected in the reply are dropped from u.
                    if (x["AvailableStatus"] != null)
                    {
                        var temp = new List<TaskStatus>();
                        foreach (XmlNode xx in x["AvailableStatus"].ChildNodes)
                        {
                            temp.Add(TaskStatus.TaskStatusConverter.FromXml(xx));
                        }
                        u.AvailableStatus = new SList<TaskStatus>(temp);
                    }

                    // Process is also refreshed into the existing object where one is already set.
                    u.m_Process = BusinessLogic.Tasks.Process.ProcessConverter.FromXml(u.m_Process, x["Process"].FirstChild);
                    u.m_Process_changed = false;
                    if (x["Events"] != null)
                    {
                        var temp = new List<TaskFolderEvent>();
                        foreach (XmlNode xx in x["Events"].ChildNodes)
                        {
                            var itm = TaskFolderEvent.TaskFolderEventConverter.FromXml(xx);
                            itm.SetTask(u, false);
                            temp.Add(itm);
                        }
                        u.Events = new SList<TaskFolderEvent>(temp);
                    }

                    if (x["Items"] != null)
                    {
                        var temp = new List<TaskItem>();
                        foreach (XmlNode xx in x["Items"].ChildNodes)
                        {
                            var itm = TaskItem.TaskItemConverter.FromXml(xx);
                            itm.SetTask(u, false);
                            temp.Add(itm);
                        }
                        u.Items = new SList<TaskItem>(temp);
                    }
                    if (x["UserItems"] != null)
                    {
                        var temp = new List<UserTaskItem>();
                        foreach (XmlNode xx in x["UserItems"].ChildNodes)
                        {
                            var itm = UserTaskItem.UserTaskItemConverter.FromXml(xx);
                            itm.SetTask(u, false);
                            temp.Add(itm);
                        }
                        u.UserItems = new SList<UserTaskItem>(temp);
                    }

                    u.isReference = false;
                    return u;
                }
                else if (x.Name.Equals("TaskReference"))
                {
                    // A reference node changes only the ID and the reference mark. Fields loaded
                    // earlier keep their values and flags.
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                // Unlike the one-argument overload, the exception text is the node's inner text,
                // so the message of an unexpected reply element shows up in the error.
                throw new Exception(x.InnerText);
            }
        }

        /// <summary>
        /// TaskQuery sends Get requests for one task or for all tasks. Each public flag set to true
        /// adds an empty element of the same name to the request.
        /// </summary>
        public class TaskQuery
        {
            /// <summary>
            /// Every flag defaults to false, so a query made with no flags set sends no follow
            /// elements.
            /// </summary>
            public bool Task_CreatedBy = false;
            public bool User_Company = false;
            public bool User_Networks = false;
            public bool Network_User = false;
            public bool Task_LastModifiedBy = false;
            public bool Task_AvailableStatus = false;
            public bool Task_Process = false;
            public bool Process_Tasks = false;
            public bool Task_Events = false;
            public bool TaskFolderEvent_Task = false;
            public bool Task_Items = false;
            public bool TaskItem_Status = false;
            public bool Task_UserItems = false;
            public bool UserTaskItem_CreationUser = false;
            public bool UserTaskItem_LastModifiedUser = false;
            public bool UserTaskItem_Status = false;
            public bool TaskFolderEvent_CmtStat = false;
            public bool TaskFolderEvent_Status = false;
            public bool TaskFolderEvent_Folder = false;
            public bool Folder_Parent = false;
            public bool Folder_SubFolders = false;
            public bool Folder_Events = false;
            public bool TaskFolderEvent_Action = false;
            public bool Action_ActionItems = false;
            public bool ActionItem_Action = false;
            public bool AddDocCmt_Status = false;
            public bool AddDocCmt_Action = false;
            public bool AppendToResult_ResultSet = false;
            public bool AppendToResult_Action = false;
            public bool AssignToFolder_Folder = false;
            public bool AssignToFolder_Action = false;
            public bool AssignToTask_Task = false;
            public bool AssignToTask_InitialStatus = false;
            public bool AssignToTask_Groups = false;
            public bool ProjectGroup_Project = false;
            public bool Project_Owner = false;
            public bool Project_Groups = false;
            public bool AssignToTask_Action = false;
            public bool SendMail_MailTemplate = false;
            public bool SendMail_Action = false;
            public bool SendMailToUser_MailTemplate = false;
            public bool SendMailToUser_User = false;
            public bool SendMailToUser_Action = false;
            public bool SetAddField_Field = false;
            public bool SetAddField_Action = false;
            public bool Process_ResearchTasks = false;
            public bool ResearchTask_Process = false;
            public bool ResearchTask_LastModifiedUser = false;
            public bool ResearchTask_CreationUser = false;

            /// <summary>
            /// Fetches one task by ID. The result is built from the reply's first element, so it is
            /// null when the reply root is empty.
            /// </summary>
            public Task Execute(int ID)
            {
                TextWriter stringWriter = new StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                // The lookup is written as a TaskReference whose follow elements come before the
                // ID element.
                xmlWriter.WriteStartElement("TaskReference");

                WriteFollow(xmlWriter);

                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                VelneZa.MessageCompClient.MessageCompResponse x = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
                XmlDocument xmlRead = new XmlDocument();
                xmlRead.LoadXml(x.ReturnStr);
                // A reply root whose first child is neither Task nor TaskReference makes FromXml
                // throw.
                return TaskConverter.FromXml(xmlRead.DocumentElement.FirstChild);
            }
            /// <summary>
            /// Fetches every task. The request is a Get holding an empty Task element plus any
            /// follow flags, and it carries no ID.
            /// </summary>
            public List<Task> Execute()
            {
                TextWriter stringWriter = new StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("Task");

                WriteFollow(xmlWriter);

                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                VelneZa.MessageCompClient.MessageCompResponse x = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
                XmlDocument xmlRead = new XmlDocument();
                xmlRead.LoadXml(x.ReturnStr);
                List<Task> items = new List<Task>();
                // One Task is created for each child of the reply root, in document order. Any
                // child with another element name throws and discards the whole list.
                foreach (XmlNode xt in xmlRead.DocumentElement.ChildNodes)
                {
                    items.Add(TaskConverter.FromXml(xt));
                }
                return items;
            }

            /// <summary>
            /// Writes one empty element for each true flag, always in the order the fields are
            /// declared, so the same flag set always produces the same request text.
            /// </summary>
            public void WriteFollow(XmlTextWriter xmlWriter)
            {
                if (Task_CreatedBy)
                {
                    xmlWriter.WriteStartElement("Task_CreatedBy");
                    xmlWriter.WriteEndElement();
                }
                if (User_Company)
                {
                    xmlWriter.WriteStartElement("User_Company");
                    xmlWriter.WriteEndElement();
                }
                if (User_Networks)
                {
                    xmlWriter.WriteStartElement("User_Networks");
                    xmlWriter.WriteEndElement();
                }
                if (Network_User)
                {
                    xmlWriter.WriteStartElement("Network_User");
                    xmlWriter.WriteEndElement();
                }
                if (Task_LastModifiedBy)
                {
                    xmlWriter.WriteStartElement("Task_LastModifiedBy");
                    xmlWriter.WriteEndElement();
                }
                if (Task_AvailableStatus)
                {
                    xmlWriter.WriteStartElement("Task_AvailableStatus");
                    xmlWriter.WriteEndElement();
                }
                if (Task_Process)
                {
                    xmlWriter.WriteStartElement("Task_Process");
                    xmlWriter.WriteEndElement();
                }
                if (Process_Tasks)
                {
                    xmlWriter.WriteStartElement("Process_Tasks");
                    xmlWriter.WriteEndElement();
                }
                if (Task_Events)
                {
                    xmlWriter.WriteStartElement("Task_Events");
                    xmlWriter.WriteEndElement();
                }
                if (TaskFolderEvent_Task)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Task");
                    xmlWriter.WriteEndElement();
                }
                if (Task_Items)
                {
                    xmlWriter.WriteStartElement("Task_Items");
                    xmlWriter.WriteEndElement();
                }
                if (TaskItem_Status)
                {
                    xmlWriter.WriteStartElement("TaskItem_Status");
                    xmlWriter.WriteEndElement();
                }
                if (Task_UserItems)
                {
                    xmlWriter.WriteStartElement("Task_UserItems");
                    xmlWriter.WriteEndElement();
                }
                if (UserTaskItem_CreationUser)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_CreationUser");
                    xmlWriter.WriteEndElement();
                }
                if (UserTaskItem_LastModifiedUser)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_LastModifiedUser");
                    xmlWriter.WriteEndElement();
                }
                if (UserTaskItem_Status)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_Status");
                    xmlWriter.WriteEndElement();
                }
                if (TaskFolderEvent_CmtStat)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_CmtStat");
                    xmlWriter.WriteEndElement();
                }
                if (TaskFolderEvent_Status)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Status");
                    xmlWriter.WriteEndElement();
                }
                if (TaskFolderEvent_Folder)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Folder");
                    xmlWriter.WriteEndElement();
                }
                if (Folder_Parent)
                {
                    xmlWriter.WriteStartElement("Folder_Parent");
                    xmlWriter.WriteEndElement();
                }
                if (Folder_SubFolders)
                {
                    xmlWriter.WriteStartElement("Folder_SubFolders");
                    xmlWriter.WriteEndElement();
                }
                if (Folder_Events)
                {
                    xmlWriter.WriteStartElement("Folder_Events");
                    xmlWriter.WriteEndElement();
                }
                if (TaskFolderEvent_Action)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Action");
                    xmlWriter.WriteEndElement();
                }
                if (Action_ActionItems)
                {
                    xmlWriter.WriteStartElement("Action_ActionItems");
                    xmlWriter.WriteEndElement();
                }
                if (ActionItem_Action)
                {
                    xmlWriter.WriteStartElement("ActionItem_Action");
                    xmlWriter.WriteEndElement();
                }
                if (AddDocCmt_Status)
                {
                    xmlWriter.WriteStartElement("AddDocCmt_Status");
                    xmlWriter.WriteEndElement();
                }
                if (AddDocCmt_Action)
                {
                    xmlWriter.WriteStartElement("AddDocCmt_Action");
                    xmlWriter.WriteEndElement();
                }
                if (AppendToResult_ResultSet)
                {
                    xmlWriter.WriteStartElement("AppendToResult_ResultSet");
                    xmlWriter.WriteEndElement();
                }
                if (AppendToResult_Action)
                {
                    xmlWriter.WriteStartElement("AppendToResult_Action");
                    xmlWriter.WriteEndElement();
                }
                if (AssignToFolder_Folder)
                {
                    xmlWriter.WriteStartElement("AssignToFolder_Folder");
                    xmlWriter.WriteEndElement();
                }
                if (AssignToFolder_Action)
                {
                    xmlWriter.WriteStartElement("AssignToFolder_Action");
                    xmlWriter.WriteEndElement();
                }
                if (AssignToTask_Task)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Task");
                    xmlWriter.WriteEndElement();
                }
                if (AssignToTask_InitialStatus)
                {
                    xmlWriter.WriteStartElement("AssignToTask_InitialStatus");
                    xmlWriter.WriteEndElement();
                }
                if (AssignToTask_Groups)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Groups");
                    xmlWriter.WriteEndElement();
                }
                if (ProjectGroup_Project)
                {
                    xmlWriter.WriteStartElement("ProjectGroup_Project");
                    xmlWriter.WriteEndElement();
                }
                if (Project_Owner)
                {
                    xmlWriter.WriteStartElement("Project_Owner");
                    xmlWriter.WriteEndElement();
                }
                if (Project_Groups)
                {
                    xmlWriter.WriteStartElement("Project_Groups");
                    xmlWriter.WriteEndElement();
                }
                if (AssignToTask_Action)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Action");
                    xmlWriter.WriteEndElement();
                }
                if (SendMail_MailTemplate)
                {
                    xmlWriter.WriteStartElement("SendMail_MailTemplate");
                    xmlWriter.WriteEndElement();
                }
                if (SendMail_Action)
                {
                    xmlWriter.WriteStartElement("SendMail_Action");
                    xmlWriter.WriteEndElement();
                }
                if (SendMailToUser_MailTemplate)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_MailTemplate");
                    xmlWriter.WriteEndElement();
                }
                if (SendMailToUser_User)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_User");
                    xmlWriter.WriteEndElement();
                }
                if (SendMailToUser_Action)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_Action");
                    xmlWriter.WriteEndElement();
                }
                if (SetAddField_Field)
                {
                    xmlWriter.WriteStartElement("SetAddField_Field");
                    xmlWriter.WriteEndElement();
                }
                if (SetAddField_Action)
                {
                    xmlWriter.WriteStartElement("SetAddField_Action");
                    xmlWriter.WriteEndElement();
                }
                if (Process_ResearchTasks)
                {
                    xmlWriter.WriteStartElement("Process_ResearchTasks");
                    xmlWriter.WriteEndElement();
                }
                if (ResearchTask_Process)
                {
                    xmlWriter.WriteStartElement("ResearchTask_Process");
                    xmlWriter.WriteEndElement();
                }
                if (ResearchTask_LastModifiedUser)
                {
                    xmlWriter.WriteStartElement("ResearchTask_LastModifiedUser");
                    xmlWriter.WriteEndElement();
                }
                if (ResearchTask_CreationUser)
                {
                    xmlWriter.WriteStartElement("ResearchTask_CreationUser");
                    xmlWriter.WriteEndElement();
                }
            }
        }

        /// <summary>
        /// The scalar properties below all follow one pattern: the getter returns the m_ field, and
        /// the setter stores the value and raises the matching flag. Assigning the value the field
        /// already holds still marks it changed.
        /// </summary>
        protected string m_Text;
        public string Text
        {
            get => m_Text;
            set
            {
                m_Text = value;
                m_Text_changed = true;
            }
        }

        /// <summary>
        /// Read by ToXml to decide whether Text is sent, and cleared by either FromXml overload.
        /// </summary>
        protected bool m_Text_changed = false;

        protected int m_Type;
        public int Type
        {
            get => m_Type;
            set
            {
                m_Type = value;
                m_Type_changed = true;
            }
        }

        protected bool m_Type_changed = false;

        protected string m_Description;
        public string Description
        {
            get => m_Description;
            set
            {
                m_Description = value;
                m_Description_changed = true;
            }
        }

        protected bool m_Description_changed = false;

        protected byte[] m_Icon;
        public byte[] Icon
        {
            get => m_Icon;
            set
            {
                m_Icon = value;
                m_Icon_changed = true;
            }
        }

        protected bool m_Icon_changed = false;

        protected int m_DefaultPriority;
        public int DefaultPriority
        {
            get => m_DefaultPriority;
            set
            {
                m_DefaultPriority = value;
                m_DefaultPriority_changed = true;
            }
        }

        protected bool m_DefaultPriority_changed = false;

        protected bool m_UseDefaultDeadline;
        public bool UseDefaultDeadline
        {
            get => m_UseDefaultDeadline;
            set
            {
                m_UseDefaultDeadline = value;
                m_UseDefaultDeadline_changed = true;
            }
        }

        protected bool m_UseDefaultDeadline_changed = false;

        /// <summary>
        /// Assigning CreatedBy marks the reference changed, and ToXml then writes the user element
        /// even if the user object itself is unchanged.
        /// </summary>
        protected User m_CreatedBy;
        public User CreatedBy
        {
            get
            {
                return m_CreatedBy;
            }
            set
            {
                m_CreatedBy = value;
                m_CreatedBy_changed = true;
            }
        }

        /// <summary>
        /// Lets a caller attach a user without marking the task changed by passing changed false.
        /// Calling it with the default true behaves like the setter.
        /// </summary>
        public void SetCreatedBy(User value, bool changed = true)
        {
            m_CreatedBy = value;
            m_CreatedBy_changed = changed;
        }

        protected bool m_CreatedBy_changed = false;

        protected DateTime m_CreationTime;
        public DateTime CreationTime
        {
            get => m_CreationTime;
            set
            {
                m_CreationTime = value;
                m_CreationTime_changed = true;
            }
        }

        protected bool m_CreationTime_changed = false;

        /// <summary>
        /// Works the same way as CreatedBy, with its own flag and the SetLastModifiedBy variant
        /// below.
        /// </summary>
        protected User m_LastModifiedBy;
        public User LastModifiedBy
        {
            get
            {
                return m_LastModifiedBy;
            }
            set
            {
                m_LastModifiedBy = value;
                m_LastModifiedBy_changed = true;
            }
        }

        public void SetLastModifiedBy(User value, bool changed = true)
        {
            m_LastModifiedBy = value;
            m_LastModifiedBy_changed = changed;
        }

        protected bool m_LastModifiedBy_changed = false;

        protected DateTime m_LastModifiedDate;
        public DateTime LastModifiedDate
        {
            get => m_LastModifiedDate;
            set
            {
                m_LastModifiedDate = value;
                m_LastModifiedDate_changed = true;
            }
        }

        protected bool m_LastModifiedDate_changed = false;

        /// <summary>
        /// The setter is protected so only the converter can replace the list when reading. Callers
        /// edit the existing SList, whose own tracking feeds the Removed/Items/Added sections.
        /// </summary>
        public SList<TaskStatus> AvailableStatus
        {
            get;
            protected set;
        }

        /// <summary>
        /// Starts null and is replaced by whatever ProcessConverter.FromXml returns when a full
        /// task is read.
        /// </summary>
        protected Process m_Process = null;
        public Process Process
        {
            get
            {
                return m_Process;
            }
            set
            {
                m_Process = value;
                m_Process_changed = true;
            }
        }

        /// <summary>
        /// Like SetCreatedBy: changed false attaches a Process without making the task send it on
        /// the next update.
        /// </summary>
        public void SetProcess(Process value, bool changed = true)
        {
            m_Process = value;
            m_Process_changed = changed;
        }

        protected bool m_Process_changed = false;

        /// <summary>
        /// Entries read by FromXml are linked back to this task through SetTask with changed false.
        /// </summary>
        public SList<TaskFolderEvent> Events
        {
            get;
            protected set;
        }

        public SList<TaskItem> Items
        {
            get;
            protected set;
        }

        public SList<UserTaskItem> UserItems
        {
            get;
            protected set;
        }

        /// <summary>
        /// ID has a protected setter, so it can only be set inside Task, by its converter and by
        /// GetReference.
        /// </summary>
        public int ID
        {
            get;
            protected set;
        }
        /// <summary>
        /// When true, ToXml writes only the ID. FromXml sets it true for a TaskReference node and
        /// false for a full Task node.
        /// </summary>
        public bool isReference { get; set; }
        /// <summary>
        /// The four collections are created up front so ToXml and Changed can call into them
        /// without null checks on a task that was never read from XML.
        /// </summary>
        public Task()
        {
            AvailableStatus = new SList<TaskStatus>();
            Events = new SList<TaskFolderEvent>();
            Items = new SList<TaskItem>();
            UserItems = new SList<UserTaskItem>();
        }

        /// <summary>
        /// Changed is true if any scalar or reference flag is set, or if any collection reports
        /// changes through its ListChanged.
        /// </summary>
        public virtual bool Changed
        {
            get
            {
                // Edits made inside the referenced CreatedBy, LastModifiedBy or Process objects
                // are not part of this expression, although ToXml does send those objects when
                // they report Changed.
                return m_Text_changed || m_Type_changed || m_Description_changed || m_Icon_changed || m_DefaultPriority_changed || m_UseDefaultDeadline_changed || m_CreatedBy_changed || m_CreationTime_changed || m_LastModifiedBy_changed || m_LastModifiedDate_changed || TaskStatus.ListChanged(AvailableStatus) || m_Process_changed || TaskFolderEvent.ListChanged(Events) || TaskItem.ListChanged(Items) || UserTaskItem.ListChanged(UserItems);
            }
        }

        /// <summary>
        /// Returns a new Task that shares only the ID and is marked as a reference, so converting
        /// it produces the TaskReference form. The original is not modified.
        /// </summary>
        public virtual Task GetReference()
        {
            return new Task
            {
                ID = this.ID,
                isReference = true
            };
        }

        /// <summary>
        /// Returns true when the list reports changes of its own through Changed(), or when any
        /// item from GetItems() reports Changed.
        /// </summary>
        static public bool ListChanged(SList<Task> list)
        {
            if (list.Changed())
                return true;
            // Scanning stops at the first changed item. For example, in a list of three where the
            // second item changed, the third is never checked.
            foreach (var item in list.GetItems())
            {
                if (item.Changed)
                    return true;
            }
            return false;
        }
    }
}
