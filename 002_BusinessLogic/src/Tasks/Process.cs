/*
 * Holds a process with a name and two tracked child lists, and moves it to and from a message
 * server as XML. Create, update, delete and the two query Execute methods each build a request
 * document in a StringWriter, send it through
 * SimpleInterface.GetMessageCompObject().ExecuteProcess, and parse the reply string with
 * XmlDocument. ProcessConverter does the XML in both directions. ToXml writes the ID plus only the
 * name and child entries that changed, judged by the name flag and the SList added, removed and
 * base lists. FromXml clears the name flag and rebuilds the child lists with nothing pending in
 * them. ProcessQuery turns its true boolean fields into empty elements of a Get request.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using VelneZa;

namespace BusinessLogic.Tasks
{
    /// <summary>
    /// A process as sent to or read from the server. ID has a protected setter, so besides
    /// subclasses only the nested ProcessConverter and the object initializers in this class assign
    /// it.
    /// </summary>
    public class Process
    {
        public int ID { get; protected set; }
        /// <summary>
        /// When true, ToXml writes only the ID as a ProcessReference element. FromXml sets it for
        /// ProcessReference nodes and clears it for full Process nodes.
        /// </summary>
        public bool isReference { get; set; }

        protected string m_Name;
        /// <summary>
        /// The setter raises the change flag even when the new value equals the old one; only
        /// FromXml clears the flag again.
        /// </summary>
        public string Name { get { return m_Name; } set { m_Name = value; m_Name_changed = true; } }


        /// <summary>
        /// FromXml replaces the whole SList rather than editing it, which is how pending adds and
        /// removes are dropped after a load.
        /// </summary>
        public SList<Task> Tasks { get; protected set; }
        public SList<ResearchTask> ResearchTasks { get; protected set; }


        /// <summary>
        /// Both lists start empty so Changed and ToXml can run on a new process without null
        /// checks, and so a reply without a Tasks or ResearchTasks element leaves empty lists.
        /// </summary>
        public Process()
        {
			this.Tasks=new SList<Task>();
			this.ResearchTasks=new SList<ResearchTask>();
        }

        /// <summary>
        /// Set by the Name setter and cleared only by FromXml; ToXml reads it to decide whether to
        /// write the Name element.
        /// </summary>
        protected bool m_Name_changed;
        /// <summary>
        /// True when the name was set since the last load, or when either child list reports a
        /// change through its ListChanged. UpdateItem does not read this property; it relies on the
        /// result of ToXml instead.
        /// </summary>
        public virtual bool Changed
        {
            get
            {
                return m_Name_changed ||Task.ListChanged(this.Tasks) ||ResearchTask.ListChanged(this.ResearchTasks); ;
            }
        }

        public virtual Process GetReference()
        {
            return new Process { ID = this.ID, isReference = true };
        }

        /// <summary>
        /// Reports whether a list of processes needs saving: true when anything was added or
        /// removed, otherwise true as soon as one base item reports Changed. Example: with no adds
        /// or removes and the second of three items renamed, it returns true after checking two
        /// items.
        /// </summary>
        public static bool ListChanged(SList<Process> list)
        {
            if (list.Changed())
            {
                return true;
            }

            // Only the base items are checked. Added items need no check, because any added item
            // already made list.Changed() true.
            foreach (Process item in list.GetItems())
            {
                if (item.Changed)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Serialises item with ToXml inside a Create element, sends it, and copies the server's
        /// reply back into the same object. Afterwards the caller holds whatever ID and lists the
        /// server returned, with the name flag cleared.
        /// </summary>
        public static void CreateItem(Process item)
        {
            TextWriter stringWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");
            ProcessConverter.ToXml(item, xmlWriter);
            xmlWriter.WriteEndElement();

            // The request is the complete StringWriter text, XML declaration included. The reply's
            // ReturnStr must be well-formed XML or LoadXml throws.
            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
            XmlDocument doc = new XmlDocument();
            // A null resolver stops LoadXml from fetching any external DTD or entity the reply
            // refers to.
            doc.XmlResolver = null;
            doc.LoadXml(response.ReturnStr);
            // The reply root is expected to wrap the process node as its first child. If that
            // child is missing, FirstChild is null and FromXml returns null, leaving item as it
            // was.
            ProcessConverter.FromXml(item, doc.DocumentElement.FirstChild);
        }

        /// <summary>
        /// Sends changes of an existing process, and talks to the server only if ToXml reports that
        /// something changed. Example: after loading a process and changing nothing that ToXml
        /// checks, ToXml returns false and no request is sent.
        /// </summary>
        public static void UpdateItem(Process item)
        {
            TextWriter stringWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");
            // A reference process or a null item counts as changed here, because ToXml returns
            // true for both.
            if (ProcessConverter.ToXml(item, xmlWriter))
            {
                xmlWriter.WriteEndElement();
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
                ProcessConverter.FromXml(item, doc.DocumentElement.FirstChild);
            }
        }

        /// <summary>
        /// Asks for deletion with the process identified only by its ID inside a ProcessReference
        /// element; name and child lists are not sent.
        /// </summary>
        public static void DeleteItem(Process item)
        {
            TextWriter stringWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");
            ProcessConverter.ToReferenceXml(item, xmlWriter);
            xmlWriter.WriteEndElement();
            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            // The reply is parsed but not copied into item, so item keeps its ID and state.
            // LoadXml still throws if the reply is not well-formed.
            doc.LoadXml(response.ReturnStr);
        }

        /// <summary>
        /// Converts between Process objects and their XML elements. Being nested, it can set the
        /// protected ID and the name flag directly.
        /// </summary>
        public class ProcessConverter
        {
            /// <summary>
            /// Writes a ProcessReference element holding an ID element. A null process writes
            /// nothing, leaving the caller's surrounding element empty. The method always returns
            /// true, and ToXml passes that on as a change for references.
            /// </summary>
            public static bool ToReferenceXml(Process u, XmlWriter x)
            {
                if (u == null)
                {
                    return true;
                }
                x.WriteStartElement("ProcessReference");
                x.WriteStartElement("ID"); x.WriteValue(u.ID); x.WriteEndElement();
                x.WriteEndElement();
                return true;
            }
			
            /// <summary>
            /// Writes a Process element and returns whether it carries any change. ID is always
            /// written, the name only when its flag is set. Inside Tasks and ResearchTasks it
            /// writes removed entries as references, base entries only if they report Changed, and
            /// added entries in full. A null process writes nothing and returns true.
            /// </summary>
            public static bool ToXml(Process u, XmlWriter x, string omitAttribute = null)
            {
                if (u == null)
                {
                    return true;
                }
                // A reference writes only its ID and returns true, so UpdateItem always sends it.
                if (u.isReference)
                {
                    return ProcessConverter.ToReferenceXml(u, x);
                }

                // Becomes true through any written name, removed, changed or added entry; the ID
                // and wrapper elements alone leave it false.
                bool changed = false;

                x.WriteStartElement("Process");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();

                // Reads the flag field rather than Changed, so child-list changes alone never
                // cause the name to be written.
                if (u.m_Name_changed)
                {
                    changed = true;
                    x.WriteStartElement("Name");
                    x.WriteValue(u.Name);
                    x.WriteEndElement();
                }

                // The Tasks wrapper is written even when all three sublists are empty, giving an
                // empty Tasks element.
                x.WriteStartElement("Tasks");
                List<Task> t1;
                // Removed tasks are written through TaskConverter.ToReferenceXml, not in full.
                if ((t1 = u.Tasks.GetRemovedItems()).Count() > 0)
                {
                    x.WriteStartElement("Removed");
                    foreach (var item in t1)
                    {
                        changed = true;
                        Task.TaskConverter.ToReferenceXml(item, x);
                    }
                    x.WriteEndElement();
                }
                List<Task> t2;
                // Items is opened whenever the base list is non-empty, but only tasks reporting
                // Changed go inside it. Unchanged tasks therefore give an empty Items element and
                // leave changed false. Example: three tasks with one edited writes one task inside
                // Items.
                if ((t2 = u.Tasks.GetItems()).Count() > 0)
                {
                    x.WriteStartElement("Items");
                    foreach (var item in t2)
                    {
                        if (item.Changed)
                        {
                            changed = true;
                            Task.TaskConverter.ToXml(item, x, "Process");
                        }
                    }
                    x.WriteEndElement();
                }
				List<Task> t3;
                // Added tasks are always written in full and always set changed, whatever their
                // own Changed value.
                if ((t3 = u.Tasks.GetAddedItems()).Count() > 0)
                {
                    x.WriteStartElement("Added");
                    foreach (var item in t3)
                    {
                        changed = true;
                        Task.TaskConverter.ToXml(item, x, "Process");
                    }
                    x.WriteEndElement();
                }
                x.WriteEndElement();

                // Research tasks use the same Removed, Items, Added layout and rules as the tasks
                // above.
                x.WriteStartElement("ResearchTasks");
                List<ResearchTask> t4;
                if ((t4 = u.ResearchTasks.GetRemovedItems()).Count() > 0)
                {
                    x.WriteStartElement("Removed");
                    foreach (var item in t4)
                    {
                        changed = true;
                        ResearchTask.ResearchTaskConverter.ToReferenceXml(item, x);
                    }
                    x.WriteEndElement();
                }
                List<ResearchTask> t5;
                if ((t5 = u.ResearchTasks.GetItems()).Count() > 0)
                {
                    x.WriteStartElement("Items");
                    foreach (var item in t5)
                    {
                        if (item.Changed)
                        {
                            changed = true;
                            ResearchTask.ResearchTaskConverter.ToXml(item, x, "Process");
                        }
                    }
                    x.WriteEndElement();
                }
				List<ResearchTask> t6;
                if ((t6 = u.ResearchTasks.GetAddedItems()).Count() > 0)
                {
                    x.WriteStartElement("Added");
                    foreach (var item in t6)
                    {
                        changed = true;
                        ResearchTask.ResearchTaskConverter.ToXml(item, x, "Process");
                    }
                    x.WriteEndElement();
                }
                x.WriteEndElement();
                // Closes the Process element opened at the start, after ResearchTasks was closed
                // on the line above.
                x.WriteEndElement();

                // False means only the ID and change-free wrappers were written; UpdateItem uses
                // this to skip the request.
                return changed;
            }

            /// <summary>
            /// Builds a new Process from a Process or ProcessReference node. A null node gives
            /// null.
            /// </summary>
            public static Process FromXml(XmlNode x)
            {
                if (x == null)
                {
                    return null;
                }
                if (x.Name.Equals("Process"))
                {
                    Process u = new Process();
                    // ID and Name children are required here. A missing one makes the indexer
                    // return null and the InnerText read throw, and an ID that is not an integer
                    // makes int.Parse throw.
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.m_Name = x["Name"].InnerText;
                    // Loaded values start unflagged, so ToXml does not write the name back until
                    // it is set again.
                    u.m_Name_changed = false;
                    if (x["Tasks"] != null)
                    {
                        List<Task> tmpList = new List<Task>();
                        // Every child node is handed to the task converter, so the Tasks element
                        // is expected to hold only task nodes.
                        foreach (XmlNode child in x["Tasks"].ChildNodes)
                        {
							Task item=Task.TaskConverter.FromXml(child);
							// Each task is pointed back at the new process with SetProcess before
							// it is stored.
							item.SetProcess(u, false);
                            tmpList.Add(item);
                        }
                        // Passing the tasks to the SList constructor puts them in its base list,
                        // so the loaded list starts with nothing added or removed and Changed()
                        // false.
                        u.Tasks = new SList<Task>(tmpList);
                    }

                    if (x["ResearchTasks"] != null)
                    {
                        List<ResearchTask> tmpList = new List<ResearchTask>();
                        foreach (XmlNode child in x["ResearchTasks"].ChildNodes)
                        {
							ResearchTask item=ResearchTask.ResearchTaskConverter.FromXml(child);
							item.SetProcess(u, false);
                            tmpList.Add(item);
                        }
                        u.ResearchTasks = new SList<ResearchTask>(tmpList);
                    }

                    u.isReference = false;
                    return u;
                }
                else if (x.Name.Equals("ProcessReference"))
                {
                    // A reference carries only its ID: the name stays null and both lists stay
                    // empty.
                    return new Process { ID = int.Parse(x["ID"].InnerText), isReference = true };
                }

                // Any element name other than Process or ProcessReference is rejected.
                throw new System.Exception("XML Error");
            }

            /// <summary>
            /// Loads a node into an existing process, so callers holding u see the result;
            /// CreateItem and UpdateItem use it to take in the server's reply. Returns u, or null
            /// when the node is null.
            /// </summary>
            public static Process FromXml(Process u, XmlNode x)
            {
                if (x == null)
                {
                    return null;
                }

                // Without a target object it falls back to building a new instance.
                if (u == null)
                {
                    return FromXml(x);
                }

                if (x.Name.Equals("Process"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.m_Name = x["Name"].InnerText;
                    u.m_Name_changed = false;
                    // A missing Tasks element keeps u's current SList, including any adds and
                    // removes still pending in it. A present one replaces the list and drops them.
                    if (x["Tasks"] != null)
                    {
                        List<Task> tmpList = new List<Task>();
                        foreach (XmlNode child in x["Tasks"].ChildNodes)
                        {
							Task item=Task.TaskConverter.FromXml(child);
							item.SetProcess(u, false);
                            tmpList.Add(item);
                        }
                        u.Tasks = new SList<Task>(tmpList);
                    }

                    if (x["ResearchTasks"] != null)
                    {
                        List<ResearchTask> tmpList = new List<ResearchTask>();
                        foreach (XmlNode child in x["ResearchTasks"].ChildNodes)
                        {
							ResearchTask item=ResearchTask.ResearchTaskConverter.FromXml(child);
							item.SetProcess(u, false);
                            tmpList.Add(item);
                        }
                        u.ResearchTasks = new SList<ResearchTask>(tmpList);
                    }

                    u.isReference = false;
                    return u;
                }
                else if (x.Name.Equals("ProcessReference"))
                {
                    // Only the ID and reference flag change; the name, its flag and both lists
                    // keep their earlier values.
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }

                // Unknown elements throw with the node's text as the message, unlike the fixed
                // message of the other overload.
                throw new System.Exception(x.InnerText);
            }
        }

        /// <summary>
        /// Fetches processes from the server. Each field set to true adds an empty element of the
        /// same name to the request.
        /// </summary>
        public class ProcessQuery
        {
            /// <summary>
            /// All flags default to false, in which case the request carries none of these
            /// elements.
            /// </summary>
            public bool Process_Tasks;
            public bool Task_CreatedBy;
            public bool User_Company;
            public bool User_Networks;
            public bool Network_User;
            public bool Task_LastModifiedBy;
            public bool Task_AvailableStatus;
            public bool Task_Process;
            public bool Process_ResearchTasks;
            public bool ResearchTask_Process;
            public bool ResearchTask_LastModifiedUser;
            public bool ResearchTask_CreationUser;
            public bool Task_Events;
            public bool TaskFolderEvent_Task;
            public bool Task_Items;
            public bool TaskItem_Status;
            public bool Task_UserItems;
            public bool UserTaskItem_CreationUser;
            public bool UserTaskItem_LastModifiedUser;
            public bool UserTaskItem_Status;
            public bool TaskFolderEvent_CmtStat;
            public bool TaskFolderEvent_Status;
            public bool TaskFolderEvent_Folder;
            public bool Folder_Parent;
            public bool Folder_SubFolders;
            public bool Folder_Events;
            public bool TaskFolderEvent_Action;
            public bool Action_ActionItems;
            public bool ActionItem_Action;
            public bool AddDocCmt_Status;
            public bool AddDocCmt_Action;
            public bool AppendToResult_ResultSet;
            public bool AppendToResult_Action;
            public bool AssignToFolder_Folder;
            public bool AssignToFolder_Action;
            public bool AssignToTask_Task;
            public bool AssignToTask_InitialStatus;
            public bool AssignToTask_Groups;
            public bool ProjectGroup_Project;
            public bool Project_Owner;
            public bool Project_Groups;
            public bool AssignToTask_Action;
            public bool SendMail_MailTemplate;
            public bool SendMail_Action;
            public bool SendMailToUser_MailTemplate;
            public bool SendMailToUser_User;
            public bool SendMailToUser_Action;
            public bool SetAddField_Field;
            public bool SetAddField_Action;

            /// <summary>
            /// Fetches one process by ID. Example: with Process_Tasks and Task_CreatedBy true,
            /// Execute(5) sends a Get holding a ProcessReference with an empty Process_Tasks
            /// element, an empty Task_CreatedBy element, then an ID element containing 5.
            /// </summary>
            public Process Execute(int ID)
            {
                TextWriter stringWriter = new StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("ProcessReference");
                // The flag elements are written before the ID inside ProcessReference.
                WriteFollow(xmlWriter);
                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();

                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());

                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
                // The first child of the reply root is converted; it may be a full Process or a
                // ProcessReference, and a missing child gives null.
                return ProcessConverter.FromXml(doc.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Fetches every process the server returns for a Process request that carries the flag
            /// elements and no ID.
            /// </summary>
            public List<Process> Execute()
            {
                TextWriter stringWriter = new StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("Process");
                WriteFollow(xmlWriter);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
                List<Process> list = new List<Process>();

                // Each child of the reply root becomes one list entry, in order. An empty root
                // gives an empty list, and an element other than Process or ProcessReference makes
                // FromXml throw.
                foreach (XmlNode node in doc.DocumentElement.ChildNodes)
                {
                    list.Add(ProcessConverter.FromXml(node));
                }
                
                return list;
            }

            /// <summary>
            /// Writes one empty element per true flag, in the fixed order of the checks below
            /// rather than the order the fields were set.
            /// </summary>
            public void WriteFollow(XmlTextWriter xmlWriter)
            {
                if (this.Process_Tasks == true)
                {
                    xmlWriter.WriteStartElement("Process_Tasks");
                    xmlWriter.WriteEndElement();
                }
                if (this.Task_CreatedBy == true)
                {
                    xmlWriter.WriteStartElement("Task_CreatedBy");
                    xmlWriter.WriteEndElement();
                }
                if (this.User_Company == true)
                {
                    xmlWriter.WriteStartElement("User_Company");
                    xmlWriter.WriteEndElement();
                }
                if (this.User_Networks == true)
                {
                    xmlWriter.WriteStartElement("User_Networks");
                    xmlWriter.WriteEndElement();
                }
                if (this.Network_User == true)
                {
                    xmlWriter.WriteStartElement("Network_User");
                    xmlWriter.WriteEndElement();
                }
                if (this.Task_LastModifiedBy == true)
                {
                    xmlWriter.WriteStartElement("Task_LastModifiedBy");
                    xmlWriter.WriteEndElement();
                }
                if (this.Task_AvailableStatus == true)
                {
                    xmlWriter.WriteStartElement("Task_AvailableStatus");
                    xmlWriter.WriteEndElement();
                }
                if (this.Task_Process == true)
                {
                    xmlWriter.WriteStartElement("Task_Process");
                    xmlWriter.WriteEndElement();
                }
                if (this.Process_ResearchTasks == true)
                {
                    xmlWriter.WriteStartElement("Process_ResearchTasks");
                    xmlWriter.WriteEndElement();
                }
                if (this.ResearchTask_Process == true)
                {
                    xmlWriter.WriteStartElement("ResearchTask_Process");
                    xmlWriter.WriteEndElement();
                }
                if (this.ResearchTask_LastModifiedUser == true)
                {
                    xmlWriter.WriteStartElement("ResearchTask_LastModifiedUser");
                    xmlWriter.WriteEndElement();
                }
                if (this.ResearchTask_CreationUser == true)
                {
                    xmlWriter.WriteStartElement("ResearchTask_CreationUser");
                    xmlWriter.WriteEndElement();
                }
                if (this.Task_Events == true)
                {
                    xmlWriter.WriteStartElement("Task_Events");
                    xmlWriter.WriteEndElement();
                }
                if (this.TaskFolderEvent_Task == true)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Task");
                    xmlWriter.WriteEndElement();
                }
                if (this.Task_Items == true)
                {
                    xmlWriter.WriteStartElement("Task_Items");
                    xmlWriter.WriteEndElement();
                }
                if (this.TaskItem_Status == true)
                {
                    xmlWriter.WriteStartElement("TaskItem_Status");
                    xmlWriter.WriteEndElement();
                }
                if (this.Task_UserItems == true)
                {
                    xmlWriter.WriteStartElement("Task_UserItems");
                    xmlWriter.WriteEndElement();
                }
                if (this.UserTaskItem_CreationUser == true)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_CreationUser");
                    xmlWriter.WriteEndElement();
                }
                if (this.UserTaskItem_LastModifiedUser == true)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_LastModifiedUser");
                    xmlWriter.WriteEndElement();
                }
                if (this.UserTaskItem_Status == true)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_Status");
                    xmlWriter.WriteEndElement();
                }
                if (this.TaskFolderEvent_CmtStat == true)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_CmtStat");
                    xmlWriter.WriteEndElement();
                }
                if (this.TaskFolderEvent_Status == true)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Status");
                    xmlWriter.WriteEndElement();
                }
                if (this.TaskFolderEvent_Folder == true)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Folder");
                    xmlWriter.WriteEndElement();
                }
                if (this.Folder_Parent == true)
                {
                    xmlWriter.WriteStartElement("Folder_Parent");
                    xmlWriter.WriteEndElement();
                }
                if (this.Folder_SubFolders == true)
                {
                    xmlWriter.WriteStartElement("Folder_SubFolders");
                    xmlWriter.WriteEndElement();
                }
                if (this.Folder_Events == true)
                {
                    xmlWriter.WriteStartElement("Folder_Events");
                    xmlWriter.WriteEndElement();
                }
                if (this.TaskFolderEvent_Action == true)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Action");
                    xmlWriter.WriteEndElement();
                }
                if (this.Action_ActionItems == true)
                {
                    xmlWriter.WriteStartElement("Action_ActionItems");
                    xmlWriter.WriteEndElement();
                }
                if (this.ActionItem_Action == true)
                {
                    xmlWriter.WriteStartElement("ActionItem_Action");
                    xmlWriter.WriteEndElement();
                }
                if (this.AddDocCmt_Status == true)
                {
                    xmlWriter.WriteStartElement("AddDocCmt_Status");
                    xmlWriter.WriteEndElement();
                }
                if (this.AddDocCmt_Action == true)
                {
                    xmlWriter.WriteStartElement("AddDocCmt_Action");
                    xmlWriter.WriteEndElement();
                }
                if (this.AppendToResult_ResultSet == true)
                {
                    xmlWriter.WriteStartElement("AppendToResult_ResultSet");
                    xmlWriter.WriteEndElement();
                }
                if (this.AppendToResult_Action == true)
                {
                    xmlWriter.WriteStartElement("AppendToResult_Action");
                    xmlWriter.WriteEndElement();
                }
                if (this.AssignToFolder_Folder == true)
                {
                    xmlWriter.WriteStartElement("AssignToFolder_Folder");
                    xmlWriter.WriteEndElement();
                }
                if (this.AssignToFolder_Action == true)
                {
                    xmlWriter.WriteStartElement("AssignToFolder_Action");
                    xmlWriter.WriteEndElement();
                }
                if (this.AssignToTask_Task == true)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Task");
                    xmlWriter.WriteEndElement();
                }
                if (this.AssignToTask_InitialStatus == true)
                {
                    xmlWriter.WriteStartElement("AssignToTask_InitialStatus");
                    xmlWriter.WriteEndElement();
                }
                if (this.AssignToTask_Groups == true)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Groups");
                    xmlWriter.WriteEndElement();
                }
                if (this.ProjectGroup_Project == true)
                {
                    xmlWriter.WriteStartElement("ProjectGroup_Project");
                    xmlWriter.WriteEndElement();
                }
                if (this.Project_Owner == true)
                {
                    xmlWriter.WriteStartElement("Project_Owner");
                    xmlWriter.WriteEndElement();
                }
                if (this.Project_Groups == true)
                {
                    xmlWriter.WriteStartElement("Project_Groups");
                    xmlWriter.WriteEndElement();
                }
                if (this.AssignToTask_Action == true)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Action");
                    xmlWriter.WriteEndElement();
                }
                if (this.SendMail_MailTemplate == true)
                {
                    xmlWriter.WriteStartElement("SendMail_MailTemplate");
                    xmlWriter.WriteEndElement();
                }
                if (this.SendMail_Action == true)
                {
                    xmlWriter.WriteStartElement("SendMail_Action");
                    xmlWriter.WriteEndElement();
                }
                if (this.SendMailToUser_MailTemplate == true)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_MailTemplate");
                    xmlWriter.WriteEndElement();
                }
                if (this.SendMailToUser_User == true)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_User");
                    xmlWriter.WriteEndElement();
                }
                if (this.SendMailToUser_Action == true)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_Action");
                    xmlWriter.WriteEndElement();
                }
                if (this.SetAddField_Field == true)
                {
                    xmlWriter.WriteStartElement("SetAddField_Field");
                    xmlWriter.WriteEndElement();
                }
                // This is the last check. A new flag needs both a field and its own block here,
                // since fields not checked in this method never reach the request.
                if (this.SetAddField_Action == true)
                {
                    xmlWriter.WriteStartElement("SetAddField_Action");
                    xmlWriter.WriteEndElement();
                }
            }
        }
    }
}
