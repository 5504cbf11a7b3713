/*
 * Stores an action item that holds a Folder, an Assign flag and one changed flag per field, and
 * exchanges it with a remote message component as XML. The Folder and Assign setters raise the
 * flags. AssignToFolderConverter.ToXml writes only flagged or changed fields, and FromXml builds
 * or refreshes an instance from a reply and clears the flags. CreateItem, UpdateItem and
 * DeleteItem wrap the converter output in a Create, Update or Delete root, send it with the same
 * command id the queries use, and merge the reply back into the item where one is read.
 * AssignToFolderQuery builds Get requests whose optional empty elements come from its boolean
 * fields.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;

namespace BusinessLogic.ActionItems
{
    public class AssignToFolder : ActionItem
    {
        /// <summary>
        /// The folder currently held. It is written by the Folder setter, by SetFolder, and by the
        /// converter's FromXml, which assigns the field directly without going through the setter.
        /// </summary>
        protected Folder m_Folder;
        /// <summary>
        /// Raised by the Folder setter and by SetFolder, and cleared only when FromXml loads the
        /// item or when SetFolder passes false. While it is true, ToXml sends the Folder element
        /// and Changed reports true.
        /// </summary>
        protected bool m_Folder_changed = false;
        protected bool m_Assign;
        /// <summary>
        /// Raised on every Assign assignment, even one that stores the value already held. Writing
        /// false over false therefore still marks the field, and ToXml will send it.
        /// </summary>
        protected bool m_Assign_changed = false;

        public Folder Folder
        {
            get { return m_Folder; }
            set { m_Folder = value; m_Folder_changed = true; }
        }

        /// <summary>
        /// Lets a caller store a folder without marking it. With changed set to false, a later
        /// ToXml skips the Folder element unless the folder object itself reports Changed. Passing
        /// false also clears a flag that an earlier setter raised.
        /// </summary>
        public void SetFolder(Folder value, bool changed = true)
        {
            m_Folder = value;
            m_Folder_changed = changed;
        }

        public bool Assign
        {
            get { return m_Assign; }
            set { m_Assign = value; m_Assign_changed = true; }
        }


        /// <summary>
        /// True when the base item, the folder flag or the assign flag is set. A change inside the
        /// held Folder object alone does not make this true, although ToXml would still send that
        /// folder.
        /// </summary>
        public override bool Changed
        {
            get
            {
                // if base is changed return true
                if (base.Changed)
                    return true;
                if (m_Folder_changed == true)
                    return true;
                if (m_Assign_changed == true)
                    return true;
                return false;
            }
        }

        /// <summary>
        /// Builds a new instance carrying only ID, with isReference set. Passed to ToXml, it writes
        /// just an AssignToFolderReference element with the ID, while its Folder and Assign stay at
        /// their defaults and unflagged.
        /// </summary>
        public override ActionItem GetReference()
        {
            return new AssignToFolder { ID = this.ID, isReference = true };
        }

        /// <summary>
        /// Reports whether a list needs saving. It returns true if the list itself signals a
        /// change, and otherwise true as soon as one item's Changed is true. An empty list that has
        /// not signalled a change returns false.
        /// </summary>
        public static bool ListChanged(SList<BusinessLogic.ActionItems.AssignToFolder> list)
        {
            // First check if the list notified a change.
            if (list.Changed())
                return true;

            // The list has not notified a change, but check for individual changed flags.
            foreach (BusinessLogic.ActionItems.AssignToFolder item in list.GetItems())
            {
                if (item.Changed)
                    return true;
            }

            // no changes
            return false;
        }

        /// <summary>
        /// Sends the full converter output wrapped in a Create root. The boolean returned by ToXml
        /// is ignored here, so the request goes out even when no field is flagged, and then it
        /// carries only the ID. The two-argument FromXml merges the reply into this same instance,
        /// so the item takes the ID and values from the reply and its changed flags are cleared.
        /// </summary>
        public static void CreateItem(BusinessLogic.ActionItems.AssignToFolder item)
        {
            //Create XML Request
            System.IO.TextWriter writer = new System.IO.StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(writer);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");

            AssignToFolderConverter.ToXml(item, xmlWriter);

            xmlWriter.WriteEndElement();

            //Get Response
            VelneZa.MessageCompClient.MessageCompResponse retvalS = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());

            //Update /Set ID
            XmlDocument xmlDoc = new System.Xml.XmlDocument();
            // Without a resolver, loading does not fetch external resources such as a DTD
            // referenced by the reply. LoadXml still throws if ReturnStr is not well-formed XML.
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(retvalS.ReturnStr);

            // The first child of the reply root must be an AssignToFolder or
            // AssignToFolderReference element, or FromXml throws. If the root has no children,
            // FromXml returns null and item is left as it was.
            AssignToFolderConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);

        }

        /// <summary>
        /// Sends an Update only when ToXml reports something to send. With no flagged or changed
        /// fields, the request is built but never sent and item keeps its state. A null item or a
        /// reference item makes ToXml return true, so those are still sent, and for a reference the
        /// body is just the ID.
        /// </summary>
        public static void UpdateItem(BusinessLogic.ActionItems.AssignToFolder item)
        {
            //Create XML Request
            System.IO.TextWriter writer = new System.IO.StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(writer);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");

            if (AssignToFolderConverter.ToXml(item, xmlWriter))
            {
                // The Update root is closed only on this path, because the half-written request is
                // discarded on the other.
                xmlWriter.WriteEndElement();
                //Get Response
                VelneZa.MessageCompClient.MessageCompResponse retvalS = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
                //Update /Set ID
                XmlDocument xmlDoc = new System.Xml.XmlDocument();
                xmlDoc.XmlResolver = null;
                xmlDoc.LoadXml(retvalS.ReturnStr);

                // Merging the reply clears this item's own changed flags. A repeat call with no
                // new edits then sends nothing, unless the nested Folder or Action still reports a
                // change.
                AssignToFolderConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);

            }
        }

        /// <summary>
        /// Identifies the item by ID only, through ToReferenceXml, whatever its other fields hold.
        /// A null item produces an empty Delete element. The reply is parsed, which throws on
        /// malformed XML, but nothing from it is read back into item.
        /// </summary>
        public static void DeleteItem(BusinessLogic.ActionItems.AssignToFolder item)
        {
            //Create XML Request
            System.IO.TextWriter writer = new System.IO.StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(writer);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");

            AssignToFolderConverter.ToReferenceXml(item, xmlWriter);

            xmlWriter.WriteEndElement();

            //Get Response
            VelneZa.MessageCompClient.MessageCompResponse retvalS = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());

            //Load Response
            XmlDocument xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(retvalS.ReturnStr);
        }

        /// <summary>
        /// Describes one Get request. Each boolean field set to true adds an empty element named
        /// exactly like that field, and all fields default to false, so a fresh query adds no such
        /// elements. Set the flags before calling Execute, because WriteFollow reads them while the
        /// request is being written.
        /// </summary>
        public class AssignToFolderQuery
        {
            public bool AssignToFolder_Folder;
            public bool Folder_Parent;
            public bool Folder_SubFolders;
            public bool Folder_Events;
            public bool TaskFolderEvent_Task;
            public bool Task_CreatedBy;

            public bool User_Company;
            public bool User_Networks;
            public bool Network_User;

            public bool Task_LastModifiedBy;
            public bool Task_AvailableStatus;
            public bool Task_Process;
            public bool Process_Tasks;
            public bool Task_Events;
            public bool TaskFolderEvent_CmtStat;
            public bool TaskFolderEvent_Status;
            public bool TaskFolderEvent_Folder;
            public bool TaskFolderEvent_Action;
            public bool Action_ActionItems;
            public bool ActionItem_Action;
            public bool AddDocCmt_Status;
            public bool AddDocCmt_Action;
            public bool AppendToResult_ResultSet;
            public bool AppendToResult_Action;
            public bool AssignToFolder_Action;

            public bool AssignToTask_Task;
            public bool Task_Items;
            public bool TaskItem_Status;
            public bool Task_UserItems;
            public bool UserTaskItem_CreationUser;
            public bool UserTaskItem_LastModifiedUser;
            public bool UserTaskItem_Status;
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

            /// <summary>
            /// Fetches one item by ID. The request places the follow elements and then an ID
            /// element inside AssignToFolderReference under the Get root. For example, ID 42 with
            /// only AssignToFolder_Folder set gives Get, then AssignToFolderReference holding an
            /// empty AssignToFolder_Folder and an ID of 42. The first child of the reply root
            /// becomes a new instance, and a root without children yields null.
            /// </summary>
            public AssignToFolder Execute(int ID)
            {
                //Create XML Request
                System.IO.TextWriter writer = new System.IO.StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(writer);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("AssignToFolderReference");

                WriteFollow(xmlWriter);

                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();


                //Get Response
                VelneZa.MessageCompClient.MessageCompResponse retvalS = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
                //Load Response
                XmlDocument xmlDoc = new System.Xml.XmlDocument();
                xmlDoc.XmlResolver = null;
                xmlDoc.LoadXml(retvalS.ReturnStr);
                //Convert Response
                return AssignToFolderConverter.FromXml(xmlDoc.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Fetches every item the reply returns. The request has the same shape as Execute(int)
            /// but uses an AssignToFolder element and carries no ID. Each child of the reply root
            /// is converted in document order. An empty root gives an empty list, and a child with
            /// any other element name makes FromXml throw.
            /// </summary>
            public List<AssignToFolder> Execute()
            {
                //Create XML Request
                System.IO.TextWriter writer = new System.IO.StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(writer);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("AssignToFolder");

                WriteFollow(xmlWriter);

                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();

                //Get Response
                VelneZa.MessageCompClient.MessageCompResponse retvalS = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
                //Load Response
                XmlDocument xmlDoc = new System.Xml.XmlDocument();
                xmlDoc.XmlResolver = null;
                xmlDoc.LoadXml(retvalS.ReturnStr);
                //Convert Response
                List<AssignToFolder> retValue = new List<AssignToFolder>();
                foreach (XmlNode xmlItem in xmlDoc.DocumentElement.ChildNodes)
                {
                    retValue.Add(AssignToFolderConverter.FromXml(xmlItem));
                }
                return retValue;
            }

            /// <summary>
            /// Writes one empty element for each true flag, in the order the fields are declared,
            /// and nothing for false ones. The elements land inside whatever element is open on
            /// xmlWriter, so the caller must open the enclosing element first.
            /// </summary>
            public void WriteFollow(XmlTextWriter xmlWriter)
            {
                if (AssignToFolder_Folder == true)
                {
                    xmlWriter.WriteStartElement("AssignToFolder_Folder");

                    xmlWriter.WriteEndElement();

                }
                if (Folder_Parent == true)
                {
                    xmlWriter.WriteStartElement("Folder_Parent");

                    xmlWriter.WriteEndElement();

                }
                if (Folder_SubFolders == true)
                {
                    xmlWriter.WriteStartElement("Folder_SubFolders");

                    xmlWriter.WriteEndElement();

                }
                if (Folder_Events == true)
                {
                    xmlWriter.WriteStartElement("Folder_Events");

                    xmlWriter.WriteEndElement();

                }
                if (TaskFolderEvent_Task == true)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Task");

                    xmlWriter.WriteEndElement();

                }
                if (Task_CreatedBy == true)
                {
                    xmlWriter.WriteStartElement("Task_CreatedBy");

                    xmlWriter.WriteEndElement();

                }
                if (User_Company == true)
                {
                    xmlWriter.WriteStartElement("User_Company");

                    xmlWriter.WriteEndElement();

                }
                if (User_Networks == true)
                {
                    xmlWriter.WriteStartElement("User_Networks");

                    xmlWriter.WriteEndElement();

                }
                if (Network_User == true)
                {
                    xmlWriter.WriteStartElement("Network_User");

                    xmlWriter.WriteEndElement();

                }
                if (Task_LastModifiedBy == true)
                {
                    xmlWriter.WriteStartElement("Task_LastModifiedBy");

                    xmlWriter.WriteEndElement();

                }
                if (Task_AvailableStatus == true)
                {
                    xmlWriter.WriteStartElement("Task_AvailableStatus");

                    xmlWriter.WriteEndElement();

                }
                if (Task_Process == true)
                {
                    xmlWriter.WriteStartElement("Task_Process");

                    xmlWriter.WriteEndElement();

                }
                if (Process_Tasks == true)
                {
                    xmlWriter.WriteStartElement("Process_Tasks");

                    xmlWriter.WriteEndElement();

                }
                if (Task_Events == true)
                {
                    xmlWriter.WriteStartElement("Task_Events");

                    xmlWriter.WriteEndElement();

                }
                if (TaskFolderEvent_CmtStat == true)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_CmtStat");

                    xmlWriter.WriteEndElement();

                }
                if (TaskFolderEvent_Status == true)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Status");

                    xmlWriter.WriteEndElement();

                }
                if (TaskFolderEvent_Folder == true)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Folder");

                    xmlWriter.WriteEndElement();

                }
                if (TaskFolderEvent_Action == true)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Action");

                    xmlWriter.WriteEndElement();

                }
                if (Action_ActionItems == true)
                {
                    xmlWriter.WriteStartElement("Action_ActionItems");

                    xmlWriter.WriteEndElement();

                }
                if (ActionItem_Action == true)
                {
                    xmlWriter.WriteStartElement("ActionItem_Action");

                    xmlWriter.WriteEndElement();

                }
                if (AddDocCmt_Status == true)
                {
                    xmlWriter.WriteStartElement("AddDocCmt_Status");

                    xmlWriter.WriteEndElement();

                }
                if (AddDocCmt_Action == true)
                {
                    xmlWriter.WriteStartElement("AddDocCmt_Action");

                    xmlWriter.WriteEndElement();

                }
                if (AppendToResult_ResultSet == true)
                {
                    xmlWriter.WriteStartElement("AppendToResult_ResultSet");

                    xmlWriter.WriteEndElement();

                }
                if (AppendToResult_Action == true)
                {
                    xmlWriter.WriteStartElement("AppendToResult_Action");

                    xmlWriter.WriteEndElement();

                }
                if (AssignToFolder_Action == true)
                {
                    xmlWriter.WriteStartElement("AssignToFolder_Action");

                    xmlWriter.WriteEndElement();

                }
                if (AssignToTask_Task == true)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Task");

                    xmlWriter.WriteEndElement();

                }
                if (Task_Items == true)
                {
                    xmlWriter.WriteStartElement("Task_Items");

                    xmlWriter.WriteEndElement();

                }
                if (TaskItem_Status == true)
                {
                    xmlWriter.WriteStartElement("TaskItem_Status");

                    xmlWriter.WriteEndElement();

                }
                if (Task_UserItems == true)
                {
                    xmlWriter.WriteStartElement("Task_UserItems");

                    xmlWriter.WriteEndElement();

                }
                if (UserTaskItem_CreationUser == true)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_CreationUser");

                    xmlWriter.WriteEndElement();

                }
                if (UserTaskItem_LastModifiedUser == true)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_LastModifiedUser");

                    xmlWriter.WriteEndElement();

                }
                if (UserTaskItem_Status == true)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_Status");

                    xmlWriter.WriteEndElement();

                }
                if (AssignToTask_InitialStatus == true)
                {
                    xmlWriter.WriteStartElement("AssignToTask_InitialStatus");

                    xmlWriter.WriteEndElement();

                }
                if (AssignToTask_Groups == true)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Groups");

                    xmlWriter.WriteEndElement();

                }
                if (ProjectGroup_Project == true)
                {
                    xmlWriter.WriteStartElement("ProjectGroup_Project");

                    xmlWriter.WriteEndElement();

                }
                if (Project_Owner == true)
                {
                    xmlWriter.WriteStartElement("Project_Owner");

                    xmlWriter.WriteEndElement();

                }
                if (Project_Groups == true)
                {
                    xmlWriter.WriteStartElement("Project_Groups");

                    xmlWriter.WriteEndElement();

                }
                if (AssignToTask_Action == true)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Action");

                    xmlWriter.WriteEndElement();

                }
                if (SendMail_MailTemplate == true)
                {
                    xmlWriter.WriteStartElement("SendMail_MailTemplate");

                    xmlWriter.WriteEndElement();

                }
                if (SendMail_Action == true)
                {
                    xmlWriter.WriteStartElement("SendMail_Action");

                    xmlWriter.WriteEndElement();

                }
                if (SendMailToUser_MailTemplate == true)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_MailTemplate");

                    xmlWriter.WriteEndElement();

                }
                if (SendMailToUser_User == true)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_User");

                    xmlWriter.WriteEndElement();

                }
                if (SendMailToUser_Action == true)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_Action");

                    xmlWriter.WriteEndElement();

                }
                if (SetAddField_Field == true)
                {
                    xmlWriter.WriteStartElement("SetAddField_Field");

                    xmlWriter.WriteEndElement();

                }
                if (SetAddField_Action == true)
                {
                    xmlWriter.WriteStartElement("SetAddField_Action");

                    xmlWriter.WriteEndElement();

                }
                if (Process_ResearchTasks == true)
                {
                    xmlWriter.WriteStartElement("Process_ResearchTasks");

                    xmlWriter.WriteEndElement();

                }
                if (ResearchTask_Process == true)
                {
                    xmlWriter.WriteStartElement("ResearchTask_Process");

                    xmlWriter.WriteEndElement();

                }
                if (ResearchTask_LastModifiedUser == true)
                {
                    xmlWriter.WriteStartElement("ResearchTask_LastModifiedUser");

                    xmlWriter.WriteEndElement();

                }
                if (ResearchTask_CreationUser == true)
                {
                    xmlWriter.WriteStartElement("ResearchTask_CreationUser");

                    xmlWriter.WriteEndElement();

                }

            }



        }

        /// <summary>
        /// Translates between AssignToFolder and its XML elements. Writing emits either a reference
        /// holding only the ID, or a full element holding the changed fields. Reading picks the
        /// form by element name and restores values with every changed flag cleared.
        /// </summary>
        public class AssignToFolderConverter
        {
            public static bool ToReferenceXml(AssignToFolder u, XmlWriter x)
            {
                // A null item writes nothing and still returns true, so UpdateItem treats it as
                // something to send.
                if (u == null) return true;

                x.WriteStartElement("AssignToFolderReference");

                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();

                x.WriteEndElement();
                return true;
            }

            /// <summary>
            /// Returns whether any field besides the ID was written, and the ID is always written.
            /// Folder goes out when its flag is set or the held folder reports Changed, Assign when
            /// its flag is set, and Action by the same rule from the inherited fields. For example,
            /// if only Assign was set to true, the output is ID then Assign with 1, and the method
            /// returns true. With nothing changed, only the ID is written and false comes back,
            /// which UpdateItem uses to skip the request.
            /// </summary>
            public static bool ToXml(AssignToFolder u, XmlWriter x, string omitAttribute = null)
            {
                if (u == null) return true;
                if (u.isReference) return ToReferenceXml(u, x);

                // This flag will determine if anything has been changed otherwise the XML doesn't need to be sent..
                bool hasChanges = false;

                /* ---- Start Create Base XML ----- */
                x.WriteStartElement("AssignToFolder");

                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();



                // The short-circuit keeps u.Folder.Changed from being read when the folder is
                // null. A null folder whose flag is set is still passed to FolderConverter.ToXml
                // inside a Folder element.
                if (u.m_Folder_changed || (u.Folder != null && u.Folder.Changed))
                {
                    // When the caller names Folder in omitAttribute, the folder is not written
                    // even if it changed, and it does not count as a change. If it is the only
                    // change, the method returns false.
                    if (omitAttribute != "Folder")
                    { // Ignore attributes to avoid infinate loops				
                        hasChanges = true;
                        x.WriteStartElement("Folder");
                        BusinessLogic.Folder.FolderConverter.ToXml(u.Folder, x);
                        x.WriteEndElement();
                    }
                }

                if (u.m_Assign_changed)
                {
                    hasChanges = true;
                    x.WriteStartElement("Assign");
                    // Booleans travel as the text 1 or 0, and FromXml reads them back through
                    // Helper.ParseBool.
                    if (u.Assign)
                    {
                        x.WriteValue("1");
                    }
                    else
                    {
                        x.WriteValue("0");
                    }
                    x.WriteEndElement();
                }

                // Action and its changed flag are inherited from ActionItem. They follow the same
                // rules as Folder, with Action as the name to pass in omitAttribute.
                if (u.m_Action_changed || (u.Action != null && u.Action.Changed))
                {
                    if (omitAttribute != "Action")
                    { // Ignore attributes to avoid infinate loops				
                        hasChanges = true;
                        x.WriteStartElement("Action");
                        BusinessLogic.ActionItems.Action.ActionConverter.ToXml(u.Action, x);
                        x.WriteEndElement();
                    }
                }

                x.WriteEndElement();
                /* ---- End Create Base XML ----- */
                return hasChanges;
            }

            /// <summary>
            /// Creates a new instance from an element. An AssignToFolder element must hold ID,
            /// Folder, Assign and Action children, because each is read without a null check. The
            /// nested Folder and Action are rebuilt from the first child of their wrapper elements,
            /// and every changed flag starts false. An AssignToFolderReference element yields an
            /// instance with only the ID and isReference set. Any other name throws, and a
            /// non-integer ID makes int.Parse throw.
            /// </summary>
            public static AssignToFolder FromXml(System.Xml.XmlNode x)
            {
                if (x == null) return null;
                if (x.Name.Equals("AssignToFolder"))
                {
                    return new AssignToFolder
                    {
                        ID = int.Parse(x["ID"].InnerText),

                        m_Folder = BusinessLogic.Folder.FolderConverter.FromXml(x["Folder"].FirstChild),
                        m_Folder_changed = false,

                        m_Assign = Helper.ParseBool(x["Assign"].InnerText),
                        m_Assign_changed = false,

                        m_Action = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(x["Action"].FirstChild),
                        m_Action_changed = false,

                        isReference = false
                    };					
                }
                else if (x.Name.Equals("AssignToFolderReference"))
                {
                    AssignToFolder u = new AssignToFolder
                    {
                        ID = int.Parse(x["ID"].InnerText),

                        isReference = true
                    };
                    return u;
                }
                else
                {
                    throw new System.Exception("XML Error");
                }
            }

            /// <summary>
            /// Refreshes an existing instance in place rather than creating one, so other
            /// references to u see the new values. A null node returns null and leaves u untouched,
            /// and a null u falls back to the one-argument overload. The current Folder and Action
            /// are handed to their converters along with the nodes, so those objects can be
            /// refreshed as well.
            /// </summary>
            public static AssignToFolder FromXml(AssignToFolder u, System.Xml.XmlNode x)
            {
                if (x == null) return null;
                if (u == null) return FromXml(x);

                if (x.Name.Equals("AssignToFolder"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);

                    u.m_Folder = BusinessLogic.Folder.FolderConverter.FromXml(u.m_Folder, x["Folder"].FirstChild);
                    u.m_Folder_changed = false;

                    u.m_Assign = Helper.ParseBool(x["Assign"].InnerText);
                    u.m_Assign_changed = false;

                    u.m_Action = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(u.m_Action, x["Action"].FirstChild);
                    u.m_Action_changed = false;

                    // Clearing isReference lets ToXml write full content again for an instance
                    // that used to be a reference.
                    u.isReference = false;

                    return u;					
                }
                else if (x.Name.Equals("AssignToFolderReference"))
                {
                    // A reference element overwrites only the ID and marks the instance as a
                    // reference. Folder, Assign, Action and their changed flags keep their
                    // previous values, and a later ToXml writes just the reference.
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;

                    return u;
                }

                else throw new System.Exception(x.InnerText);
            }
        }
    }
}
