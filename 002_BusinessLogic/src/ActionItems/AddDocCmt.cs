/*
 * Holds an action item with a document status and a comment text, records which of these were
 * edited, and moves items to and from a message component as XML. The setters raise a changed flag
 * for each property. Changed and ListChanged read those flags, and the converter writes only the
 * flagged properties, so an update sends just the edits. CreateItem, UpdateItem and DeleteItem
 * each build a request under a Create, Update or Delete root, send it through ExecuteProcess and
 * parse the returned string. Create and update then copy the response back into the same object,
 * which clears its flags. The nested query class asks for related data by writing empty marker
 * elements into a Get request.
 */
using System;
using System.Collections.Generic;

using System.Xml;
using System.IO;
using BusinessLogic;
using BusinessLogic.ActionItems;
namespace BusinessLogic.ActionItems
{
    /// <summary>
    /// Adds Status and Text to the inherited action item state. Each has a protected changed flag,
    /// and the converter in this class reads and resets those flags directly.
    /// </summary>
    public class AddDocCmt : ActionItem
    {
        //member vars properties
        protected DocumentStatus m_Status;
        /// <summary>
        /// Set to true by the Status setter and cleared by FromXml. While it is true, ToXml writes
        /// the Status element even if the status object itself reports no change.
        /// </summary>
        protected bool m_Status_changed;
        /// <summary>
        /// Assigning through this property always marks the status as edited, even when the same
        /// value is assigned again.
        /// </summary>
        public DocumentStatus Status
        {
            get { return m_Status; }
            set { m_Status = value; m_Status_changed = true; }
        }
        /// <summary>
        /// Sets the status and lets the caller choose whether it counts as an edit. Passing false
        /// loads a value without making the next update send it.
        /// </summary>
        public void SetStatus(DocumentStatus value, bool changed = true)
        { m_Status = value; m_Status_changed = changed; }

        /// <summary>
        /// Comment text. FromXml fills it from the Text element's InnerText, so it becomes an empty
        /// string rather than null when the element is empty.
        /// </summary>
        protected String m_Text;
        /// <summary>
        /// Set by the Text setter and cleared by FromXml. Unlike Status, this is the only signal
        /// for Text, because a string has no change state of its own.
        /// </summary>
        protected bool m_Text_changed;
        public String Text
        {
            get { return m_Text; }
            set { m_Text = value; m_Text_changed = true; }
        }

        public AddDocCmt()
        {
        }
        /// <summary>
        /// True when the base item reports a change or either local flag is set. It does not ask
        /// the Status object whether it changed, although ToXml does.
        /// </summary>
        override public Boolean Changed
        {
            get
            {
                return base.Changed || m_Status_changed || m_Text_changed;
            }
        }

        /// <summary>
        /// Returns a new instance that carries only the ID and is marked as a reference. ToXml
        /// writes such an instance as an AddDocCmtReference element with just the ID.
        /// </summary>
        override public ActionItem GetReference() { return new AddDocCmt { ID = this.ID, isReference = true }; }

        /// <summary>
        /// True when the list reports a change of its own, for example an added or removed entry,
        /// or when any item in it reports Changed. The scan stops at the first changed item, and an
        /// unchanged empty list gives false.
        /// </summary>
        static public bool ListChanged(SList<AddDocCmt> list)
        {
            if (list.Changed())
                return true;
            foreach (var obj in list.GetItems())
                if (obj.Changed)
                    return true;
            return false;
        }
        /// <summary>
        /// Sends the whole item, wrapped in a Create element, through the message component. The
        /// element returned first under the response root is then copied back into the same
        /// instance, so the ID and other values assigned on the other side replace the local ones
        /// and the changed flags end up false.
        /// </summary>
        static public void CreateItem(AddDocCmt item)
        {
            var sw = new StringWriter();
            var xmlWriter = new XmlTextWriter(sw);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");
            // The return value is ignored here, so a create request is sent even when no property
            // is flagged. In that case only the ID is written.
            AddDocCmtConverter.ToXml(item, xmlWriter);
            xmlWriter.WriteEndElement();

            // Runs synchronously and returns an object whose ReturnStr holds the response XML.
            var temp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
            var doc = new XmlDocument();
            // A null resolver stops LoadXml from fetching external DTDs or entities named in the
            // response.
            doc.XmlResolver = null;
            doc.LoadXml(temp.ReturnStr);
            // Takes the first child of the response root. A missing child passes null, and FromXml
            // then returns null without touching the item.
            AddDocCmtConverter.FromXml(item, doc.DocumentElement.FirstChild);
        }


