/*
 * Represents an action item that links a mail template to a user, and moves it to and from a
 * message component as XML. Each member keeps a changed flag that its property setter raises.
 * Changed and ListChanged read these flags, and the converter writes only flagged or internally
 * changed members, so an update carries just what differs. CreateItem, UpdateItem and DeleteItem
 * wrap the converter output in a Create, Update or Delete element and send it through
 * SimpleInterface.GetMessageCompObject().ExecuteProcess. For create and update, the reply is read
 * back into the same instance, which clears the flags. SendMailToUserQuery builds Get requests
 * whose optional empty elements come from its boolean fields, and parses the replies with the same
 * converter.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;
using VelneZa;


namespace BusinessLogic.ActionItems
{
    public class SendMailToUser : ActionItem
    {
        
                /// <summary>
                /// Mail template this action refers to; FromXml fills it directly, so loading does
                /// not raise the changed flag.
                /// </summary>
                protected MailTemplate m_MailTemplate;
        /// <summary>
        /// True once MailTemplate is assigned through its setter, or through SetMailTemplate with
        /// changed true; FromXml resets it to false after each load.
        /// </summary>
        protected bool m_MailTemplate_changed;
public MailTemplate MailTemplate
        {
            get { return m_MailTemplate; }
            // Any assignment marks the member dirty, even assigning the same object again, so the
            // next ToXml writes a MailTemplate element.
            set { m_MailTemplate = value; m_MailTemplate_changed = true; }
        }
    /// <summary>
    /// Passing false assigns without marking the member dirty, so ToXml skips it unless the
    /// template itself reports Changed.
    /// </summary>
    public void SetMailTemplate(MailTemplate value, bool changed = true)
    {
        m_MailTemplate = value; m_MailTemplate_changed = changed;
    }
        
                /// <summary>
                /// User this action refers to; it is handled exactly like the mail template field.
                /// </summary>
                protected User m_User;
        /// <summary>
        /// Set by the User setter or by SetUser; cleared by FromXml.
        /// </summary>
        protected bool m_User_changed;
public User User
        {
            get { return m_User; }
            set { m_User = value; m_User_changed = true; }
        }
    /// <summary>
    /// Passing false for changed keeps this assignment out of the next update.
    /// </summary>
    public void SetUser(User value, bool changed = true)
    {
        m_User = value; m_User_changed = changed;
    }

        /// <summary>
        /// A new instance has no template or user, and both of its own flags are false.
        /// </summary>
        public SendMailToUser()
            : base() { }

        /// <summary>
        /// Reports only the flags on this object and on the base; a template or user that changed
        /// internally without being reassigned is not seen here, though ToXml still writes it
        /// because it checks their own Changed.
        /// </summary>
        public override bool Changed
        {
            get
            {
                return 
                    base.Changed || 
                    m_MailTemplate_changed || 
                    m_User_changed;
            }
        }
        
        /// <summary>
        /// The copy carries only the ID and the reference mark, so ToXml on it goes through
        /// ToReferenceXml and writes just the ID; template and user stay null.
        /// </summary>
        public override ActionItem GetReference()
        {
            SendMailToUser u = new SendMailToUser();
            u.ID = this.ID;
            u.isReference = true;
            return u;
        }
        
        /// <summary>
        /// True when the list itself reports a change or when any item's Changed is true; it stops
        /// at the first changed item, and an empty, unchanged list gives false.
        /// </summary>
        public static bool ListChanged(SList<SendMailToUser> list)
        {
            if (list.Changed())
                return true;
            foreach (SendMailToUser o in list.GetItems())
            {
                if (o.Changed)
                    return true;
            }
            return false;
        }
        
        /// <summary>
        /// Sends the item's full XML inside a Create element and merges the reply into the same
        /// instance, so values the reply carries, such as ID, replace the local ones and all
        /// changed flags end up false.
        /// </summary>
        public static void CreateItem(SendMailToUser item)
        {
            // The XML is built in memory and handed over as a string; the writer starts it with an
            // XML declaration.
            TextWriter tw = new StringWriter();
            XmlTextWriter xw = new XmlTextWriter(tw);
            xw.WriteStartDocument();
            xw.WriteStartElement("Create");
            // A null item writes nothing here, leaving an empty Create element; a reference item
            // writes only its ID.
            SendMailToUserConverter.ToXml(item, xw);
            xw.WriteEndElement();

            // The same command id is used for create, update, delete and both queries; the request
            // is told apart only by its root element name.
            MessageCompClient.MessageCompResponse responseobj = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
            XmlDocument xd = new XmlDocument();
            // The reply must be well-formed XML; LoadXml throws XmlException otherwise.
            xd.LoadXml(responseobj.ReturnStr);

            // The reply's root must hold one SendMailToUser or SendMailToUserReference element as
            // its first child, otherwise FromXml throws.
            SendMailToUserConverter.FromXml(item, xd.DocumentElement.FirstChild);
        }
        
        /// <summary>
        /// Sends only the changed members of the item inside an Update element and reads the reply
        /// back into the item.
        /// </summary>
        public static void UpdateItem(SendMailToUser item)
        {
            TextWriter tw = new StringWriter();
            XmlTextWriter xw = new XmlTextWriter(tw);
            xw.WriteStartDocument();
            xw.WriteStartElement("Update");
            
            // ToXml returns false when no member was written, for example for an item loaded by
            // FromXml and left untouched; then no request is sent and the item stays as it is. It
            // returns true for a null or reference item, so those are still sent.
            if (SendMailToUserConverter.ToXml(item, xw))
            {
                xw.WriteEndElement();

                MessageCompClient.MessageCompResponse responseobj = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                XmlDocument xd = new XmlDocument();
                xd.LoadXml(responseobj.ReturnStr);

                // Reloading resets the changed flags, so a second UpdateItem call with no new
                // assignments sends nothing.
                SendMailToUserConverter.FromXml(item, xd.DocumentElement.FirstChild);
            }
        }

        /// <summary>
        /// Identifies the item to delete by its ID only, through the reference form, whatever its
        /// changed members.
        /// </summary>
        public static void DeleteItem(SendMailToUser item)
        {
            TextWriter tw = new StringWriter();
            XmlTextWriter xw = new XmlTextWriter(tw);
            xw.WriteStartDocument();
            xw.WriteStartElement("Delete");
            SendMailToUserConverter.ToReferenceXml(item, xw);
            xw.WriteEndElement();

            // The reply is parsed but not merged into the item, so the local object keeps its ID
            // and flags after the delete.
            MessageCompClient.MessageCompResponse responseobj = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());

            // LoadXml still throws when the reply is not well-formed, so a bad reply surfaces as
            // an exception.
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(responseobj.ReturnStr);
        }



        /// <summary>
        /// Builds Get requests for SendMailToUser objects; each boolean field that is true adds one
        /// empty element of the same name to the request, and all fields are false on a new
        /// instance.
        /// </summary>
        public class SendMailToUserQuery
        {
            public bool SendMailToUser_MailTemplate;
            public bool SendMailToUser_User;

            public bool User_Company;
            public bool User_Networks;

            public bool Network_User;

            public bool SendMailToUser_Action;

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

            public bool SetAddField_Field;
            public bool SetAddField_Action;

            
            /// <summary>
            /// Fetches one item by ID; the request is Get, then SendMailToUserReference holding the
            /// selected flag elements followed by an ID element. For example, ID 7 with only
            /// SendMailToUser_User set gives an empty SendMailToUser_User element, then an ID
            /// element holding 7.
            /// </summary>
            public SendMailToUser Execute(int ID)
            {
                TextWriter tw = new StringWriter();
                XmlTextWriter xw = new XmlTextWriter(tw);
                xw.WriteStartDocument();
                xw.WriteStartElement("Get");
                    xw.WriteStartElement("SendMailToUserReference");
                        WriteFollow(xw);
                        xw.WriteStartElement("ID");
                        xw.WriteValue(ID);
                        xw.WriteEndElement();
                    xw.WriteEndElement();
                xw.WriteEndElement();

                MessageCompClient.MessageCompResponse responseobj = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                
                XmlDocument d = new XmlDocument();
                d.LoadXml(responseobj.ReturnStr);
                // Only the first child of the reply's root is read; a reply whose root has no
                // child gives null, since FromXml returns null for a null node.
                return SendMailToUserConverter.FromXml(d.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Fetches all items; the request is Get holding a SendMailToUser element that contains
            /// only the selected flag elements, with no ID.
            /// </summary>
            public List<SendMailToUser> Execute()
            {
                TextWriter tw = new StringWriter();
                XmlTextWriter xw = new XmlTextWriter(tw);
                xw.WriteStartDocument();
                xw.WriteStartElement("Get");
                xw.WriteStartElement("SendMailToUser");
                        
                WriteFollow(xw);

                xw.WriteEndElement();
                xw.WriteEndElement();

                MessageCompClient.MessageCompResponse responseobj = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());

                XmlDocument xd = new XmlDocument();
                xd.LoadXml(responseobj.ReturnStr);

                List<SendMailToUser> output = new List<SendMailToUser>();
                // Every child of the reply's root becomes one item, in reply order. An empty root
                // gives an empty list, and a child with any other element name makes FromXml
                // throw.
                foreach (XmlNode node in xd.DocumentElement.ChildNodes)
                {
                    output.Add(SendMailToUserConverter.FromXml(node));
                }
                return output;

            }

            /// <summary>
            /// Writes one empty element per true field, in the fixed order below, into whatever
            /// element the caller has open; it neither opens nor closes an enclosing element, so
            /// callers must have started one.
            /// </summary>
            public void WriteFollow(XmlTextWriter xmlWriter)
            {
                // Each block follows the same pattern: a true field emits an element whose name is
                // the field's name.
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
                if (this.SendMailToUser_Action)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_Action");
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
            }

        }



        /// <summary>
        /// Converts between SendMailToUser objects and the XML used by the requests above, in a
        /// full form and in a reference form holding only the ID.
        /// </summary>
        public class SendMailToUserConverter
        {

            /// <summary>
            /// Writes a SendMailToUserReference element with only the ID; the other members are
            /// never written here.
            /// </summary>
            public static bool ToReferenceXml(SendMailToUser u, XmlWriter x)
            {
                // A null item writes nothing and still returns true, so UpdateItem sends a request
                // for it.
                if (u == null)
                    return true;
                
                x.WriteStartElement("SendMailToUserReference");
                    x.WriteStartElement("ID");
                        x.WriteValue(u.ID);
                    x.WriteEndElement();
                x.WriteEndElement();
                
                
                return true;
            }
            
            /// <summary>
            /// Writes the full form: the ID always, then MailTemplate, User and Action, each only
            /// when its changed flag is set or the nested object reports Changed, and only when its
            /// name differs from omitAttribute. Returns whether any of these three was written.
            /// </summary>
            public static bool ToXml(SendMailToUser u, XmlWriter x, string omitAttribute = null)
            {
                if (u == null)
                    return true;
                
                // Reference items are always written in reference form and count as written.
                if (u.isReference)
                    return ToReferenceXml(u, x);
                
                // Stays false unless a member element is written. For example, an item with only
                // User reassigned gives the ID plus a User element and returns true, while a
                // freshly loaded item gives just the ID and returns false.
                bool c = false;
                
                x.WriteStartElement("SendMailToUser");
                    x.WriteStartElement("ID");
                        x.WriteValue(u.ID);
                    x.WriteEndElement();

                    // A null template counts only through the flag, so assigning null writes a
                    // MailTemplate element whose content comes from the template converter.
                    if (u.m_MailTemplate_changed || (u.MailTemplate != null && u.MailTemplate.Changed) )
                    {
                        // Skipping a member by omitAttribute also leaves c unchanged, so omitting
                        // the only changed member returns false.
                        if (omitAttribute != "MailTemplate")
                        {
                            c = true;
                            x.WriteStartElement("MailTemplate");
                                BusinessLogic.MailTemplate.MailTemplateConverter.ToXml(u.MailTemplate,x);
                            x.WriteEndElement();
                        }
                    }
                    if (u.m_User_changed || (u.User != null && u.User.Changed) )
                    {
                        if (omitAttribute != "User")
                        {
                            c = true;
                            x.WriteStartElement("User");
                                BusinessLogic.User.UserConverter.ToXml(u.User,x);
                            x.WriteEndElement();
                        }
                    }
                    // Action and its flag come from the base item and follow the same rules as the
                    // two members declared here.
                    if (u.m_Action_changed || (u.Action != null && u.Action.Changed) )
                    {
                        if (omitAttribute != "Action")
                        {
                            c = true;
                            x.WriteStartElement("Action");
                                BusinessLogic.ActionItems.Action.ActionConverter.ToXml(u.Action,x);
                            x.WriteEndElement();
                        }
                    }
                // The SendMailToUser element is closed whether or not any member was written, so
                // the writer holds output even when false is returned.
                x.WriteEndElement();
                return c;
            }
            
            /// <summary>
            /// Builds a new item from a node; returns null for a null node and throws for any
            /// element name other than the two forms.
            /// </summary>
            public static SendMailToUser FromXml(XmlNode x)
            {
                if (x == null)
                    return null;
                
                if (x.Name.Equals("SendMailToUser"))
                {
                    // The full form requires ID, MailTemplate, User and Action child elements. If
                    // one is absent, the indexer returns null and reading FirstChild throws
                    // NullReferenceException; a non-numeric ID makes int.Parse throw
                    // FormatException. All changed flags are set false, so the new item counts as
                    // unchanged.
                    return new SendMailToUser()
                    {
                        ID = int.Parse(x["ID"].InnerText),
                        m_MailTemplate = BusinessLogic.MailTemplate.MailTemplateConverter.FromXml(x["MailTemplate"].FirstChild),
                        m_MailTemplate_changed = false,
                        m_User = BusinessLogic.User.UserConverter.FromXml(x["User"].FirstChild),
                        m_User_changed = false,
                        m_Action = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(x["Action"].FirstChild),
                        m_Action_changed = false,
                        isReference = false
                    };
                
                }
                
                else if (x.Name.Equals("SendMailToUserReference"))
                {
                    // The reference form reads only the ID; template, user and action stay null.
                    return new SendMailToUser()
                    {
                        ID = int.Parse(x["ID"].InnerText),
                        isReference = true
                    };
                
                }
                else
                    throw new Exception("XML Error");
            }
            
            /// <summary>
            /// Refreshes an existing item in place and returns it. With a null item it falls back
            /// to creating a new one; with a null node it returns null without touching the item.
            /// </summary>
            public static SendMailToUser FromXml(SendMailToUser u, XmlNode x)
            {
                if (x == null)
                    return null;
                
                if (u == null)
                    return FromXml(x);
                
                if (x.Name.Equals("SendMailToUser"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    // The current nested objects are handed to their converters along with the
                    // reply nodes, and whatever those return replaces the field; the same element
                    // requirements as in the other overload apply.
                    u.m_MailTemplate = BusinessLogic.MailTemplate.MailTemplateConverter.FromXml(u.m_MailTemplate, x["MailTemplate"].FirstChild);
                    u.m_MailTemplate_changed = false;
                    u.m_User = BusinessLogic.User.UserConverter.FromXml(u.m_User, x["User"].FirstChild);
                    u.m_User_changed = false;
                    u.m_Action = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(u.m_Action, x["Action"].FirstChild);
                    u.m_Action_changed = false;
                    u.isReference = false;
                    return u;
                }
                else if (x.Name.Equals("SendMailToUserReference"))
                {
                    // Only the ID and the reference mark change; template, user, action and their
                    // flags keep their earlier values. An unknown element name throws an Exception
                    // whose message is the node's inner text.
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                else
                    throw new Exception(x.InnerText);
            }
        }
    }
}
