/*
 * Keeps a client-side model of an action and its list of action items in step with a remote
 * message component by exchanging XML strings. Edits are tracked locally: assigning Name raises a
 * flag, and the item list reports its own additions, removals and changed items. ActionConverter
 * turns an Action into the body of Create, Update and Delete requests, and reads Action or
 * ActionReference nodes from replies back into objects, clearing the name flag. ActionQuery builds
 * Get requests in which each true flag adds an empty element. Every request goes through
 * ExecuteProcess with the same command id, and the reply's ReturnStr is parsed as an XML document
 * whose root's children hold the result.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using VelneZa.MessageCompClient;

namespace BusinessLogic.ActionItems
{
    /// <summary>
    /// Holds one action's state plus its change tracking. ActionQuery and ActionConverter are
    /// declared inside this class, which is what lets the converter read m_Name_changed and assign
    /// the protected ID and ActionItems setters.
    /// </summary>
    public class Action
    {

    #region --- Data ---

        /// <summary>
        /// Internal data variable for the action name.
        /// </summary>
        protected string m_Name;

        /// <summary>
        /// Internal to signal that the name was changed since the last update operation.
        /// </summary>
        protected bool m_Name_changed;
    #endregion


    #region --- Fields ---

        /// <summary>
        /// The unique ID to reference actions on the system.
        /// </summary>
        public int ID { get; protected set; }

        /// <summary>
        /// Indicates if this instance is to be considered a reference.
        /// </summary>
        public bool isReference { get; set; }
        /// <summary>
        /// The name of the action.
        /// </summary>
        public string Name
        {
            get { return m_Name; }
            // Assigning any value, even the current one, marks the name as changed, so the next
            // ToXml writes a Name element and returns true.
            set { m_Name = value; m_Name_changed = true; }
        }

        /// <summary>
        /// The items that belong to the action.
        /// </summary>
        public SList<ActionItem> ActionItems { get; protected set; }

        /// <summary>
        /// Starts with ID 0 and an empty, non-null item list, so Changed and ToXml can read
        /// ActionItems without a null check; an action that was never created is sent with ID 0.
        /// </summary>
        public Action()
        {
            ActionItems = new SList<ActionItem>();
        }

    #endregion 

        /// <summary>
        /// True if Name was assigned since the action was last read from XML, or if
        /// ActionItem.ListChanged reports a change in the item list or in any of its items.
        /// </summary>
        public virtual bool Changed
        {
            get
            {
                return (m_Name_changed
                    || ActionItem.ListChanged(ActionItems)
                );
            }
        }

        /// <summary>
        /// Builds a lightweight copy that carries only the ID and has isReference set, so ToXml
        /// writes it as an ActionReference element; its Name is null and its item list is empty,
        /// not shared with this instance.
        /// </summary>
        public virtual Action GetReference()
        {
            return new Action()
            {
                 ID = ID,
                isReference = true
            };
        }


        /// <summary>
        /// Checks the list's own change state first, then each current item's Changed, and returns
        /// at the first hit; a single edited action makes the whole list count as changed, and an
        /// unchanged list with unchanged items gives false.
        /// </summary>
        public static bool ListChanged(SList<Action> list)
        {
            if (list.Changed())
                return true;
            foreach (Action c in list.GetItems())
            {
                if (c.Changed)
                    return true;
            }

            return false;
        }

        /// <summary>
        /// Sends a Create element wrapping the action's XML, then reads the first child of the
        /// reply back into the same instance, so the caller's object takes the ID and items the
        /// reply holds and its name flag is cleared. The result of ToXml is not checked here, so a
        /// request is sent even when nothing is flagged; a reference action is sent as an
        /// ActionReference.
        /// </summary>
        public static void CreateItem(Action item)
        {
            TextWriter textWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(textWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");
            ActionConverter.ToXml(item, xmlWriter);
            xmlWriter.WriteEndElement();
            
            MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, textWriter.ToString());

            XmlDocument xmlDoc = new XmlDocument();
            // With XmlResolver null the parser does not resolve external resources, such as a DTD,
            // that the reply may name.
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(response.ReturnStr);

            // If the reply root has no child, FirstChild is null and the two-argument FromXml
            // returns null without touching item.
            ActionConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
        }

        /// <summary>
        /// Contacts the server only when ToXml reports a change; otherwise the partly written XML
        /// is dropped and item keeps its state, pending flags included. Example: an action just
        /// read from the server, with no name change and no added, removed or changed items, gives
        /// false and no request; after Name = "X" it gives true, and the reply overwrites item and
        /// clears the flag.
        /// </summary>
        public static void UpdateItem(Action item)
        {
            TextWriter textWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(textWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");
            if (ActionConverter.ToXml(item, xmlWriter))
            {

                // Closes Update; the Action or ActionReference element inside it was already
                // closed by the converter.
                xmlWriter.WriteEndElement();

                MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, textWriter.ToString());

                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.XmlResolver = null;
                xmlDoc.LoadXml(response.ReturnStr);

                ActionConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
            }
        }
        /// <summary>
        /// Sends only the ID inside a Delete element. The reply is parsed, so a malformed reply
        /// throws, but nothing from it is applied to item, which keeps its ID and state; a null
        /// item gives an empty Delete element.
        /// </summary>
        public static void DeleteItem(Action item)
        {
            TextWriter textWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(textWriter);
            xmlWriter.WriteStartDocument();

            xmlWriter.WriteStartElement("Delete");
            ActionConverter.ToReferenceXml(item, xmlWriter);
            xmlWriter.WriteEndElement();

            MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT,textWriter.ToString());


            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(response.ReturnStr);
        }

    /// <summary>
    /// Describes a Get request: each public flag that is true adds an empty element of the same
    /// name to the request, and each flag left false adds nothing.
    /// </summary>
    public class ActionQuery
    {
        public bool Action_ActionItems;
        public bool ActionItem_Action;
        public bool AddDocCmt_Status;
        public bool AddDocCmt_Action;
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
        /// Requests one action as Get, then ActionReference holding the flag elements followed by
        /// an ID element, and converts the first child of the reply's root. Example: with only
        /// Action_ActionItems set and ID 5, ActionReference holds an empty Action_ActionItems
        /// element, then an ID element with 5. An empty reply root gives null, and a first child
        /// that is neither Action nor ActionReference throws.
        /// </summary>
        public Action Execute(int ID)
        {
            TextWriter textWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(textWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Get");
            xmlWriter.WriteStartElement("ActionReference");

            // Flag elements are written inside ActionReference, before the ID element.
            this.WriteFollow(xmlWriter);
            xmlWriter.WriteStartElement("ID");
            xmlWriter.WriteValue(ID); xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();

            MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, textWriter.ToString());

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(response.ReturnStr);
            return ActionConverter.FromXml(xmlDoc.DocumentElement.FirstChild);
        }

        /// <summary>
        /// Sends Get with an Action element that holds only the flag elements and no ID, then
        /// converts each child of the reply's root in order. An empty root gives an empty list, and
        /// any child with a name other than Action or ActionReference makes FromXml throw.
        /// </summary>
        public List<Action> Execute()
        {
            TextWriter textWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(textWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Get");
            xmlWriter.WriteStartElement("Action");

            this.WriteFollow(xmlWriter);

            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();

            MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject()
                .ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, textWriter.ToString());

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(response.ReturnStr);

            List<Action> items = new List<Action>();

            foreach (XmlNode n in xmlDoc.DocumentElement.ChildNodes)
            {
                items.Add(ActionConverter.FromXml(n));
            }

            return items;
        }

        /// <summary>
        /// Writes one empty element per true flag, in the fixed order of the checks below, not the
        /// order in which flags were set. It writes no wrapper of its own, so it must be called
        /// while the caller's request element is open.
        /// </summary>
        public void WriteFollow(XmlTextWriter xmlWriter)
        {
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
            if (TaskFolderEvent_Task)
            {
                xmlWriter.WriteStartElement("TaskFolderEvent_Task");
                xmlWriter.WriteEndElement();
            }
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
            if (TaskFolderEvent_Action)
            {
                xmlWriter.WriteStartElement("TaskFolderEvent_Action");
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
        }


    }

    /// <summary>
    /// Static mapping between Action objects and the two element shapes Action and ActionReference,
    /// used for both requests and replies.
    /// </summary>
    public class ActionConverter
    {
        /// <summary>
        /// Writes an ActionReference element holding only the ID, or nothing for a null action, and
        /// returns true in both cases, so UpdateItem always sends a reference.
        /// </summary>
        public static bool ToReferenceXml(Action u, XmlWriter x)
        {
            if (u == null)
                return true;
            x.WriteStartElement("ActionReference");
            x.WriteStartElement("ID");
            x.WriteValue(u.ID);
            x.WriteEndElement();
            x.WriteEndElement();



            return true;
        }
        /// <summary>
        /// Writes an Action element and returns whether it holds any change. ID is always written
        /// and Name only when flagged; under ActionItems, Removed holds references to removed
        /// items, Items holds only items whose Changed is true, and Added holds the full XML of
        /// added items. A null action writes nothing and returns true, and a reference action is
        /// handed to ToReferenceXml.
        /// </summary>
        public static bool ToXml(Action u, XmlWriter x, string omitAttribute = null)
        {
            if (u == null)
                return true;

            if (u.isReference)
                return ToReferenceXml(u, x);

            // Becomes true at the first change written; the ID alone does not count as a change.
            bool changed = false;
            x.WriteStartElement("Action");
            x.WriteStartElement("ID"); x.WriteValue(u.ID); x.WriteEndElement();

            if (u.m_Name_changed)
            {
                changed = true;
                x.WriteStartElement("Name"); x.WriteValue(u.Name); x.WriteEndElement();
            }

            x.WriteStartElement("ActionItems");
            List<ActionItem> removed = u.ActionItems.GetRemovedItems();
            List<ActionItem> items;
            List<ActionItem> added;
            // The Removed element appears only when items were removed, and each one is written
            // through the item converter's ToReferenceXml.
            if (removed.Count > 0)
            {
                x.WriteStartElement("Removed");
                foreach (ActionItem c in removed)
                {
                    changed = true;
                    ActionItem.ActionItemConverter.ToReferenceXml(c, x);
                }

                x.WriteEndElement();
            }

            items = u.ActionItems.GetItems();
            // Items is opened whenever the list is non-empty, so it stays empty when no item
            // changed; each changed item is written with "Action" passed as the omit argument.
            if (items.Count > 0)
            {
                x.WriteStartElement("Items");
                foreach (ActionItem c in items)
                {
                    if (c.Changed)
                    {
                        changed = true;
                        ActionItem.ActionItemConverter.ToXml(c, x, "Action");
                    }
                }

                x.WriteEndElement();
            }

            added = u.ActionItems.GetAddedItems();
            if (added.Count > 0)
            {
                x.WriteStartElement("Added");
                foreach (ActionItem c in added)
                {
                    changed = true;
                    ActionItem.ActionItemConverter.ToXml(c, x, "Action");
                }
                x.WriteEndElement();
            }

            // These close ActionItems and then Action, in that order.
            x.WriteEndElement();
            x.WriteEndElement();

            // Example: with Name never assigned and one item removed, Action holds the ID and a
            // Removed reference and the result is true; without that removal, and with no changed
            // or added items, it would be false.
            return changed;
        }
        #region IXmlConverter Members

        /// <summary>
        /// Builds a new Action from an Action or ActionReference node; a null node gives null, and
        /// any other name throws "XML Error". An Action node must have ID and Name children, and ID
        /// goes through int.Parse, so a missing child or a non-numeric ID throws. ActionItems is
        /// optional, and when it is absent the empty list from the constructor stays.
        /// </summary>
        public static Action FromXml(XmlNode x)
        {
            if (x == null)
                return null;

            if (x.Name.Equals("Action"))
            {
                Action u = new Action();
                u.ID = int.Parse(x["ID"].InnerText);

                u.m_Name = x["Name"].InnerText;
                // Setting m_Name directly and clearing the flag keeps an action just read from
                // being counted as changed.
                u.m_Name_changed = false;

                if (x["ActionItems"] != null)
                {
                    List<ActionItem> items = new List<ActionItem>();
                    foreach (XmlNode n in x["ActionItems"].ChildNodes)
                    {
                        ActionItem m = ActionItem.ActionItemConverter.FromXml(n);
                        // Each item is linked back to its parent action before the list is built,
                        // with false passed through to SetAction.
                        m.SetAction(u, false);
                        items.Add(m);
                    }

                    // Builds a new list from the parsed items in place of the one the constructor
                    // made.
                    u.ActionItems = new SList<ActionItem>(items);
                }

                u.isReference = false;
                return u;
            }
            else if (x.Name.Equals("ActionReference"))
            {
                // A reference node yields only the ID and isReference; Name stays null and the
                // item list stays empty.
                return new Action() { ID = int.Parse(x["ID"].InnerText), isReference = true };
            }
            else
                throw new Exception("XML Error");
        }

        /// <summary>
        /// Refreshes an existing action in place and returns it, so callers that hold u see the
        /// reply's values. A null node returns null and leaves u untouched, and a null u falls back
        /// to building a new Action. Unlike the other overload, an unknown node name throws with
        /// the node's inner text as the message.
        /// </summary>
        public static Action FromXml(Action u, XmlNode x)
        {
            if (x == null)
                return null;

            if (u == null)
            {
                return FromXml(x);
            }

            if (x.Name.Equals("Action"))
            {
                u.ID = int.Parse(x["ID"].InnerText);

                u.m_Name = x["Name"].InnerText;
                u.m_Name_changed = false;

                // If the reply has no ActionItems element, u keeps its current list, including any
                // pending additions and removals.
                if (x["ActionItems"] != null)
                {
                    List<ActionItem> items = new List<ActionItem>();
                    foreach (XmlNode n in x["ActionItems"].ChildNodes)
                    {
                        ActionItem m = ActionItem.ActionItemConverter.FromXml(n);
                        m.SetAction(u, false);
                        items.Add(m);
                    }
                    u.ActionItems = new SList<ActionItem>(items);
                }

                u.isReference = false;
                return u;
            }
            else if (x.Name.Equals("ActionReference"))
            {
                // A reference reply overwrites only the ID and marks u as a reference; its Name,
                // name flag and items are left as they were, and later ToXml calls write only the
                // reference.
                u.ID = int.Parse(x["ID"].InnerText);
                u.isReference=true;
                return u;
            }
            else
                throw new Exception(x.InnerText);
        }

        #endregion
    }

    }
}
