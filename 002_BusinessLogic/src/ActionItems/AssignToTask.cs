#region Auto generated classes and interfaces
// ------------------------------------------------------------------------------------
// Part of Description ----------------------------------------------------------------
// A Task as Item is stored in the database, including an assigned action.
// Part of Behavior -------------------------------------------------------------------
// The Task could be a research task or an add doc task. If the task is included in the 
// task list, we need only to call AssingToTask with the proper data.
// ------------------------------------------------------------------------------------
#endregion

using System;

namespace BusinessLogic.ActionItems
{
    using System.Collections.Generic;
    using System.Xml;
    using VelneZa.MessageCompClient;

    /// <summary>
    /// Action item with four tracked values (Assign, Task, InitialStatus, StatusComment) plus a
    /// list of project groups. Every property setter records a change flag beside its field, and
    /// ToXml reads those flags to send only modified values to the message server. The nested Query
    /// class reads items from the server, and the Converter class turns items into XML and back.
    /// ID, isReference and the Action link come from ActionItem.
    /// </summary>
    public class AssignToTask : ActionItem
    {
        #region Properties

        /// <summary>
        /// Assign true or false
        /// </summary>
        protected bool  m_Assign;
        /// <summary>
        /// Set by the Assign setter and cleared by both FromXml overloads. ToXml writes the Assign
        /// element only while this flag is true.
        /// </summary>
        protected bool  m_Assign_changed = false;
        /// <summary>
        /// Any assignment counts as a change, even one that repeats the current value, because the
        /// setter does not compare old and new.
        /// </summary>
        public bool Assign
        {
            get
            { 
                return m_Assign; 
            }
            set
            { 
                m_Assign = value; 
                m_Assign_changed = true; 
            }
        }
        
        /// <summary>
        /// The associated task to assign or unassign to the user
        /// </summary>
        protected BusinessLogic.Tasks.Task  m_Task;
        /// <summary>
        /// Changes inside the Task object itself are not recorded here. ToXml checks Task.Changed
        /// on its own to catch those.
        /// </summary>
        protected bool  m_Task_changed = false;
        public BusinessLogic.Tasks.Task Task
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
        /// Lets a caller place a Task without marking it changed (changed: false), so a later ToXml
        /// leaves it out unless the Task object reports its own changes. The Task property setter
        /// always marks it changed.
        /// </summary>
        public void SetTask(BusinessLogic.Tasks.Task value, bool changed = true)
        {
            m_Task = value;
            m_Task_changed = changed;
        }
        
        /// <summary>
        /// Assigned as initial status to the task, if the task is assigned again. There has to be a TaskFolderStatusEvent  or CommentedTaskStatusEvent in the Overview, holding the status. For details see TaskItems.TaskStatus
        /// </summary>
        protected BusinessLogic.Tasks.TaskStatus  m_InitialStatus;
        /// <summary>
        /// Tracks replacement of the InitialStatus reference only. Edits inside the status object
        /// are found through InitialStatus.Changed in ToXml.
        /// </summary>
        protected bool  m_InitialStatus_changed = false;
        public BusinessLogic.Tasks.TaskStatus InitialStatus
        {
            get
            { 
                return m_InitialStatus; 
            }
            set
            { 
                m_InitialStatus = value; 
                m_InitialStatus_changed = true; 
            }
        }
        /// <summary>
        /// Same as SetTask: passing changed false stores the status without including it in the
        /// next update.
        /// </summary>
        public void SetInitialStatus(BusinessLogic.Tasks.TaskStatus value, bool changed = true)
        {
            m_InitialStatus = value;
            m_InitialStatus_changed = changed;
        }
        
        /// <summary>
        /// Initial status commetn
        /// </summary>
        protected string  m_StatusComment;
        /// <summary>
        /// The only way to set this without marking it changed is FromXml, which writes the field
        /// directly. There is no Set method with a changed argument.
        /// </summary>
        protected bool  m_StatusComment_changed = false;
        /// <summary>
        /// ToXml passes this value to XmlWriter.WriteValue when the flag is set, so setting it to
        /// null and then serializing goes through WriteValue with a null string.
        /// </summary>
        public string StatusComment
        {
            get
            { 
                return m_StatusComment; 
            }
            set
            { 
                m_StatusComment = value; 
                m_StatusComment_changed = true; 
            }
        }
        