        /// <summary>
        /// Sends an update only when ToXml reports that at least one property was written. With
        /// nothing flagged, no call is made and the item keeps its current values and flags.
        /// </summary>
        static public void UpdateItem(AddDocCmt item)
        {
            var sw = new StringWriter();
            var xmlWriter = new XmlTextWriter(sw);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");
            // ToXml writes a reference item as ID only and returns true, so an update is sent for
            // it. A null item also returns true, and the Update element is then sent empty.
            if (AddDocCmtConverter.ToXml(item, xmlWriter))
            {
                xmlWriter.WriteEndElement();
                var temp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
                var doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(temp.ReturnStr);
                // Refreshing from the response clears every changed flag, so the same edits are
                // not sent again by a later UpdateItem.
                AddDocCmtConverter.FromXml(item, doc.DocumentElement.FirstChild);
            }
        }
        /// <summary>
        /// Identifies the item to delete by its ID alone, through the reference form, whatever the
        /// state of its properties or flags.
        /// </summary>
        static public void DeleteItem(AddDocCmt item)
        {
            var sw = new StringWriter();
            var xmlWriter = new XmlTextWriter(sw);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");
            AddDocCmtConverter.ToReferenceXml(item, xmlWriter); xmlWriter.WriteEndElement();

            var temp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
            var doc = new XmlDocument();
            doc.XmlResolver = null;
            // The response is parsed but not applied to the item. LoadXml throws if ReturnStr is
            // not well-formed XML.
            doc.LoadXml(temp.ReturnStr);

        }

        /**
        The instances of this clss are used to define which
        properties and which relationships are to be fetched.
        */
        public class AddDocCmtQuery
        {
            /// <summary>
            /// Each flag, when true, adds one empty element with the same name to a Get request.
            /// The names pair a type with one of its relationships. All flags default to false,
            /// which requests no related data.
            /// </summary>
            public bool AddDocCmt_Status;
            public bool AddDocCmt_Action;
            public bool Action_ActionItems;
            public bool ActionItem_Action;
            public bool AppendToResult_ResultSet;
            public bool AppendToResult_Action;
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
            public bool Task_Items;
            public bool TaskItem_Status;
            public bool Task_UserItems;
            public bool UserTaskItem_CreationUser;
            public bool UserTaskItem_LastModifiedUser;
            public bool UserTaskItem_Status;
            public bool Process_ResearchTasks;
            public bool ResearchTask_Process;
            public bool ResearchTask_LastModifiedUser;
            public bool ResearchTask_CreationUser;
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
            /// Builds, for example with ID 42 and only AddDocCmt_Status set: Get, then
            /// AddDocCmtReference holding an empty AddDocCmt_Status element followed by an ID
            /// element with 42. The three WriteEndElement calls close ID, the reference and Get in
            /// that order.
            /// </summary>
            public AddDocCmt Execute(int ID)
            {
                var sw = new StringWriter();
                var xmlWriter = new XmlTextWriter(sw);
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("AddDocCmtReference");
                // The follow markers are written before the ID, inside the same reference element.
                this.WriteFollow(xmlWriter);
                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();

                var temp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
                var doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(temp.ReturnStr);

                // Only the first child of the response root is converted. It may be a full element
                // or a reference, and a missing child gives null.
                return AddDocCmtConverter.FromXml(doc.DocumentElement.FirstChild);
            }
            /// <summary>
            /// Asks for all items by sending an AddDocCmt element that holds only the follow
            /// markers, with no ID.
            /// </summary>
            public List<AddDocCmt> Execute()
            {
                var sw = new StringWriter();
                var xmlWriter = new XmlTextWriter(sw);
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("AddDocCmt");
                this.WriteFollow(xmlWriter);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();

                var temp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
                var doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(temp.ReturnStr);
                List<AddDocCmt> l1 = new List<AddDocCmt>();
                //for each child of the Response (might be zero, but this should not be)
                foreach (XmlNode ChildNode in doc.DocumentElement.ChildNodes)
                {
                    l1.Add(AddDocCmtConverter.FromXml(ChildNode));
                }
                return l1;
            }
            /// <summary>
            /// Writes one empty element for each flag that is true, in the order the fields are
            /// declared. For example, with Task_Process and Project_Owner set, it writes those two
            /// elements and nothing else.
            /// </summary>
            public void WriteFollow(XmlTextWriter xmlWriter)
            {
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

                if (this.TaskFolderEvent_Action)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Action");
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

            }// end write follow
        }   // end AddDocCmtQuery

        public class AddDocCmtConverter
        {
            /// <summary>
            /// Writes an AddDocCmtReference element holding only the ID. It writes nothing for a
            /// null item and always returns true, so callers that test the result treat a reference
            /// as a change.
            /// </summary>
            static public bool ToReferenceXml(AddDocCmt u, XmlWriter x)
            {

                if (u == null) return true;

                x.WriteStartElement("AddDocCmtReference");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                x.WriteEndElement();
                return true;
            }

