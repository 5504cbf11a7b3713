/*
 * Keeps one task-folder event on the client: an ID plus links to a Task, a DocCommentStatus, a
 * TaskStatus, a Folder and an Action, each with its own change flag. Property setters raise the
 * flags, and the Set* methods let the caller choose the flag. The nested converter turns only
 * flagged or internally changed links into XML, and clears every flag when it reads XML back.
 * CreateItem, UpdateItem and DeleteItem wrap that XML in a Create, Update or Delete root and send
 * it through SimpleInterface.GetMessageCompObject().ExecuteProcess. The server's reply is then
 * parsed back into the same instance. The nested query class builds Get requests in the same way
 * and turns each reply into new instances.
 */
namespace BusinessLogic.Tasks
{
    using System;
    using System.Collections.Generic;
    using System.Xml;
    using System.Xml.Serialization;
    using System.IO;
    using BusinessLogic;
    using VelneZa;
    
    
    /// <summary>
    /// Each of the five linked objects is stored next to a bool flag, and the flag is the only
    /// record that the link was reassigned. The nested converter can read and write these protected
    /// members directly because nested types can reach every member of their containing type.
    /// </summary>
    public class TaskFolderEvent
    {
        
        /// <summary>
        /// The flag below records only that this reference was reassigned. ToXml also checks the
        /// task's own Changed, so edits made inside the task are still sent while this flag is
        /// false.
        /// </summary>
        protected Task m_Task;
        
        protected bool m_Task_changed = false;
        
        protected BusinessLogic.Project.DocCommentStatus m_CmtStat;
        
        protected bool m_CmtStat_changed = false;
        
        protected TaskStatus m_Status;
        
        protected bool m_Status_changed = false;
        
        protected Folder m_Folder;
        
        protected bool m_Folder_changed = false;
        
        protected BusinessLogic.ActionItems.Action m_Action;
        
        protected bool m_Action_changed = false;
        
        /// <summary>
        /// Only this class and the converter set the ID. A newly constructed instance has 0 until a
        /// Create reply or a parsed element fills it in.
        /// </summary>
        public int ID { get; protected set; }
        
        /// <summary>
        /// When true, ToXml writes just the ID inside a TaskFolderEventReference element, and every
        /// other field is ignored.
        /// </summary>
        public bool isReference { get; set; }
        
        public Task Task
        {
            get
            {
                return m_Task;
            }
            set
            {
                m_Task = value;
                m_Task_changed = true;
            }
        }
        
        /// <summary>
        /// With changed set to false this assigns the task without marking it dirty, so UpdateItem
        /// will not send the assignment unless the task itself reports Changed. Called with one
        /// argument it behaves like the Task setter.
        /// </summary>
        public void SetTask(Task value, bool changed = true)
        {
            m_Task = value;
            m_Task_changed = changed;
        }
        
        public BusinessLogic.Project.DocCommentStatus CmtStat
        {
            get
            {
                return m_CmtStat;
            }
            set
            {
                m_CmtStat = value;
                m_CmtStat_changed = true;
            }
        }
        
        /// <summary>
        /// Same pattern as SetTask: passing changed as false stores the value while leaving it out
        /// of the next ToXml, unless the status object reports its own change.
        /// </summary>
        public void SetCmtStat(BusinessLogic.Project.DocCommentStatus value, bool changed = true)
        {
            m_CmtStat = value;
            m_CmtStat_changed = changed;
        }
        
        public TaskStatus Status
        {
            get
            {
                return m_Status;
            }
            set
            {
                m_Status = value;
                m_Status_changed = true;
            }
        }
        
        public void SetStatus(TaskStatus value, bool changed = true)
        {
            m_Status = value;
            m_Status_changed = changed;
        }
        
        public Folder Folder
        {
            get
            {
                return m_Folder;
            }
            set
            {
                m_Folder = value;
                m_Folder_changed = true;
            }
        }
        
        /// <summary>
        /// Passing changed as true on an unchanged value still forces the Folder element into the
        /// next update, because ToXml tests only the flag, not whether the value differs.
        /// </summary>
        public void SetFolder(Folder value, bool changed = true)
        {
            m_Folder = value;
            m_Folder_changed = changed;
        }
        