        /// <summary>
        /// The groups, that the user has to be a member of, to get this assignement. Only applying groups are used or (if no groups are associated) the owning project
        /// </summary>
        public SList<BusinessLogic.Project.ProjectGroup>  Groups { get; protected set; }
        
        #endregion Properties
        #region Construction
        public AssignToTask()
        {
            // Groups starts as an empty list, so an item that FromXml builds from XML without a
            // Groups element still has a usable, empty list.
            Groups = new SList<BusinessLogic.Project.ProjectGroup>();
        }
        #endregion Construction
        #region Instance checking

        /// <summary>
        /// Check wether the datagraph (c) has been changed compared to the original
        /// </summary>
        public override bool Changed 
        {
            // True if anything in this item is dirty: the ActionItem part, any of the four change
            // flags, or the Groups list (membership or a changed group, as
            // ProjectGroup.ListChanged decides). A change made only inside the Task or
            // InitialStatus objects does not count here, although ToXml would still write them.
            get 
            {
                return 
                    base.Changed ||
                    m_Assign_changed || 
                    m_Task_changed || 
                    m_InitialStatus_changed || 
                    m_StatusComment_changed || 
                    BusinessLogic.Project.ProjectGroup.ListChanged(this.Groups);
            }
        }

        #endregion Instance checking

        public override ActionItem GetReference()
        {
            // Builds a new, ID-only instance. Because isReference is true, ToXml serializes it
            // through ToReferenceXml as an AssignToTaskReference element, and all other fields
            // stay at their defaults.
            AssignToTask retValue = new AssignToTask();
            retValue.ID = ID;
            retValue.isReference = true;
            return retValue;

        }

        /// <summary>
        /// Determines wether the item list (list) has been changed.
        /// </summary>
        public static bool ListChanged(SList<AssignToTask> list)
        {
            // Checks the list's own change state first (SList.Changed), then each item's Changed.
            // It stops at the first hit. For a list with no recorded list change whose items are
            // all unchanged, it returns false.
            if (list.Changed())
                return true;
            foreach (AssignToTask item in list.GetItems())
                if (item.Changed)
                    return true;
            return false;
        }

        /// <summary>
        /// Create a new item on the mc server
        /// </summary>
        public static void CreateItem(AssignToTask item)
        {
            // Sends the whole change set of the item inside a Create element and then loads the
            // server's answer back into the same instance.
            System.IO.TextWriter writer = new System.IO.StringWriter();
           System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(writer);
           xmlWriter.WriteStartDocument(); // need to be called to start the document
           xmlWriter.WriteStartElement("Create");
           AssignToTaskConverter.ToXml(item, xmlWriter);
           xmlWriter.WriteEndElement();
           // The request is the full XML text from the StringWriter, XML declaration included. The
           // reply XML is read from ReturnStr.
           MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT,writer.ToString());
           XmlDocument doc = new XmlDocument();
           // With no resolver, LoadXml does not fetch external DTDs or entities named in the
           // reply.
           doc.XmlResolver = null;
           doc.LoadXml(response.ReturnStr);
           // The first child of the reply's root element is merged into item through the updating
           // FromXml overload, which also clears its change flags. If the root has no child,
           // FromXml returns null and item stays as it was.
           AssignToTaskConverter.FromXml(item,doc.DocumentElement.FirstChild);
        }