            /// <summary>
            /// Writes the ID every time, then only the properties whose changed flag is set. For
            /// example, ID 7 with only Text set to "ok" gives AddDocCmt, ID 7, Text "ok" and
            /// returns true. With no flags it gives just the ID and returns false.
            /// </summary>
            static public bool ToXml(AddDocCmt u, XmlWriter x, string omitAttribute = null)
            {
                if (u == null) return true;

                // A reference item is written in its short form, and its property flags are
                // ignored.
                if (u.isReference) return ToReferenceXml(u, x);
                bool anychange = false;
                x.WriteStartElement("AddDocCmt");

                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                // Status also counts as changed when the nested status object reports its own
                // change, so an edit made inside that object is sent without reassigning Status.
                if (u.m_Status_changed || (u.Status != null && u.Status.Changed))
                {
                    // When omitAttribute names Status, the property is neither written nor counted
                    // in the return value, even if it changed. The same check guards Action below.
                    if (omitAttribute != "Status")
                    {
                        anychange = true;
                        x.WriteStartElement("Status");
                        DocumentStatus.DocumentStatusConverter.ToXml(u.Status, x);
                        x.WriteEndElement();
                    }
                }
                if (u.m_Text_changed)
                {
                    anychange = true;
                    x.WriteStartElement("Text");
                    // WriteValue on a null Text would fail, so Text must be assigned before its
                    // flag is set through the setter.
                    x.WriteValue(u.Text);
                    x.WriteEndElement();
                }

                // The Action link and its flag come from the base item. Its nested Changed state
                // counts here in the same way as for Status.
                if (u.m_Action_changed || (u.Action != null && u.Action.Changed))
                {
                    if (omitAttribute != "Action")
                    {
                        anychange = true;
                        x.WriteStartElement("Action");
                        BusinessLogic.ActionItems.Action.ActionConverter.ToXml(u.Action, x);
                        x.WriteEndElement();
                    }
                }
                x.WriteEndElement();
                return anychange;
            }
            /// <summary>
            /// Builds a new instance from a full element or from a reference element. A full
            /// element must contain ID, Status, Text and Action children, otherwise the indexer
            /// returns null and reading from it throws. A non-numeric ID makes int.Parse throw.
            /// </summary>
            static public AddDocCmt FromXml(XmlNode x)
            {
                if (x == null) return null;
                // The Status and Action elements each wrap a nested element, which is why
                // FirstChild is passed to their converters. All changed flags start false.
                if (x.Name.Equals("AddDocCmt")) return new AddDocCmt
                {
                    ID = int.Parse(x["ID"].InnerText),
                    m_Status = DocumentStatus.DocumentStatusConverter.FromXml(x["Status"].FirstChild),
                    m_Status_changed = false,
                    m_Text = x["Text"].InnerText,
                    m_Text_changed = false,
                    m_Action = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(x["Action"].FirstChild),
                    m_Action_changed = false,
                    isReference = false
                };
                // The reference form sets only the ID, so Status, Text and Action stay unset until
                // the item is fetched in full.
                if (x.Name.Equals("AddDocCmtReference")) return new AddDocCmt
                {
                    ID = int.Parse(x["ID"].InnerText),
                    isReference = true
                };

                throw new Exception("XML Error");
            }

            /// <summary>
            /// Updates an existing instance in place so callers keep the same object. A null node
            /// returns null rather than the instance, and a null instance falls back to building a
            /// new one.
            /// </summary>
            static public AddDocCmt FromXml(AddDocCmt u, XmlNode x)
            {
                if (x == null) return null;
                if (u == null) return FromXml(x);
                if (x.Name.Equals("AddDocCmt"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    // The current nested status and action objects are passed along so their
                    // converters can refresh them instead of replacing them.
                    u.m_Status = DocumentStatus.DocumentStatusConverter.FromXml(u.m_Status, x["Status"].FirstChild);
                    u.m_Status_changed = false;
                    u.m_Text = x["Text"].InnerText;
                    u.m_Text_changed = false;
                    u.m_Action = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(u.m_Action, x["Action"].FirstChild);
                    u.m_Action_changed = false;
                    u.isReference = false;
                    return u;
                }
                // For a reference element, only the ID and the reference mark change. The Status,
                // Text and Action loaded earlier, and their flags, are left as they were.
                if (x.Name.Equals("AddDocCmtReference"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                // An unknown element name throws, with the node's text as the message, unlike the
                // other overload, which throws a fixed message.
                throw new Exception(x.InnerText);
            }
        }   // end of AddDocCmtConverter
    }// end of class AddDocCmt
}
