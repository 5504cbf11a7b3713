/*
 * Models an action item with an Append flag and a ResultSet, and keeps it in step with a message
 * server through XML. Each setter raises a matching "_changed" flag. ToXml writes only flagged or
 * internally changed members. The static Create/Update/Delete methods and the nested query class
 * wrap that XML in a request element and send it with ExecuteProcess. They parse the reply with
 * XmlResolver set to null and, for Create and Update, copy it back through FromXml. That copy-back
 * clears every flag, so a freshly synchronised item reports no changes until a setter is used
 * again.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;
using VelneZa;

namespace BusinessLogic.ActionItems
{
	public class AppendToResult: ActionItem
	{
		/// <summary>
		/// Backing value for Append; FromXml assigns it directly so that loading from the server
		/// does not raise the changed flag.
		/// </summary>
		protected bool m_Append;
		/// <summary>
		/// Raised by the Append setter and read by Changed and ToXml; FromXml clears it.
		/// </summary>
		protected bool m_Append_changed;
		public bool Append
		{
			get { return m_Append; }
			// The flag is raised even when the new value equals the old one, so assigning false to
			// a false Append still makes ToXml emit an Append element.
			set { m_Append = value; m_Append_changed = true; }
		}

		protected ResultSet m_ResultSet;
		protected bool m_ResultSet_changed;
		public ResultSet ResultSet
		{
			get { return m_ResultSet; }
			set { m_ResultSet = value; m_ResultSet_changed = true; }
		}
		/// <summary>
		/// Lets a caller attach a ResultSet without marking it dirty by passing changed as false.
		/// ToXml will then write it only if the ResultSet itself reports Changed.
		/// </summary>
		public void SetResultSet(ResultSet value, bool changed = true)
		{
			m_ResultSet = value;
			m_ResultSet_changed = changed;
		}

		/// <summary>
		/// Combines the base item's state with this type's two flags. A change inside the
		/// referenced ResultSet object is not consulted here; ToXml checks it separately.
		/// </summary>
		public override bool Changed
		{
			get
			{
				return base.Changed || m_Append_changed || m_ResultSet_changed;
			}
		}

		/// <summary>
		/// Returns a stub carrying only the ID with isReference set. ToXml serialises such a stub
		/// as a bare AppendToResultReference element with its ID.
		/// </summary>
		public override ActionItem GetReference()
		{
			return new AppendToResult() { ID = ID, isReference = true };
		}

		/// <summary>
		/// True when the list itself reports a change or any contained item does. The loop stops at
		/// the first changed item, and an unchanged empty list yields false.
		/// </summary>
		public static bool ListChanged(SList<AppendToResult> list)
		{
			if (list.Changed())
				return true;
			foreach (AppendToResult c in list.GetItems())
				if (c.Changed)
					return true;
			return false;
		}

		/// <summary>
		/// Serialises the whole item inside a Create element and sends it. The first child of the
		/// reply's root is then loaded back into the same instance, overwriting its ID and fields
		/// and clearing its dirty flags. The ToXml return value is ignored here, so the request is
		/// sent even when no member is flagged.
		/// </summary>
		public static void CreateItem(AppendToResult item)
		{
			TextWriter tw = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(tw);
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Create");
			AppendToResultConverter.ToXml(item, xmlWriter);
			xmlWriter.WriteEndElement();

			MessageCompClient.MessageCompResponse response =
				SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
			XmlDocument xmlDoc = new XmlDocument();
			// With no resolver, LoadXml does not fetch external DTDs or entities referenced by the
			// reply text.
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(response.ReturnStr);
			// If the reply root has no children, FirstChild is null and FromXml returns without
			// touching the item.
			AppendToResult.AppendToResultConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
		}

		/// <summary>
		/// Sends an Update only when ToXml reports that at least one member was written. With
		/// nothing flagged, the partial XML is discarded, no request goes out and the item is not
		/// refreshed.
		/// </summary>
		public static void UpdateItem(AppendToResult item)
		{
			TextWriter tw = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(tw);
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Update");
			if (AppendToResultConverter.ToXml(item, xmlWriter))
			{
				xmlWriter.WriteEndElement();

				MessageCompClient.MessageCompResponse response =
					SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.XmlResolver = null;
				xmlDoc.LoadXml(response.ReturnStr);
				AppendToResult.AppendToResultConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
			}
		}

		/// <summary>
		/// Sends only the item's ID inside a Delete element. The reply is parsed, so malformed XML
		/// throws, but nothing from it is applied to the item.
		/// </summary>
		public static void DeleteItem(AppendToResult item)
		{
			TextWriter tw = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(tw);
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Delete");
			AppendToResultConverter.ToReferenceXml(item, xmlWriter);
			xmlWriter.WriteEndElement();

			MessageCompClient.MessageCompResponse response =
				SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(response.ReturnStr);
		}

		/// <summary>
		/// Builds Get requests. Every field set to true adds an empty element of the same name to
		/// the request, next to the object element; fields left false add nothing.
		/// </summary>
		public class AppendToResultQuery
		{
			public bool AppendToResult_ResultSet;
			public bool AppendToResult_Action;
			public bool Action_ActionItems;
			public bool ActionItem_Action;
			public bool AddDocCmt_Status;
			public bool AddDocCmt_Action;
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
			/// Fetches one item by ID. The follow elements are written inside
			/// AppendToResultReference before the ID element. The result is whatever FromXml makes
			/// of the reply root's first child: a full item, a reference stub, or null when the
			/// root is empty.
			/// </summary>
			public AppendToResult Execute(int ID)
			{
				TextWriter tw = new StringWriter();
				XmlTextWriter xmlWriter = new XmlTextWriter(tw);
				xmlWriter.WriteStartDocument();
				xmlWriter.WriteStartElement("Get");
				xmlWriter.WriteStartElement("AppendToResultReference");
				WriteFollow(xmlWriter);
				xmlWriter.WriteStartElement("ID");
				xmlWriter.WriteValue(ID);
				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();

				MessageCompClient.MessageCompResponse response =
					SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.XmlResolver = null;
				xmlDoc.LoadXml(response.ReturnStr);
				return AppendToResultConverter.FromXml(xmlDoc.DocumentElement.FirstChild);
			}
			/// <summary>
			/// Fetches without an ID. Each child node of the reply root becomes one list entry, an
			/// empty root gives an empty list, and a child with any other element name makes
			/// FromXml throw.
			/// </summary>
			public List<AppendToResult> Execute()
			{
				TextWriter tw = new StringWriter();
				XmlTextWriter xmlWriter = new XmlTextWriter(tw);
				xmlWriter.WriteStartDocument();
				xmlWriter.WriteStartElement("Get");
				xmlWriter.WriteStartElement("AppendToResult");
				WriteFollow(xmlWriter);
				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();

				MessageCompClient.MessageCompResponse response =
					SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.XmlResolver = null;
				xmlDoc.LoadXml(response.ReturnStr);
				List<AppendToResult> list = new List<AppendToResult>();
				foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
					list.Add(AppendToResultConverter.FromXml(node));
				return list;
			}
			/// <summary>
			/// Emits one empty element per true field, in the fixed order of the declarations. For
			/// example, with only Task_Process and Folder_Parent set, Folder_Parent is written
			/// first and Task_Process second.
			/// </summary>
			public void WriteFollow(XmlTextWriter xmlWriter)
			{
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
			public AppendToResultQuery() { }
		}

		public class AppendToResultConverter
		{
			/// <summary>
			/// A null item writes nothing and still returns true. Otherwise only the ID is written,
			/// wrapped in AppendToResultReference.
			/// </summary>
			public static bool ToReferenceXml(AppendToResult u, XmlWriter x)
			{
				if (u == null)
					return true;
				x.WriteStartElement("AppendToResultReference");
				x.WriteStartElement("ID");
				x.WriteValue(u.ID);
				x.WriteEndElement();
				x.WriteEndElement();
				return true;
			}
			/// <summary>
			/// Returns whether any member beyond the ID was written. The ID is always written for a
			/// non-reference item. omitAttribute names a member ("ResultSet" or "Action") to leave
			/// out. Example: ID 7 with only Append set to true produces AppendToResult, ID 7,
			/// Append "1", and returns true.
			/// </summary>
			public static bool ToXml(AppendToResult u, XmlWriter x, string omitAttribute = null)
			{
				if (u == null)
					return true;
				// Reference items never write their fields. The true returned here means
				// UpdateItem will still send a request for them.
				if (u.isReference)
					return ToReferenceXml(u, x);
				bool changed = false;
				x.WriteStartElement("AppendToResult");
				x.WriteStartElement("ID");
				x.WriteValue(u.ID);
				x.WriteEndElement();
				if (u.m_Append_changed)
				{
					changed = true;
					x.WriteStartElement("Append");
					// Booleans travel as "1" or "0"; FromXml reads them back with
					// Helper.ParseBool.
					if (u.Append)
						x.WriteValue("1");
					else
						x.WriteValue("0");
					x.WriteEndElement();
				}
				// The ResultSet is written when its own flag is raised or the attached object
				// reports Changed. Its XML is nested inside a ResultSet wrapper element.
				if (u.m_ResultSet_changed || (u.ResultSet != null && u.ResultSet.Changed))
				{
					// An omitted member does not set changed. If it was the only change, ToXml
					// returns false and UpdateItem sends nothing.
					if (omitAttribute != "ResultSet")
					{
						changed = true;
						x.WriteStartElement("ResultSet");
						ResultSet.ResultSetConverter.ToXml(u.ResultSet, x);
						x.WriteEndElement();
					}
				}
				// Same rule for the inherited Action member and its flag.
				if (u.m_Action_changed || (u.Action != null && u.Action.Changed))
				{
					if (omitAttribute != "Action")
					{
						changed = true;
						x.WriteStartElement("Action");
						ActionItems.Action.ActionConverter.ToXml(u.Action, x);
						x.WriteEndElement();
					}
				}
				x.WriteEndElement();
				return changed;
			}
			/// <summary>
			/// Builds a new instance from either element form. The full form reads the ID, Append,
			/// ResultSet and Action children, so a missing child makes the indexer return null and
			/// the access throw. FirstChild hands the nested converters the element inside each
			/// wrapper. All flags start false. A node with any other name throws.
			/// </summary>
			public static AppendToResult FromXml(XmlNode x)
			{
				if (x == null)
					return null;
				if (x.Name.Equals("AppendToResult"))
					return new AppendToResult()
					{
						ID = int.Parse(x["ID"].InnerText),
						m_Append = Helper.ParseBool(x["Append"].InnerText),
						m_Append_changed = false,
						m_ResultSet = ResultSet.ResultSetConverter.FromXml(x["ResultSet"].FirstChild),
						m_ResultSet_changed = false,
						m_Action = ActionItems.Action.ActionConverter.FromXml(x["Action"].FirstChild),
						m_Action_changed = false,
						isReference = false
					};
				if (x.Name.Equals("AppendToResultReference"))
					return new AppendToResult()
					{
						ID = int.Parse(x["ID"].InnerText),
						isReference = true
					};
				throw new Exception("XML Error");
			}
			/// <summary>
			/// Refreshes an existing instance in place and returns it. A null node returns null
			/// without touching u. The existing ResultSet and Action are handed to their converters
			/// along with the new XML.
			/// </summary>
			public static AppendToResult FromXml(AppendToResult u, XmlNode x)
			{
				if (x == null)
					return null;
				// With no instance to fill, falls back to creating a new one.
				if (u == null)
					return FromXml(x);
				if (x.Name.Equals("AppendToResult"))
				{
					u.ID = int.Parse(x["ID"].InnerText);
					u.m_Append = Helper.ParseBool(x["Append"].InnerText);
					u.m_Append_changed = false;
					u.m_ResultSet = ResultSet.ResultSetConverter.FromXml(u.m_ResultSet, x["ResultSet"].FirstChild);
					u.m_ResultSet_changed = false;
					u.m_Action = ActionItems.Action.ActionConverter.FromXml(u.m_Action, x["Action"].FirstChild);
					u.m_Action_changed = false;
					u.isReference = false;
					return u;
				}
				// The reference form updates only the ID and sets isReference. The other fields
				// keep their previous values.
				if (x.Name.Equals("AppendToResultReference"))
				{
					u.ID = int.Parse(x["ID"].InnerText);
					u.isReference = true;
					return u;
				}
				// For an unrecognised element, the node's inner text becomes the exception
				// message.
				throw new Exception(x.InnerText);
			}
		}
	}
}