        /// <summary>
        /// Update item on mc server
        /// </summary>
        public static void UpdateItem(AssignToTask item)
        {
            System.IO.TextWriter writer = new System.IO.StringWriter();
           System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(writer);
           xmlWriter.WriteStartDocument(); // need to be called to start the document
           xmlWriter.WriteStartElement("Update");
           // ToXml returns false when no tracked value, group or Action changed. In that case no
           // request is sent and item is left untouched, so its change flags stay as they were.
           if (AssignToTaskConverter.ToXml(item, xmlWriter))
           {
               xmlWriter.WriteEndElement();
               MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
               XmlDocument doc = new XmlDocument();
               doc.XmlResolver = null;
               doc.LoadXml(response.ReturnStr);
               // After a successful update, the server's copy overwrites the instance and resets
               // the Assign, Task, InitialStatus, StatusComment and Action flags.
               AssignToTaskConverter.FromXml(item, doc.DocumentElement.FirstChild);
            }           
        }

        /// <summary>
        /// Delete item on mc server
        /// </summary>
        public static void DeleteItem(AssignToTask item)
        {
            System.IO.TextWriter writer = new System.IO.StringWriter();
           System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(writer);
           xmlWriter.WriteStartDocument(); // need to be called to start the document
           xmlWriter.WriteStartElement("Delete");
           // Only the ID is sent, wrapped as an AssignToTaskReference, whatever other values the
           // item holds.
           AssignToTaskConverter.ToReferenceXml(item, xmlWriter);
           xmlWriter.WriteEndElement();
            MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            // The reply is parsed but nothing from it is applied to item. LoadXml still throws an
            // XmlException if ReturnStr is not well-formed XML.
            doc.LoadXml(response.ReturnStr);
        }

        /// <summary>
        /// Query to retrieve data from MC-server
        /// </summary>
        public class AssignToTaskQuery
        {
            #region Properties
            /// <summary>
            /// Each flag that is true makes WriteFollow add an empty element of the same name to
            /// the Get request. All flags default to false, so a new query asks for no follow
            /// elements.
            /// </summary>
            public bool AssignToTask_Task;
            public bool Task_CreatedBy;
            public bool User_Company;
            public bool User_Networks;
            public bool Network_User;
            public bool Task_LastModifiedBy;
            public bool Task_AvailableStatus;
            public bool Task_Process;
            public bool Process_Tasks;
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
            public bool Process_ResearchTasks;
            public bool ResearchTask_Process;
            public bool ResearchTask_LastModifiedUser;
            public bool ResearchTask_CreationUser;
            #endregion Properties