        public BusinessLogic.ActionItems.Action Action
        {
            get
            {
                return m_Action;
            }
            set
            {
                m_Action = value;
                m_Action_changed = true;
            }
        }
        
        public void SetAction(BusinessLogic.ActionItems.Action value, bool changed = true)
        {
            m_Action = value;
            m_Action_changed = changed;
        }
        
        public TaskFolderEvent()
        {
        }
        
        /// <summary>
        /// Reads only this object's five flags, not the Changed of the linked objects. An event
        /// whose task was edited internally can report false here even though ToXml would still
        /// write the Task element. The property is virtual, so subclasses can widen the test.
        /// </summary>
        public virtual bool Changed
        {
            get
            {
                return ( ( ( ( this.m_Task_changed || this.m_CmtStat_changed ) 
                            || this.m_Status_changed ) 
                            || this.m_Folder_changed ) 
                            || this.m_Action_changed );
            }
        }
        
        public virtual TaskFolderEvent GetReference()
        {
            return new TaskFolderEvent() {
                    ID = this.ID,
                    isReference = true};
        }
        
        /// <summary>
        /// First asks the list's own Changed(), then walks the items and stops at the first one
        /// whose Changed is true. A list that reports no change of its own and has no changed
        /// items, including an empty one, gives false.
        /// </summary>
        public static bool ListChanged(SList<TaskFolderEvent> list)
        {
            if (list.Changed())
            {
                return true;
            }
            foreach (var c in list.GetItems())
            {
                if (c.Changed)
                {
                    return true;
                }
            }
            return false;
        }
        
        /// <summary>
        /// Unlike UpdateItem, this ignores ToXml's return value. A Create is therefore always sent,
        /// and if no link is flagged it carries only the ID. The reply's first element under its
        /// root is parsed back into the same instance, which overwrites the ID and clears all
        /// change flags.
        /// </summary>
        public static void CreateItem(TaskFolderEvent item) {
            
            TextWriter w = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(w);
            
            // The document starts with an XML declaration, and Create is the root element the
            // receiving side sees around the event.
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");
            // The item's isReference is honoured here, so creating from a reference instance sends
            // only its ID.
            TaskFolderEventConverter.ToXml(item, xmlWriter);
            xmlWriter.WriteEndElement();
            // The request text is the whole buffered document. response.ReturnStr must be
            // well-formed XML, or LoadXml throws an XmlException before the item is touched.
            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, w.ToString());
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(response.ReturnStr);            
            // If the reply root has no child, FromXml returns null and the item keeps its state. A
            // child with any other element name throws an Exception carrying that node's inner
            // text.
            TaskFolderEventConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
        }
        
