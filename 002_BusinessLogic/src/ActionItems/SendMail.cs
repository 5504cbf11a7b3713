/*
 * Client-side model and data access for a mail-sending action item. A SendMail holds a mail
 * template, a mail string and change flags, and each request in this file is sent as XML through
 * VelneZa.SimpleInterface's message component. SendMailQuery builds Get requests, and its boolean
 * flags choose which related objects the request asks to follow. CreateItem, UpdateItem and
 * DeleteItem build Create, Update and Delete requests. SendMailConverter writes an item as request
 * XML, including only fields whose flags or nested objects report a change, and reads response
 * nodes back into new or existing items. Reading a SendMail element clears the change flags, so
 * the next update sends only edits made after that load.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;

namespace BusinessLogic.ActionItems
{
	using static Action;
	using static MailTemplate;
	
	
	public class SendMail : ActionItem
	{
	    
	    /// <summary>
	    /// Backing field for MailTemplate. The converter assigns it directly when loading so that
	    /// the change flag can be cleared at the same time.
	    /// </summary>
	    protected MailTemplate m_MailTemplate;
	    /// <summary>
	    /// Set by the MailTemplate setter and cleared by the converter after a load. While it is
	    /// true, SendMailConverter.ToXml writes the template even if the template itself reports no
	    /// change.
	    /// </summary>
	    protected bool m_MailTemplate_changed;
	    public MailTemplate MailTemplate
	    {
	        get { return this.m_MailTemplate; }
	        set { this.m_MailTemplate = value; this.m_MailTemplate_changed = true; }
	    }
	    /// <summary>
	    /// Sets the template without necessarily marking it dirty. Passing changed = false attaches
	    /// a template that the next UpdateItem will not send unless the template's own Changed is
	    /// true.
	    /// </summary>
	    public void SetMailTemplate(MailTemplate value, bool changed = true)
	    {
	        this.m_MailTemplate = value;
	        this.m_MailTemplate_changed = changed;
	    }
	    
	    /// <summary>
	    /// Backing field for Mail. It is assigned directly by the converter, which bypasses the
	    /// setter and so leaves m_Mail_changed false.
	    /// </summary>
	    protected string m_Mail;
	    protected bool m_Mail_changed;
	    public string Mail
	    {
	        get { return this.m_Mail; }
	        set { this.m_Mail = value; this.m_Mail_changed = true; }
	    }
	    
	    public SendMail()
	        : base()
	    {
	    }
	    
	    /// <summary>
	    /// Combines the base class's flag with this class's two field flags. A change inside the
	    /// nested MailTemplate object is not part of this sum, although ToXml does check it.
	    /// </summary>
	    public override bool Changed
	    {
	        get { return base.Changed || this.m_MailTemplate_changed || this.m_Mail_changed; }
	    }
	    
	    public override ActionItem GetReference()
	    {
	        return new SendMail{ ID = this.ID, isReference = true }; 
	    }
	    
	    /// <summary>
	    /// Reports true as soon as the list itself reports a change or any contained item does.
	    /// Checking stops at the first hit. An unchanged empty list yields false.
	    /// </summary>
	    public static bool ListChanged(SList<SendMail> list)
	    {
	        if (list.Changed()) 
	            return true;
	        foreach (SendMail u in list.GetItems())
	            if (u.Changed)
	                return true;
	        return false;
	    }
	    /// <summary>
	    /// Describes one Get request. Each public flag below that is set adds an empty element of
	    /// the same name to the request, and Execute sends the request.
	    /// </summary>
	    public class SendMailQuery
	    {
	        /// <summary>
	        /// All flags default to false. A query left untouched therefore writes no follow
	        /// elements and asks only for the SendMail data itself.
	        /// </summary>
	        public bool SendMail_MailTemplate;
	        public bool SendMail_Action;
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
	        public bool SendMailToUser_MailTemplate;
	        public bool SendMailToUser_User;
	        public bool SendMailToUser_Action;
	        public bool SetAddField_Field;
	        public bool SetAddField_Action;
	        
	        /// <summary>
	        /// Fetches one SendMail by ID. For ID 42 with only SendMail_MailTemplate set, the
	        /// request body is &lt;Get&gt;&lt;SendMailReference&gt;&lt;SendMail_MailTemplate
	        /// /&gt;&lt;ID&gt;42&lt;/ID&gt;&lt;/SendMailReference&gt;&lt;/Get&gt;. The follow
	        /// elements come before the ID element.
	        /// </summary>
	        public SendMail Execute(int ID)
	        {
	            // The request is built in memory. WriteStartDocument emits an XML declaration that
	            // names the StringWriter's UTF-16 encoding.
	            TextWriter textOut = new StringWriter();
	            XmlTextWriter xmlWriter = new XmlTextWriter(textOut);
	            
	            xmlWriter.WriteStartDocument();
	            xmlWriter.WriteStartElement("Get");
	            {
	                xmlWriter.WriteStartElement("SendMailReference");
	                {
	                    this.WriteFollow(xmlWriter);
	                    xmlWriter.WriteStartElement("ID");
	                    xmlWriter.WriteValue(ID);
	                    xmlWriter.WriteEndElement();
	                }
	                xmlWriter.WriteEndElement();
	            }
	            xmlWriter.WriteEndElement();
	            
	            // Get, Create, Update and Delete all use COMMAND_ID_GET_OBJECT. The operation is
	            // told apart only by the root element name in the XML string.
	            VelneZa.MessageCompClient.MessageCompResponse resp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, textOut.ToString());
	            
	            XmlDocument xdoc = new XmlDocument();
	            // A null resolver stops XmlDocument from fetching external DTDs or entities that a
	            // response might reference.
	            xdoc.XmlResolver = null;
	            xdoc.LoadXml(resp.ReturnStr);
	            
	            // Only the first child of the response root is converted. If the root is empty,
	            // FirstChild is null and the converter returns null rather than throwing.
	            return SendMailConverter.FromXml(xdoc.DocumentElement.FirstChild);
	        }
	        /// <summary>
	        /// Fetches every SendMail, using the same follow flags as the single-item overload. The
	        /// request names a SendMail element instead of a reference with an ID.
	        /// </summary>
	        public List<SendMail> Execute()
	        {
	            TextWriter textOut = new StringWriter();
	            XmlTextWriter xmlWriter = new XmlTextWriter(textOut);
	            
	            xmlWriter.WriteStartDocument();
	            xmlWriter.WriteStartElement("Get");
	            {
	                xmlWriter.WriteStartElement("SendMail");
	                this.WriteFollow(xmlWriter);
	                xmlWriter.WriteEndElement();
	            }
	            xmlWriter.WriteEndElement();
	            
	            VelneZa.MessageCompClient.MessageCompResponse resp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, textOut.ToString());
	            
	            XmlDocument xdoc = new XmlDocument();
	            xdoc.XmlResolver = null;
	            xdoc.LoadXml(resp.ReturnStr);
	            
	            List<SendMail> ret = new List<SendMail>();
	            
	            // Each child node is converted in document order. An empty response root gives an
	            // empty list. A child with any name other than SendMail or SendMailReference,
	            // including a text node, makes FromXml throw.
	            foreach (XmlNode node in xdoc.DocumentElement.ChildNodes)
	            {
	                ret.Add(SendMailConverter.FromXml(node));
	            }
	            
	            return ret;
	        }
	        
	        /// <summary>
	        /// Writes one empty element per set flag, always in the fixed order of the checks
	        /// below. The element names are identical to the field names, so renaming a field here
	        /// without changing its string changes only the C# side.
	        /// </summary>
	        public void WriteFollow(XmlTextWriter xmlWriter)
	        {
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
	    /// Sends the item as a Create request and copies the response back into the same instance.
	    /// Server-side values such as the ID then land in the caller's object, and its change flags
	    /// are cleared.
	    /// </summary>
	    public static void CreateItem(SendMail item)
	    {
	        TextWriter textOut = new StringWriter();
	        XmlTextWriter xmlWriter = new XmlTextWriter(textOut);
	        
	        xmlWriter.WriteStartDocument();
	        xmlWriter.WriteStartElement("Create");
	        {
	            // The bool from ToXml is ignored here. An item with no changed fields is still
	            // sent, carrying at least its ID element. A null item writes nothing and sends an
	            // empty Create element.
	            SendMailConverter.ToXml(item, xmlWriter);
	        }
	        xmlWriter.WriteEndElement();
	        
	        VelneZa.MessageCompClient.MessageCompResponse resp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, textOut.ToString());
	        
	        XmlDocument xdoc = new XmlDocument();
	        xdoc.XmlResolver = null;
	        xdoc.LoadXml(resp.ReturnStr);
	        
	        // The in-place overload is used so the caller keeps its reference. Nested MailTemplate
	        // and Action objects are passed along for refreshing as well.
	        SendMailConverter.FromXml(item, xdoc.DocumentElement.FirstChild);
	    }
	    /// <summary>
	    /// Sends an Update request only when ToXml reports something to send. When nothing changed,
	    /// no request is made and the item is left as it was.
	    /// </summary>
	    public static void UpdateItem(SendMail item)
	    {
	        TextWriter textOut = new StringWriter();
	        XmlTextWriter xmlWriter = new XmlTextWriter(textOut);
	        
	        xmlWriter.WriteStartDocument();
	        xmlWriter.WriteStartElement("Update");
	        {
	            // ToXml returns false when only the ID would be written. A reference item or a
	            // null item returns true, so both still produce a request.
	            if (SendMailConverter.ToXml(item, xmlWriter))
	            {
	                // Closes the Update element here, inside the branch, because the request is
	                // sent only in this case.
	                xmlWriter.WriteEndElement();
	                
	                VelneZa.MessageCompClient.MessageCompResponse resp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, textOut.ToString());
	                
	                XmlDocument xdoc = new XmlDocument();
	                xdoc.XmlResolver = null;
	                xdoc.LoadXml(resp.ReturnStr);
	                
	                SendMailConverter.FromXml(item, xdoc.DocumentElement.FirstChild);
	            }
	        }
	    }
	    /// <summary>
	    /// Deletes by ID alone. ToReferenceXml writes just the SendMailReference and ID elements,
	    /// whatever else the item holds or has changed.
	    /// </summary>
	    public static void DeleteItem(SendMail item)
	    {
	        TextWriter textOut = new StringWriter();
	        XmlTextWriter xmlWriter = new XmlTextWriter(textOut);
	        
	        xmlWriter.WriteStartDocument();
	        xmlWriter.WriteStartElement("Delete");
	        {
	            SendMailConverter.ToReferenceXml(item, xmlWriter);
	        }
	        xmlWriter.WriteEndElement();
	        
	        VelneZa.MessageCompClient.MessageCompResponse resp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, textOut.ToString());
	        
	        // The response is parsed but not read. A response that is not well-formed XML still
	        // makes LoadXml throw.
	        XmlDocument xdoc = new XmlDocument();
	        xdoc.XmlResolver = null;
	        xdoc.LoadXml(resp.ReturnStr);
	    }
	    public class SendMailConverter
	    {
	        /// <summary>
	        /// Writes &lt;SendMailReference&gt;&lt;ID&gt;n&lt;/ID&gt;&lt;/SendMailReference&gt;. It
	        /// returns true in all cases, including a null item, for which nothing is written.
	        /// </summary>
	        public static bool ToReferenceXml(SendMail u, XmlWriter x)
	        {
	            if (u == null) return true;
	            x.WriteStartElement("SendMailReference");
	            {
	                x.WriteStartElement("ID");
	                x.WriteValue(u.ID);
	                x.WriteEndElement();
	            }
	            x.WriteEndElement();
	            return true;
	        }
	        
	        /// <summary>
	        /// Writes the item's ID plus each field that needs sending. The return value says
	        /// whether any field beyond the ID was written. omitAttribute equal to "MailTemplate"
	        /// or "Action" suppresses that child, and a suppressed child does not count as a
	        /// change. Mail cannot be omitted.
	        /// </summary>
	        public static bool ToXml(SendMail u, XmlWriter x, String omitAttribute = null)
	        {
	            if (u == null) return true;
	            // Reference items short-circuit to the reference form and report true, so an
	            // update request is sent for them.
	            if (u.isReference) return ToReferenceXml(u, x);
	            bool changed = false;
	            
	            x.WriteStartElement("SendMail");
	            {
	                x.WriteStartElement("ID");
	                x.WriteValue(u.ID);
	                x.WriteEndElement();
	                // A template is sent when it was replaced through the setter or when the
	                // attached template reports its own change. It is nested inside a MailTemplate
	                // wrapper element.
	                if ((u.m_MailTemplate_changed || (u.MailTemplate != null && u.MailTemplate.Changed))
	                    && (omitAttribute != "MailTemplate"))
	                {
	                    changed = true;
	                    x.WriteStartElement("MailTemplate");
	                    MailTemplateConverter.ToXml(u.MailTemplate, x);
	                    x.WriteEndElement();
	                }
	                // For example, an item with ID 7 whose Mail was set to "hello" and nothing
	                // else yields <SendMail><ID>7</ID><Mail>hello</Mail></SendMail> and returns
	                // true.
	                if (u.m_Mail_changed)
	                {
	                    changed = true;
	                    x.WriteStartElement("Mail");
	                    x.WriteValue(u.Mail);
	                    x.WriteEndElement();
	                }
	                // m_Action_changed and Action are inherited from the base class. They follow
	                // the same rule as the template: the setter flag or the nested object's own
	                // Changed causes the Action child to be written.
	                if ((u.m_Action_changed || (u.Action != null && u.Action.Changed))
	                    && (omitAttribute != "Action"))
	                {
	                    changed = true;
	                    x.WriteStartElement("Action");
	                    ActionConverter.ToXml(u.Action, x);
	                    x.WriteEndElement();
	                }
	            }
	            x.WriteEndElement();
	            return changed;
	        }
	        
	        /// <summary>
	        /// Builds a new item from a node. A SendMail element must contain ID, MailTemplate,
	        /// Mail and Action children. The XmlNode indexer returns null for a missing child, so
	        /// any absence throws a NullReferenceException, and a non-numeric ID throws a
	        /// FormatException from int.Parse.
	        /// </summary>
	        public static SendMail FromXml(XmlNode x)
	        {
	            if (x == null) return null;
	            if (x.Name.Equals("SendMail"))
	            {
	                // The backing fields are set directly so that the flags can be reset to false.
	                // A freshly loaded item then reports no change from this class's fields.
	                return new SendMail {
	                        ID = int.Parse(x["ID"].InnerText),
	                        m_MailTemplate = MailTemplateConverter.FromXml(x["MailTemplate"].FirstChild),
	                        m_MailTemplate_changed = false,
	                        m_Mail = x["Mail"].InnerText,
	                        m_Mail_changed = false,
	                        m_Action = ActionConverter.FromXml(x["Action"].FirstChild),
	                        m_Action_changed = false,
	                        isReference = false
	                    };
	            }
	            
	            if (x.Name.Equals("SendMailReference"))
	            {
	                return new SendMail {
	                        ID = int.Parse(x["ID"].InnerText),
	                        isReference = true
	                    };
	            }
	            // Any element name other than the two handled above is rejected with a fixed
	            // message.
	            throw new Exception("XML Error");
	        }
	        
	        /// <summary>
	        /// Refreshes an existing item in place and returns it. A null node returns null and
	        /// leaves the item untouched. A null item falls back to building a new one.
	        /// </summary>
	        public static SendMail FromXml(SendMail u, XmlNode x)
	        {
	            if (x == null) return null;
	            if (u == null) return FromXml(x);
	            if (x.Name.Equals("SendMail"))
	            {
	                u.ID = int.Parse(x["ID"].InnerText);
	                // The current template instance is handed to the nested converter together
	                // with the node. The converter's result replaces the field, so whatever object
	                // it returns becomes the item's template.
	                u.m_MailTemplate = MailTemplateConverter.FromXml(u.m_MailTemplate, x["MailTemplate"].FirstChild);
	                u.m_MailTemplate_changed = false;
	                u.m_Mail = x["Mail"].InnerText;
	                u.m_Mail_changed = false;
	                u.m_Action = ActionConverter.FromXml(u.m_Action, x["Action"].FirstChild);
	                u.m_Action_changed = false;
	                u.isReference = false;
	                
	                return u;
	            }
	            
	            if (x.Name.Equals("SendMailReference"))
	            {
	                // A reference node updates only the ID and the reference mark. Template, mail
	                // and action values already on the item are kept.
	                u.ID = int.Parse(x["ID"].InnerText);
	                u.isReference = true;
	                
	                return u;
	            }
	            
	            // Unlike the other overload, the exception message here is the node's inner text,
	            // not a fixed string.
	            throw new Exception(x.InnerText);
	        }
	    }
	}
}