            /// <summary>
            /// Retrieve single entry from server based on ID
            /// </summary>
            public AssignToTask Execute(int ID)
            {
                // Builds a Get request for a single item addressed by its reference. For example,
                // ID 5 with only AssignToTask_Task set gives Get > AssignToTaskReference >
                // (AssignToTask_Task, ID 5).
                System.IO.TextWriter writer = new System.IO.StringWriter();
                System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(writer);
                xmlWriter.WriteStartDocument(); // need to be called to start the document
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("AssignToTaskReference");
                // The follow elements go before the ID element inside the reference element.
                this.WriteFollow(xmlWriter);
                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
                // Parses the first child of the reply root with the creating FromXml overload. If
                // that child is missing, the result is null. If it has an unexpected name, FromXml
                // throws.
                return AssignToTaskConverter.FromXml(doc.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Retrieve all available entries from server
            /// </summary>
            public List<AssignToTask> Execute()
            {
                 System.IO.TextWriter writer = new System.IO.StringWriter();
                System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(writer);
                xmlWriter.WriteStartDocument(); // need to be called to start the document
                xmlWriter.WriteStartElement("Get");
                // With no ID, the request names the plain AssignToTask element, so it carries only
                // the follow elements.
                xmlWriter.WriteStartElement("AssignToTask");
                this.WriteFollow(xmlWriter);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
                List<AssignToTask> retValue = new List<AssignToTask>();
                // Every child node of the reply root is converted, in document order. A child
                // whose name is neither AssignToTask nor AssignToTaskReference makes FromXml
                // throw, and that ends the whole call.
                foreach (XmlNode xmlItem in doc.DocumentElement.ChildNodes)
                        retValue.Add(AssignToTaskConverter.FromXml(xmlItem));
                return retValue;
            }
            #region Auxilliary class methodes
            public void WriteFollow(System.Xml.XmlTextWriter xmlWriter)
            {
                // Writes one empty element per true flag, always in the fixed order of these
                // checks, not the order the flags were set. For example, AssignToTask_Groups and
                // Project_Owner both true write AssignToTask_Groups and then Project_Owner.
                if (this.AssignToTask_Task)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Task");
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
                if (this.TaskFolderEvent_Task)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Task");
                    xmlWriter.WriteEndElement();
                }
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
            #endregion Auxilliary class methodes

        }


        /// <summary>
        /// Encapsulates methods for serialization and deserialization.
        /// </summary>
        public class AssignToTaskConverter
        {
            #region To XML
            /// <summary>
            /// Serialize to reference only
            /// </summary>
            public static bool ToReferenceXml(AssignToTask u, System.Xml.XmlWriter x)
            {
                // A null item writes nothing but still reports true.
                if (u == null)
                    return true;

                // For ID 42 the output is AssignToTaskReference containing ID with the value 42.
                x.WriteStartElement("AssignToTaskReference");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                x.WriteEndElement();
                return true;
            }

            /// <summary>
            /// Serializes the current instance using an XmlWriter. The boolean result shows, wehther the node is empty (false), or not (true)
            /// </summary>
            public static bool ToXml(AssignToTask u, System.Xml.XmlWriter x, string omitAttribute = null)
            {
                // Null writes nothing and returns true, the same as ToReferenceXml.
                if (u == null)
                    return true;
                // Reference instances, such as those from GetReference or from an
                // AssignToTaskReference element, are written as their ID only, and the result is
                // always true.
                if (u.isReference)
                    return ToReferenceXml(u, x);
                // Stays false unless some value, group or the Action is actually written. The ID
                // and the Groups wrapper alone do not make the result true.
                bool retValue = false;
                x.WriteStartElement("AssignToTask");
              x.WriteStartElement("ID");
              x.WriteValue(u.ID);
              x.WriteEndElement();
              // The element is sent only when the setter ran, even if the value was set back to
              // the value it had before.
              if (u.m_Assign_changed)
              {
                    retValue = true;
                    x.WriteStartElement("Assign");
                    // The flag is written as the text 1 or 0, the form FromXml passes to
                    // Helper.ParseBool.
                    if(u.Assign)
                        x.WriteValue("1");
                    else
                        x.WriteValue("0");
                  x.WriteEndElement();
              }
              // The element is written when the reference was replaced or when the current Task
              // reports its own changes. A null Task with the flag set still reaches
              // TaskConverter.ToXml with null.
              if(u.m_Task_changed || (u.Task != null &&  u.Task.Changed))
              {
                // omitAttribute lets a caller leave out one linked element (Task, InitialStatus or
                // Action) even when it changed. Any other value, including null, omits nothing.
                if (omitAttribute != "Task")
                {
                    retValue = true;
                    x.WriteStartElement("Task");
                    BusinessLogic.Tasks.Task.TaskConverter.ToXml(u.Task, x);
                    x.WriteEndElement();
                }
              }
              // Same rule as Task: the element is written on replacement or on internal changes of
              // the status, unless omitAttribute is InitialStatus.
              if(u.m_InitialStatus_changed || (u.InitialStatus != null &&  u.InitialStatus.Changed))
              {
                if (omitAttribute != "InitialStatus")
                {
                    retValue = true;
                    x.WriteStartElement("InitialStatus");
                    BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.ToXml(u.InitialStatus, x);
                    x.WriteEndElement();
                }
              }
              // This value has no omitAttribute check, so it is written whenever its flag is set.
              if (u.m_StatusComment_changed)
              {
                    retValue = true;
                    x.WriteStartElement("StatusComment");
                    x.WriteValue(u.StatusComment);
                  x.WriteEndElement();
              }
                    // The Groups wrapper is written every time, even when it ends up empty. It has
                    // up to three sections, Removed, Items and Added, each written only when its
                    // list is not empty.
                    x.WriteStartElement("Groups");
                    // Removed groups are sent as references (ID only), so the server gets the
                    // identities to drop.
                    List<BusinessLogic.Project.ProjectGroup> removedItems = u.Groups.GetRemovedItems();
                    if (removedItems.Count > 0)
                    {
                        x.WriteStartElement("Removed");
                        foreach (BusinessLogic.Project.ProjectGroup item in removedItems)
                        {
                            retValue = true;
                            // retValue is set inside the loop, so it depends on at least one
                            // removed group existing, not on the section alone.
                            BusinessLogic.Project.ProjectGroup.ProjectGroupConverter.ToReferenceXml(item, x);
                        }
                        x.WriteEndElement();
                    }

                    // When GetItems returns groups but none of them changed, an empty Items
                    // element is still written and retValue is unchanged.
                    List<BusinessLogic.Project.ProjectGroup> items = u.Groups.GetItems();
                    if (items.Count >0)
                    {
                        x.WriteStartElement("Items");
                        foreach (BusinessLogic.Project.ProjectGroup item in items)
                        {
                            // Only groups whose Changed is true are serialized in full. Unchanged
                            // groups are skipped.
                            if (item.Changed)
                            {
                                retValue = true;
                                BusinessLogic.Project.ProjectGroup.ProjectGroupConverter.ToXml(item, x);
                            }
                        }
                        x.WriteEndElement();
                    }

                    // Added groups are serialized in full with ProjectGroupConverter.ToXml.
                    List<BusinessLogic.Project.ProjectGroup> addedItems = u.Groups.GetAddedItems();
                    if (addedItems.Count > 0)
                    {
                        x.WriteStartElement("Added");
                        foreach (BusinessLogic.Project.ProjectGroup item in addedItems)
                        {
                            retValue = true;
                            // Each added group makes the result true. For example, one added group
                            // and nothing else changed gives an update with just ID and Groups >
                            // Added.
                            BusinessLogic.Project.ProjectGroup.ProjectGroupConverter.ToXml(item, x);
                        }
                        x.WriteEndElement();
                    }
                    x.WriteEndElement();
              // The Action link from ActionItem follows the same rule as Task: it is written on
              // replacement or internal change, unless omitAttribute is Action.
              if(u.m_Action_changed || (u.Action != null &&  u.Action.Changed))
              {
                if (omitAttribute != "Action")
                {
                    retValue = true;
                    x.WriteStartElement("Action");
                    BusinessLogic.ActionItems.Action.ActionConverter.ToXml(u.Action, x);
                    x.WriteEndElement();
                }
              }
              x.WriteEndElement();
                // The caller (UpdateItem) uses false to skip sending a request whose only content
                // would be the ID and an empty Groups element.
                return retValue;
            }

            #endregion
            #region From XML
            /// <summary>
            /// Deserialization : uses the XML to return an instance (inverse from ToXML()).
            /// </summary>
            public static AssignToTask FromXml(System.Xml.XmlNode x)
           {    
                // A null node yields null rather than an exception.
                if (x == null)
                    return null;

                // The full form expects ID, Assign, Task, InitialStatus, StatusComment and Action
                // child elements. Groups is the only one whose absence is checked.
                if (x.Name.Equals("AssignToTask"))
                {
                    AssignToTask retValue = new AssignToTask();
                   // Int32.Parse throws if the ID text is not a whole number in range.
                   retValue.ID = Int32.Parse(x["ID"].InnerText);
                     // Fields are assigned directly instead of through the setters, so the new
                     // instance starts with all change flags false.
                     retValue.m_Assign = Helper.ParseBool(x["Assign"].InnerText);
                     retValue.m_Assign_changed = false;
                     // The Task element wraps the serialized Task. Its first child, a full Task or
                     // a reference, is handed to TaskConverter.
                     retValue.m_Task = BusinessLogic.Tasks.Task.TaskConverter.FromXml(x["Task"].FirstChild);
                     retValue.m_Task_changed = false;
                     retValue.m_InitialStatus = BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.FromXml(x["InitialStatus"].FirstChild);
                     retValue.m_InitialStatus_changed = false;
                     // The empty string from an element with no content becomes an empty
                     // StatusComment, not null.
                     retValue.m_StatusComment = x["StatusComment"].InnerText ;
                     retValue.m_StatusComment_changed = false;
                     // Each child of Groups is parsed as one ProjectGroup. The new SList replaces
                     // the empty list from the constructor. Without a Groups element, that empty
                     // list stays.
                     if (x["Groups"] != null)
                     {
                         List<BusinessLogic.Project.ProjectGroup> Items = new List<BusinessLogic.Project.ProjectGroup>();
                         foreach (XmlNode node in x["Groups"].ChildNodes)
                         {
                             Items.Add(BusinessLogic.Project.ProjectGroup.ProjectGroupConverter.FromXml(node));
                         }
                         retValue.Groups = new SList<BusinessLogic.Project.ProjectGroup>(Items);
                     }
                    // Action is filled the same way as Task, from the first child of the Action
                    // element.
                    retValue.m_Action = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(x["Action"].FirstChild);
                    retValue.m_Action_changed = false;
                   retValue.isReference = false;
                  return retValue;
               }
               // The reference form carries only the ID. Every other field keeps its constructor
               // default, and Groups is empty.
               if (x.Name.Equals("AssignToTaskReference"))
               {
                   AssignToTask retValue = new AssignToTask();
                   retValue.ID = Int32.Parse(x["ID"].InnerText);
                   retValue.isReference = true;
                   return retValue;
               }
                else
                    throw new System.Exception("XML Error");
           }


           /// <summary>
           /// Deserialization : Use information in XmlNode to update instance (inverse from ToXML()).
           /// </summary>
           public static AssignToTask FromXml(AssignToTask u, System.Xml.XmlNode x)
           {
                // A null node returns null and leaves u untouched, so callers such as CreateItem
                // keep their instance unchanged.
                if (x == null)
                    return null;
                // Without an instance to update, this falls back to the creating overload and
                // returns a new object.
                if (u == null)
                        return FromXml(x);

                // Overwrites u in place and clears its change flags, so pending local edits to
                // these values are discarded.
                if (x.Name.Equals("AssignToTask"))
                {
                   u.ID = Int32.Parse(x["ID"].InnerText);
                     u.m_Assign = Helper.ParseBool(x["Assign"].InnerText);
                     u.m_Assign_changed = false;
                     // The existing Task object is passed to the Task converter to be updated. Its
                     // result is stored, so whatever that converter returns replaces m_Task.
                     u.m_Task = BusinessLogic.Tasks.Task.TaskConverter.FromXml(u.m_Task, x["Task"].FirstChild);
                     u.m_Task_changed = false;
                     u.m_InitialStatus = BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.FromXml(u.m_InitialStatus, x["InitialStatus"].FirstChild);
                     u.m_InitialStatus_changed = false;
                     u.m_StatusComment = x["StatusComment"].InnerText ;
                     u.m_StatusComment_changed = false;
                     // Unlike Task and InitialStatus, the groups are not merged: a new SList from
                     // the parsed groups replaces u.Groups whenever a Groups element is present.
                     if (x["Groups"] != null)
                     {
                         List<BusinessLogic.Project.ProjectGroup> Items = new List<BusinessLogic.Project.ProjectGroup>();
                         foreach (XmlNode node in x["Groups"].ChildNodes)
                         {
                             Items.Add(BusinessLogic.Project.ProjectGroup.ProjectGroupConverter.FromXml(node));
                         }
                         u.Groups = new SList<BusinessLogic.Project.ProjectGroup>(Items);
                     }
                    // The existing Action is handed over for updating, the same as Task, and its
                    // flag is cleared.
                    u.m_Action = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(u.m_Action, x["Action"].FirstChild);
                    u.m_Action_changed = false;
                    u.isReference = false;
                   return u;
               }
               else if (x.Name.Equals("AssignToTaskReference"))
               {
                   // Only the ID and the reference mark change. All other values and flags in u
                   // stay as they were.
                   u.ID = Int32.Parse(x["ID"].InnerText);
                   u.isReference = true;
                   return u;
               }
               else
                   throw new Exception(x.InnerText);
          }

            #endregion
        }
    }
}
