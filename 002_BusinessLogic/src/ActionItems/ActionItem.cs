/*
 * Exchanges action items with a message component as XML and performs read, create, update and
 * delete round trips through it. ActionItemQuery builds a Get request from a set of boolean flags,
 * sends it, and turns each child of the reply root into an item through
 * ActionItemConverter.FromXml. ActionItemConverter hands every conversion to the converter of the
 * concrete subclass when the item is one of seven known kinds, and writes the base shape itself
 * otherwise. The Action property records changes in a flag that ToXml and Changed read, so
 * UpdateItem sends a request only when ToXml reports true. CreateItem, UpdateItem and DeleteItem
 * each open one wrapper element, serialize the item into it and send the text with the same
 * command id.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;
using BusinessLogic.ActionItems;
using VelneZa;

namespace BusinessLogic.ActionItems
{
	/// <summary>
	/// Base for the concrete item kinds: it holds the ID, the isReference marker and the
	/// change-tracked Action, and its static methods run the server round trips for any item.
	/// </summary>
	public abstract class ActionItem
	{
		/// <summary>
		/// Nur so ein kleiner poc um abfragen für actionitems zu verpacken.
		/// </summary>
		public class ActionItemQuery
		{
			/// <summary>
			/// Each flag set to true makes WriteFollow add an empty element of exactly the field's
			/// name to the Get request; unset flags add nothing.
			/// </summary>
			public bool ActionItem_Action;
			public bool Action_ActionItems;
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
			/// Builds the request, sends it synchronously and converts the reply, so a failure at
			/// any step (send, XML parse or conversion of one child) throws and no partial list is
			/// returned.
			/// </summary>
			public List<BusinessLogic.ActionItems.ActionItem> Execute()
			{
				// The XML writer writes into a StringWriter, which is why tw.ToString() below
				// yields the request text.
				System.IO.TextWriter tw = new System.IO.StringWriter();
				XmlTextWriter writer = new XmlTextWriter(tw);
				writer.WriteStartDocument();
				writer.WriteStartElement("Get");
				writer.WriteStartElement("ActionItem");
				// For example, with Folder_Parent and Task_Process set, the body becomes
				// <Get><ActionItem><Folder_Parent /><Task_Process /></ActionItem></Get>.
				WriteFollow(writer);
				writer.WriteEndElement();
				writer.WriteEndElement();
				// The reply text is expected to be XML whose root element holds one element per
				// returned item.
				MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(
					TypeCommandId.COMMAND_ID_GET_OBJECT,
					tw.ToString());
				XmlDocument doc = new XmlDocument();
				// LoadXml throws if the reply is not well-formed XML.
				doc.LoadXml(response.ReturnStr);
				List<BusinessLogic.ActionItems.ActionItem> items = new List<BusinessLogic.ActionItems.ActionItem>();
				// Each child's element name picks the subclass converter; a child named ActionItem
				// or any unknown name throws, and a root with no children yields an empty list.
				foreach (XmlNode u in doc.DocumentElement.ChildNodes)
				{
					items.Add(ActionItem.ActionItemConverter.FromXml(u));
				}
				return items;
			}
			
			/// <summary>
			/// Writes the elements in this fixed declaration order, not in the order flags were
			/// set, and writes no element for a flag left false.
			/// </summary>
			public void WriteFollow(XmlTextWriter xmlWriter)
			{
				if (this.ActionItem_Action == true)
				{
					xmlWriter.WriteStartElement("ActionItem_Action");
					xmlWriter.WriteEndElement();
				}
				if (this.Action_ActionItems == true)
				{
					xmlWriter.WriteStartElement("Action_ActionItems");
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
				if (this.TaskFolderEvent_Task == true)
				{
					xmlWriter.WriteStartElement("TaskFolderEvent_Task");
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
				if (this.Process_Tasks == true)
				{
					xmlWriter.WriteStartElement("Process_Tasks");
					xmlWriter.WriteEndElement();
				}
				if (this.Task_Events == true)
				{
					xmlWriter.WriteStartElement("Task_Events");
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
				if (this.TaskFolderEvent_Action == true)
				{
					xmlWriter.WriteStartElement("TaskFolderEvent_Action");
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
				if (this.SetAddField_Action == true)
				{
					xmlWriter.WriteStartElement("SetAddField_Action");
					xmlWriter.WriteEndElement();
				}
			}
		}
		
		public class ActionItemConverter
		{
			/// <summary>
			/// Writes the short form that identifies an item. Every path returns true, and a null
			/// item writes nothing at all.
			/// </summary>
			public static bool ToReferenceXml(ActionItem u, System.Xml.XmlWriter x)
			{
				if (u == null)
				{
					return true;
				}
				if (u is AddDocCmt)
				{
					AddDocCmt.AddDocCmtConverter.ToReferenceXml(u as AddDocCmt, x);
					return true;
				}
				if (u is AppendToResult)
				{
					AppendToResult.AppendToResultConverter.ToReferenceXml(u as AppendToResult, x);
					return true;
				}
				if (u is AssignToFolder)
				{
					AssignToFolder.AssignToFolderConverter.ToReferenceXml(u as AssignToFolder, x);
					return true;
				}
				if (u is AssignToTask)
				{
					AssignToTask.AssignToTaskConverter.ToReferenceXml(u as AssignToTask, x);
					return true;
				}
				if (u is SendMail)
				{
					SendMail.SendMailConverter.ToReferenceXml(u as SendMail, x);
					return true;
				}
				if (u is SendMailToUser)
				{
					SendMailToUser.SendMailToUserConverter.ToReferenceXml(u as SendMailToUser, x);
					return true;
				}
				if (u is SetAddField)
				{
					SetAddField.SetAddFieldConverter.ToReferenceXml(u as SetAddField, x);
					return true;
				}
				// Reached only for subclasses other than the seven above: an ActionItemReference
				// element holding just the ID.
				x.WriteStartElement("ActionItemReference");
				x.WriteStartElement("ID");
				x.WriteValue(u.ID);
				x.WriteEndElement();
				x.WriteEndElement();
				return true;
			}
			
			/// <summary>
			/// Writes the full form of an item and returns whether any attribute was written; for
			/// the seven known kinds the return value is whatever their converter reports.
			/// </summary>
			public static bool ToXml(ActionItem u, System.Xml.XmlWriter x, string omitAttribute = null)
			{
				if (u == null)
				{
					return true;
				}
				// Checked before the type tests, so an item marked as a reference is written in
				// reference form whatever its subclass.
				if (u.isReference)
				{
					return ToReferenceXml(u, x);
				}
				if (u is AddDocCmt)
				{
					return AddDocCmt.AddDocCmtConverter.ToXml(u as AddDocCmt, x, omitAttribute);
				}
				if (u is AppendToResult)
				{
					return AppendToResult.AppendToResultConverter.ToXml(u as AppendToResult, x, omitAttribute);
				}
				if (u is AssignToFolder)
				{
					return AssignToFolder.AssignToFolderConverter.ToXml(u as AssignToFolder, x, omitAttribute);
				}
				if (u is AssignToTask)
				{
					return AssignToTask.AssignToTaskConverter.ToXml(u as AssignToTask, x, omitAttribute);
				}
				if (u is SendMail)
				{
					return SendMail.SendMailConverter.ToXml(u as SendMail, x, omitAttribute);
				}
				if (u is SendMailToUser)
				{
					return SendMailToUser.SendMailToUserConverter.ToXml(u as SendMailToUser, x, omitAttribute);
				}
				if (u is SetAddField)
				{
					return SetAddField.SetAddFieldConverter.ToXml(u as SetAddField, x, omitAttribute);
				}
				// Tracks whether any attribute beyond the ID went out; the ID alone does not
				// count.
				bool wasSet = false;
				x.WriteStartElement("ActionItem");
				x.WriteStartElement("ID");
				x.WriteValue(u.ID);
				x.WriteEndElement();
				// Action is written when the property was assigned or when the Action object
				// itself reports a change.
				if ((u.m_Action_changed) || ((u.Action != null) && (u.Action.Changed)))
				{
					// Passing "Action" as omitAttribute suppresses the element even when it
					// changed, and then wasSet stays false.
					if (omitAttribute != "Action")
					{
						wasSet = true;
						x.WriteStartElement("Action");
						Action.ActionConverter.ToXml(u.Action, x);
						x.WriteEndElement();
					}
				}
				x.WriteEndElement();
				// Example: ID 7 with Action assigned gives
				// <ActionItem><ID>7</ID><Action>…</Action></ActionItem> and returns true; with
				// omitAttribute "Action" only the ID is written and false is returned.
				return wasSet;
			}
			
			/// <summary>
			/// Creates a new item from an element, choosing the converter by element name; a null
			/// node gives null.
			/// </summary>
			public static ActionItem FromXml(System.Xml.XmlNode x)
			{
				if (x == null)
				{
					return null;
				}
				if (x.Name.Equals("AddDocCmt"))
				{
					return AddDocCmt.AddDocCmtConverter.FromXml(x);
				}
				if (x.Name.Equals("AppendToResult"))
				{
					return AppendToResult.AppendToResultConverter.FromXml(x);
				}
				if (x.Name.Equals("AssignToFolder"))
				{
					return AssignToFolder.AssignToFolderConverter.FromXml(x);
				}
				if (x.Name.Equals("AssignToTask"))
				{
					return AssignToTask.AssignToTaskConverter.FromXml(x);
				}
				if (x.Name.Equals("SendMail"))
				{
					return SendMail.SendMailConverter.FromXml(x);
				}
				if (x.Name.Equals("SendMailToUser"))
				{
					return SendMailToUser.SendMailToUserConverter.FromXml(x);
				}
				if (x.Name.Equals("SetAddField"))
				{
					return SetAddField.SetAddFieldConverter.FromXml(x);
				}
				// The base element name cannot be turned into an object, since ActionItem is
				// abstract.
				if (x.Name.Equals("ActionItem"))
				{
					throw new Exception("Cant create abstract class");
				}
				throw new Exception("XML Error");
			}
			
			/// <summary>
			/// Reads an element into an existing item; with no item it falls back to creating one
			/// from the element name.
			/// </summary>
			public static ActionItem FromXml(ActionItem u, System.Xml.XmlNode x)
			{
				if (x == null)
				{
					return null;
				}
				if (u == null)
				{
					return FromXml(x);
				}
				// Matching uses the exact runtime type, so an object whose class derives further
				// from one of these kinds reaches the final throw.
				if (u.GetType() == typeof(AddDocCmt))
				{
					if (x.Name.Equals("AddDocCmt"))
					{
						return AddDocCmt.AddDocCmtConverter.FromXml((AddDocCmt)u, x);
					}
					else
					{
						// The element name must match the item's kind; a mismatch throws rather
						// than converting into the wrong type.
						throw new Exception("Invalid object type");
					}
				}
				if (u.GetType() == typeof(AppendToResult))
				{
					if (x.Name.Equals("AppendToResult"))
					{
						return AppendToResult.AppendToResultConverter.FromXml((AppendToResult)u, x);
					}
					else
					{
						throw new Exception("Invalid object type");
					}
				}
				if (u.GetType() == typeof(AssignToFolder))
				{
					if (x.Name.Equals("AssignToFolder"))
					{
						return AssignToFolder.AssignToFolderConverter.FromXml((AssignToFolder)u, x);
					}
					else
					{
						throw new Exception("Invalid object type");
					}
				}
				if (u.GetType() == typeof(AssignToTask))
				{
					if (x.Name.Equals("AssignToTask"))
					{
						return AssignToTask.AssignToTaskConverter.FromXml((AssignToTask)u, x);
					}
					else
					{
						throw new Exception("Invalid object type");
					}
				}
				if (u.GetType() == typeof(SendMail))
				{
					if (x.Name.Equals("SendMail"))
					{
						return SendMail.SendMailConverter.FromXml((SendMail)u, x);
					}
					else
					{
						throw new Exception("Invalid object type");
					}
				}
				if (u.GetType() == typeof(SendMailToUser))
				{
					if (x.Name.Equals("SendMailToUser"))
					{
						return SendMailToUser.SendMailToUserConverter.FromXml((SendMailToUser)u, x);
					}
					else
					{
						throw new Exception("Invalid object type");
					}
				}
				if (u.GetType() == typeof(SetAddField))
				{
					if (x.Name.Equals("SetAddField"))
					{
						return SetAddField.SetAddFieldConverter.FromXml((SetAddField)u, x);
					}
					else
					{
						throw new Exception("Invalid object type");
					}
				}
				// Reached for a non-null item of any type other than the seven listed.
				throw new Exception("Cant create abstract class");
			}
			
		}
		
		/// <summary>
		/// When true, ToXml writes only the reference form instead of the full item.
		/// </summary>
		public bool isReference {get;set;}
		
		protected Action m_Action;

		/// <summary>
		/// Assigning through the property always sets the change flag, even when the same value is
		/// assigned again.
		/// </summary>
		public Action Action {
			get {
				return m_Action;
			}
			set
			{
				m_Action = value;
				m_Action_changed = true;				
			}
		}
		
		/// <summary>
		/// Lets a caller store a value and choose the change flag, for example false so that the
		/// next ToXml does not send it.
		/// </summary>
		public void SetAction(Action value, bool changed = true)
		{
			m_Action = value;
			m_Action_changed = changed;
		}
		
		/// <summary>
		/// Set by the Action setter and by SetAction; ToXml and Changed read it.
		/// </summary>
		protected bool m_Action_changed;
		
		/// <summary>
		/// The setter is protected, so only this class and its subclasses can set it; it is written
		/// into every full and base reference element.
		/// </summary>
		public int ID {get; protected set;}
		
		public ActionItem()
		{
		}
		
		/// <summary>
		/// The base version reports only the Action assignment flag; a change inside the Action
		/// object itself is not counted here, although ToXml does count it.
		/// </summary>
		public virtual bool Changed
		{
			get
			{
				return m_Action_changed;
			}
		}
		
		/// <summary>
		/// The base implementation only throws; it returns nothing.
		/// </summary>
		public virtual ActionItem GetReference()
		{
			throw new Exception("This class is abstract");
		}
		
		/// <summary>
		/// Returns true as soon as the list itself reports a change or any of its items does,
		/// checking the list first and items in order; it returns false only when neither the list
		/// nor any item reports one.
		/// </summary>
		public static bool ListChanged(SList<ActionItem> list)
		{
			if (list.Changed())
			{
				return true;
			}
			foreach (ActionItem u in list.GetItems())
			{
				if (u.Changed)
				{
					return true;
				}
			}
			return false;
		}
		
		/// <summary>
		/// Sends the full form regardless of ToXml's return value, so a create request goes out
		/// even when nothing is marked changed.
		/// </summary>
		public static void CreateItem(ActionItem item)
		{
			System.IO.TextWriter tw = new System.IO.StringWriter();
			XmlTextWriter writer = new XmlTextWriter(tw);
			writer.WriteStartDocument();
			writer.WriteStartElement("Create");
			ActionItem.ActionItemConverter.ToXml(item, writer);
			writer.WriteEndElement();
			MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(
				TypeCommandId.COMMAND_ID_GET_OBJECT,
				tw.ToString());
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(response.ReturnStr);
			// The reply's first child is read into item through the converter for item's type; the
			// returned object is discarded, so the caller sees a result only through what that
			// converter does to item.
			ActionItem.ActionItemConverter.FromXml(item, doc.DocumentElement.FirstChild);
		}
		
		/// <summary>
		/// The request is sent only when ToXml returns true; otherwise nothing is sent and item
		/// stays as it was.
		/// </summary>
		public static void UpdateItem(ActionItem item)
		{
			System.IO.TextWriter tw = new System.IO.StringWriter();
			XmlTextWriter writer = new XmlTextWriter(tw);
			writer.WriteStartDocument();
			writer.WriteStartElement("Update");
			// The wrapper element is closed only on this path, because nothing is sent otherwise.
			if (ActionItem.ActionItemConverter.ToXml(item, writer) == true)
			{
				writer.WriteEndElement();
				MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(
					TypeCommandId.COMMAND_ID_GET_OBJECT,
					tw.ToString());
				XmlDocument doc = new XmlDocument();
				doc.LoadXml(response.ReturnStr);
				// As in CreateItem, the reply's first child is read into item and the returned
				// object is discarded.
				ActionItem.ActionItemConverter.FromXml(item, doc.DocumentElement.FirstChild);
			}
		}
		
		/// <summary>
		/// Identifies the item only by its reference form, so attribute changes are not sent.
		/// </summary>
		public static void DeleteItem(ActionItem item)
		{
			System.IO.TextWriter tw = new System.IO.StringWriter();
			XmlTextWriter writer = new XmlTextWriter(tw);
			writer.WriteStartDocument();
			writer.WriteStartElement("Delete");
			// A null item writes nothing, so the request is an empty Delete element.
			ActionItem.ActionItemConverter.ToReferenceXml(item, writer);
			writer.WriteEndElement();
			MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(
				TypeCommandId.COMMAND_ID_GET_OBJECT,
				tw.ToString());
			XmlDocument doc = new XmlDocument();
			// The reply is loaded only as XML; LoadXml throws if it is not well-formed, and
			// nothing from it is read into item.
			doc.LoadXml(response.ReturnStr);
		}
	}
}