        /// <summary>
        /// ToXml returns true only when at least one link element was written, or when the item is
        /// a reference. If nothing changed, no request is sent and the half-written buffer is
        /// dropped. For example, after only Status is set, the Update element holds the ID and
        /// Status.
        /// </summary>
        public static void UpdateItem(TaskFolderEvent item) {
            
            TextWriter w = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(w);
            
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");
            if (TaskFolderEventConverter.ToXml(item, xmlWriter))
            {
                // This closes the Update root only on the path that sends it, because the other
                // path never reads the buffer.
                xmlWriter.WriteEndElement();
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, w.ToString());
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(response.ReturnStr);            
                // The reply overwrites the item in place and resets its flags, so an immediate
                // second UpdateItem sends nothing.
                TaskFolderEventConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
            }
        }
        
        /// <summary>
        /// Deleting always sends the short reference form with only the ID, whatever isReference
        /// and the flags say.
        /// </summary>
        public static void DeleteItem(TaskFolderEvent item) {
            
            TextWriter w = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(w);
            
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");
            TaskFolderEventConverter.ToReferenceXml(item, xmlWriter);
            xmlWriter.WriteEndElement();
            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, w.ToString());
            XmlDocument xmlDoc = new XmlDocument();
            // The reply is loaded only so that a malformed response raises an XmlException. The
            // item itself is not modified, so its ID and flags stay as they were.
            xmlDoc.LoadXml(response.ReturnStr);            
        }
        
        /// <summary>
        /// Static helpers that map between TaskFolderEvent and XML elements. The link elements are
        /// delegated to each linked type's own converter.
        /// </summary>
        public class TaskFolderEventConverter
        {
            
            /// <summary>
            /// A null event writes nothing and still returns true. Otherwise the output is a
            /// TaskFolderEventReference element wrapping a single ID element, for example ID 7
            /// gives one ID child whose text is 7.
            /// </summary>
            public static bool ToReferenceXml(TaskFolderEvent u, System.Xml.XmlWriter x)
            {
                if (u == null)
                {
                    return true;
                }
                x.WriteStartElement("TaskFolderEventReference");
                // ID
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                
                x.WriteEndElement();
                return true;
            }
            
            /// <summary>
            /// The return value reports whether any link element was written. The ID does not count
            /// toward it. omitAttribute names one link element to skip even if it changed, and a
            /// skipped link does not set the return value.
            /// </summary>
            public static bool ToXml(TaskFolderEvent u, System.Xml.XmlWriter x, string omitAttribute = null)
            {
                if (u == null)
                {
                    return true;
                }
                // Process references
                if (u.isReference)
                {
                    // References return true unconditionally, so UpdateItem still sends them.
                    return ToReferenceXml(u, x);
                }
                // ret stays false unless a link is written, which is how UpdateItem recognises an
                // event with nothing to send.
                bool ret = false;
                x.WriteStartElement("TaskFolderEvent");
                // ID
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                
                // Task
                if ((u.m_Task_changed || ((u.Task != null) 
                            && u.Task.Changed)))
                {
                    // A link is written when its flag is set or the linked task reports Changed. A
                    // flagged link that is now null is still written, and what appears inside the
                    // wrapper is left to the task's converter.
                    if ((omitAttribute != "Task"))
                    {
                        ret = true;
                        x.WriteStartElement("Task");
                        // The nested converter's output is wrapped in a Task element, so the
                        // reader finds the task as that wrapper's first child.
                        Tasks.Task.TaskConverter.ToXml(u.Task, x);
                        x.WriteEndElement();
                    }
                }
                
                // CmtStat
                if ((u.m_CmtStat_changed || ((u.CmtStat != null) 
                            && u.CmtStat.Changed)))
                {
                    // CmtStat follows the same rule: flagged or internally changed, and not the
                    // omitted name.
                    if ((omitAttribute != "CmtStat"))
                    {
                        ret = true;
                        x.WriteStartElement("CmtStat");
                        BusinessLogic.Project.DocCommentStatus.DocCommentStatusConverter.ToXml(u.CmtStat, x);
                        x.WriteEndElement();
                    }
                }
                
                // Status
                if ((u.m_Status_changed || ((u.Status != null) 
                            && u.Status.Changed)))
                {
                    if ((omitAttribute != "Status"))
                    {
                        ret = true;
                        x.WriteStartElement("Status");
                        Tasks.TaskStatus.TaskStatusConverter.ToXml(u.Status, x);
                        x.WriteEndElement();
                    }
                }
                
                // Folder
                if ((u.m_Folder_changed || ((u.Folder != null) 
                            && u.Folder.Changed)))
                {
                    // For example, a call with omitAttribute set to Folder leaves out the Folder
                    // element even when m_Folder_changed is true.
                    if ((omitAttribute != "Folder"))
                    {
                        ret = true;
                        x.WriteStartElement("Folder");
                        BusinessLogic.Folder.FolderConverter.ToXml(u.Folder, x);
                        x.WriteEndElement();
                    }
                }
                
                // Action
                if ((u.m_Action_changed || ((u.Action != null) 
                            && u.Action.Changed)))
                {
                    if ((omitAttribute != "Action"))
                    {
                        ret = true;
                        x.WriteStartElement("Action");
                        BusinessLogic.ActionItems.Action.ActionConverter.ToXml(u.Action, x);
                        x.WriteEndElement();
                    }
                }
                
                // This closes the TaskFolderEvent element that every non-reference, non-null call
                // writes, whether or not any link was included.
                x.WriteEndElement();
                return ret;
            }
            
            /// <summary>
            /// A TaskFolderEvent element must contain all five wrappers Task, CmtStat, Status,
            /// Folder and Action. A missing wrapper makes the indexer return null, and reading its
            /// FirstChild then throws. An empty wrapper passes null to the nested converter
            /// instead. int.Parse throws FormatException for a non-integer ID.
            /// </summary>
            public static TaskFolderEvent FromXml(System.Xml.XmlNode x)
            {
                // Handle null objects
                if (x == null)
                {
                    return null;
                }
                // Handle full element
                if (x.Name.Equals("TaskFolderEvent"))
                {
                    // Process full object
                    TaskFolderEvent u = new TaskFolderEvent();
                    u.ID = int.Parse(x["ID"].InnerText);
                    // This overload builds fresh linked objects through each converter's
                    // one-argument FromXml. Each flag is cleared right after its field is
                    // assigned, so the result reports Changed as false.
                    u.m_Task = Tasks.Task.TaskConverter.FromXml(x["Task"].FirstChild);
                    u.m_Task_changed = false;
                    u.m_CmtStat = BusinessLogic.Project.DocCommentStatus.DocCommentStatusConverter.FromXml(x["CmtStat"].FirstChild);
                    u.m_CmtStat_changed = false;
                    u.m_Status = Tasks.TaskStatus.TaskStatusConverter.FromXml(x["Status"].FirstChild);
                    u.m_Status_changed = false;
                    u.m_Folder = BusinessLogic.Folder.FolderConverter.FromXml(x["Folder"].FirstChild);
                    u.m_Folder_changed = false;
                    u.m_Action = global::BusinessLogic.ActionItems.Action.ActionConverter.FromXml(x["Action"].FirstChild);
                    u.m_Action_changed = false;
                    // A parsed full element is never a reference, even when read into an object
                    // that was created as one.
                    u.isReference = false;
                    return u;
                }
                // Handle reference element
                if (x.Name.Equals("TaskFolderEventReference"))
                {
                    // Reference elements yield an instance with only ID and isReference set. All
                    // links are null and all flags are false.
                    TaskFolderEvent u = new TaskFolderEvent();
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                // Any other element name ends parsing with a generic exception rather than a null
                // result.
                throw new Exception("XML Error");
            }
            
            /// <summary>
            /// Updates an existing instance in place, so other holders of that object see the new
            /// values. Each nested converter also receives the current linked object to refresh. A
            /// null node returns null and leaves u untouched, while a null u falls back to building
            /// a new instance.
            /// </summary>
            public static TaskFolderEvent FromXml(TaskFolderEvent u, System.Xml.XmlNode x) {
                // Handle null objects
                if (x == null)
                {
                    return null;
                }
                // Handle full objects with passed in object (object may be null)
                if (u == null)
                {
                    return FromXml(x);
                }
                // Handle full element
                if (x.Name.Equals("TaskFolderEvent"))
                {
                    // Process full object
                    u.ID = int.Parse(x["ID"].InnerText);
                    // Passing the current m_Task lets the task converter refresh that task rather
                    // than replace it, depending on what the reply contains.
                    u.m_Task = Tasks.Task.TaskConverter.FromXml(u.m_Task, x["Task"].FirstChild);
                    u.m_Task_changed = false;
                    u.m_CmtStat = BusinessLogic.Project.DocCommentStatus.DocCommentStatusConverter.FromXml(u.m_CmtStat, x["CmtStat"].FirstChild);
                    u.m_CmtStat_changed = false;
                    u.m_Status = Tasks.TaskStatus.TaskStatusConverter.FromXml(u.m_Status, x["Status"].FirstChild);
                    u.m_Status_changed = false;
                    u.m_Folder = BusinessLogic.Folder.FolderConverter.FromXml(u.m_Folder, x["Folder"].FirstChild);
                    u.m_Folder_changed = false;
                    u.m_Action = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(u.m_Action, x["Action"].FirstChild);
                    u.m_Action_changed = false;
                    // Reading a full element clears isReference, turning a reference instance into
                    // a fully loaded one.
                    u.isReference = false;
                    return u;
                }
                // Handle reference element
                if (x.Name.Equals("TaskFolderEventReference"))
                {
                    // For a reference element only the ID and isReference change. Links and flags
                    // loaded earlier stay as they were.
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                // Unlike the one-argument overload, the exception message here is the unexpected
                // node's inner text.
                throw new Exception(x.InnerText);
            }
        }
        
        /// <summary>
        /// Builds Get requests for task-folder events. Each public bool, all false by default, is
        /// written by WriteFollow as an empty element of the same name inside the request. What
        /// those elements cause in the reply is decided by the receiving side.
        /// </summary>
        public class TaskFolderEventQuery {
            
            /// <summary>
            /// Set any of these fields before calling Execute. They are read only while the request
            /// is being written.
            /// </summary>
            public bool TaskFolderEvent_Task = false;
            
            public bool Task_CreatedBy = false;
            
            public bool User_Company = false;
            
            public bool User_Networks = false;
            
            public bool Network_User = false;
            
            public bool Task_LastModifiedBy = false;
            
            public bool Task_AvailableStatus = false;
            
            public bool Task_Process = false;
            
            public bool Process_Tasks = false;
            
            public bool Task_Events = false;
            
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
            
            public bool Task_Items = false;
            
            public bool TaskItem_Status = false;
            
            public bool Task_UserItems = false;
            
            public bool UserTaskItem_CreationUser = false;
            
            public bool UserTaskItem_LastModifiedUser = false;
            
            public bool UserTaskItem_Status = false;
            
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
            /// Fetches one event by ID. The follow elements go inside the TaskFolderEventReference
            /// element, ahead of the ID element.
            /// </summary>
            public TaskFolderEvent Execute(int ID) {
                
                TextWriter w = new StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(w);
                
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("TaskFolderEventReference");
                // WriteFollow must run while the reference element is still open, so that the
                // follow elements become its children.
                WriteFollow(xmlWriter);
                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();
                // The three end calls close ID, TaskFolderEventReference and Get, in that order.
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, w.ToString());
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(response.ReturnStr);
                
                // A reply whose root has no child gives null. A reference child gives an instance
                // holding only the ID.
                return TaskFolderEventConverter.FromXml(xmlDoc.DocumentElement.FirstChild);
            }
            
            /// <summary>
            /// Sends a Get holding a TaskFolderEvent element that contains only the follow elements
            /// and no ID.
            /// </summary>
            public List<TaskFolderEvent> Execute() {
                
                TextWriter w = new StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(w);
                
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("TaskFolderEvent");
                WriteFollow(xmlWriter);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, w.ToString());
                
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(response.ReturnStr);
                List<TaskFolderEvent> ret = new List<TaskFolderEvent>();
                // Each child of the reply root becomes one instance, in document order. An empty
                // root yields an empty list.
                foreach (XmlNode xNode in xmlDoc.DocumentElement.ChildNodes)
                {
                    // Whitespace-only text between elements is not kept by LoadXml by default. Any
                    // other child that is not a TaskFolderEvent or reference element makes FromXml
                    // throw and aborts the whole list.
                    ret.Add(TaskFolderEventConverter.FromXml(xNode));
                }
                return ret;
            }
            
            /// <summary>
            /// Writes one empty element per true flag, in the order the fields are declared. For
            /// example, with only TaskFolderEvent_Task and Folder_Parent set, the output is those
            /// two elements and nothing else. With no flag set it writes nothing.
            /// </summary>
            public void WriteFollow(System.Xml.XmlTextWriter xmlWriter) {
                if (this.TaskFolderEvent_Task)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Task");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Task_CreatedBy)
                {
                    xmlWriter.WriteStartElement("Task_CreatedBy");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.User_Company)
                {
                    xmlWriter.WriteStartElement("User_Company");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.User_Networks)
                {
                    xmlWriter.WriteStartElement("User_Networks");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Network_User)
                {
                    xmlWriter.WriteStartElement("Network_User");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Task_LastModifiedBy)
                {
                    xmlWriter.WriteStartElement("Task_LastModifiedBy");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Task_AvailableStatus)
                {
                    xmlWriter.WriteStartElement("Task_AvailableStatus");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Task_Process)
                {
                    xmlWriter.WriteStartElement("Task_Process");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Process_Tasks)
                {
                    xmlWriter.WriteStartElement("Process_Tasks");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Task_Events)
                {
                    xmlWriter.WriteStartElement("Task_Events");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.TaskFolderEvent_CmtStat)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_CmtStat");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.TaskFolderEvent_Status)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Status");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.TaskFolderEvent_Folder)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Folder");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Folder_Parent)
                {
                    xmlWriter.WriteStartElement("Folder_Parent");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Folder_SubFolders)
                {
                    xmlWriter.WriteStartElement("Folder_SubFolders");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Folder_Events)
                {
                    xmlWriter.WriteStartElement("Folder_Events");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.TaskFolderEvent_Action)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Action");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Action_ActionItems)
                {
                    xmlWriter.WriteStartElement("Action_ActionItems");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.ActionItem_Action)
                {
                    xmlWriter.WriteStartElement("ActionItem_Action");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.AddDocCmt_Status)
                {
                    xmlWriter.WriteStartElement("AddDocCmt_Status");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.AddDocCmt_Action)
                {
                    xmlWriter.WriteStartElement("AddDocCmt_Action");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.AppendToResult_ResultSet)
                {
                    xmlWriter.WriteStartElement("AppendToResult_ResultSet");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.AppendToResult_Action)
                {
                    xmlWriter.WriteStartElement("AppendToResult_Action");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.AssignToFolder_Folder)
                {
                    xmlWriter.WriteStartElement("AssignToFolder_Folder");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.AssignToFolder_Action)
                {
                    xmlWriter.WriteStartElement("AssignToFolder_Action");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.AssignToTask_Task)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Task");
                    xmlWriter.WriteEndElement();
                }
                
                // Every remaining flag follows the same pattern: the element name matches the
                // field name exactly, so renaming a field without its string changes nothing in
                // the request.
                if (this.Task_Items)
                {
                    xmlWriter.WriteStartElement("Task_Items");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.TaskItem_Status)
                {
                    xmlWriter.WriteStartElement("TaskItem_Status");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Task_UserItems)
                {
                    xmlWriter.WriteStartElement("Task_UserItems");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.UserTaskItem_CreationUser)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_CreationUser");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.UserTaskItem_LastModifiedUser)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_LastModifiedUser");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.UserTaskItem_Status)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_Status");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.AssignToTask_InitialStatus)
                {
                    xmlWriter.WriteStartElement("AssignToTask_InitialStatus");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.AssignToTask_Groups)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Groups");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.ProjectGroup_Project)
                {
                    xmlWriter.WriteStartElement("ProjectGroup_Project");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Project_Owner)
                {
                    xmlWriter.WriteStartElement("Project_Owner");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.Project_Groups)
                {
                    xmlWriter.WriteStartElement("Project_Groups");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.AssignToTask_Action)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Action");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.SendMail_MailTemplate)
                {
                    xmlWriter.WriteStartElement("SendMail_MailTemplate");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.SendMail_Action)
                {
                    xmlWriter.WriteStartElement("SendMail_Action");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.SendMailToUser_MailTemplate)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_MailTemplate");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.SendMailToUser_User)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_User");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.SendMailToUser_Action)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_Action");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.SetAddField_Field)
                {
                    xmlWriter.WriteStartElement("SetAddField_Field");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.SetAddField_Action)
                {
                    xmlWriter.WriteStartElement("SetAddField_Action");
                    xmlWriter.WriteEndElement();
                }
                
                // The last four flags are written after all the others, so they appear at the end
                // of the follow elements.
                if (this.Process_ResearchTasks)
                {
                    xmlWriter.WriteStartElement("Process_ResearchTasks");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.ResearchTask_Process)
                {
                    xmlWriter.WriteStartElement("ResearchTask_Process");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.ResearchTask_LastModifiedUser)
                {
                    xmlWriter.WriteStartElement("ResearchTask_LastModifiedUser");
                    xmlWriter.WriteEndElement();
                }
                
                if (this.ResearchTask_CreationUser)
                {
                    xmlWriter.WriteStartElement("ResearchTask_CreationUser");
                    xmlWriter.WriteEndElement();
                }
            }
        }
    }
}
