/*
 * Keeps a folder link record client-side, tracks which of its fields were edited, and moves it to
 * and from XML messages. Each value field has a matching changed flag. Property setters raise that
 * flag, and reading a reply clears it. FolderLinkConverter uses the flags to write only edited
 * fields, or writes just the ID for a reference. CreateItem, UpdateItem and DeleteItem wrap that
 * XML in a request, send it through SimpleInterface.GetMessageCompObject().ExecuteProcess, and
 * read the reply's first element back into the same object. FolderLinkQuery builds "Get" requests
 * whose follow elements come from its public flags, and parses the reply into one link or a list.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using VelneZa;
using System.IO;

namespace BusinessLogic
{

	/// <summary>
	/// Each value field is paired with a changed flag. ToXml writes only flagged fields, so an
	/// update request carries just the fields edited since the object was last read from XML.
	/// </summary>
	public class FolderLink
	{
		/// <summary>
		/// A flag is raised by its public setter and cleared by both FromXml overloads. A freshly
		/// constructed object starts with every flag false.
		/// </summary>
		protected Folder m_Segment;
		protected Boolean m_Segment_changed;
		protected String m_Title;
		protected Boolean m_Title_changed;
		protected User m_CreatedUser;
		protected Boolean m_CreatedUser_changed;
		protected User m_LastModifiedUser;
		protected Boolean m_LastModifiedUser_changed;
		protected DateTime m_Created;
		protected Boolean m_Created_changed;
		protected DateTime m_LastModified;
		protected Boolean m_LastModified_changed;
		protected String m_Info;
		protected Boolean m_Info_changed;
		protected String m_Destination;
		protected Boolean m_Destination_changed;

		/// <summary>
		/// ID can only be set inside this class, through GetReference or either FromXml. A new item
		/// keeps 0 until CreateItem copies the ID from the reply.
		/// </summary>
		public int ID
		{
			get;
			protected set;
		}

		/// <summary>
		/// When true, ToXml ignores every field and flag and writes only the ID as a
		/// FolderLinkReference element. FromXml sets it from the element name it reads.
		/// </summary>
		public Boolean isReference
		{
			get;
			set;
		}

		/// <summary>
		/// The setter raises the flag even if the same Folder is assigned again. Use SetSegment to
		/// assign without marking a change.
		/// </summary>
		public Folder Segment
		{
			get
			{
				return m_Segment;
			}
			set
			{
				m_Segment = value;
				m_Segment_changed = true;
			}
		}

		/// <summary>
		/// With changed = false the value is stored but ToXml will not send it, unless the Folder
		/// itself reports Changed.
		/// </summary>
		public void SetSegment(Folder value, Boolean changed = true)
		{
			m_Segment = value;
			m_Segment_changed = changed;
		}

		public String Title
		{
			get
			{
				return m_Title;
			}
			set
			{
				m_Title = value;
				m_Title_changed = true;
			}
		}

		public User CreatedUser
		{
			get
			{
				return m_CreatedUser;
			}
			set
			{
				m_CreatedUser = value;
				m_CreatedUser_changed = true;
			}
		}

		/// <summary>
		/// Same as SetSegment: passing false assigns the user without making it part of the next
		/// update.
		/// </summary>
		public void SetCreatedUser(User value, Boolean changed = true)
		{
			m_CreatedUser = value;
			m_CreatedUser_changed = changed;
		}

		public User LastModifiedUser
		{
			get
			{
				return m_LastModifiedUser;
			}
			set
			{
				m_LastModifiedUser = value;
				m_LastModifiedUser_changed = true;
			}
		}

		public void SetLastModifiedUser(User value, Boolean changed = true)
		{
			m_LastModifiedUser = value;
			m_LastModifiedUser_changed = changed;
		}

		/// <summary>
		/// Created and LastModified have no Set* variant, so any assignment marks them for the next
		/// ToXml.
		/// </summary>
		public DateTime Created
		{
			get
			{
				return m_Created;
			}
			set
			{
				m_Created = value;
				m_Created_changed = true;
			}
		}

		public DateTime LastModified
		{
			get
			{
				return m_LastModified;
			}
			set
			{
				m_LastModified = value;
				m_LastModified_changed = true;
			}
		}

		public String Info
		{
			get
			{
				return m_Info;
			}
			set
			{
				m_Info = value;
				m_Info_changed = true;
			}
		}

		public String Destination
		{
			get
			{
				return m_Destination;
			}
			set
			{
				m_Destination = value;
				m_Destination_changed = true;
			}
		}

		/// <summary>
		/// Leaves ID at 0, isReference false and all changed flags false. Fields are only sent once
		/// they are assigned through their properties.
		/// </summary>
		public  FolderLink()
		{
		}

		/// <summary>
		/// Combines only this object's own flags. Unlike ToXml, it does not look at Segment.Changed
		/// or the users' Changed. So an edit inside a nested Folder or User leaves this false, even
		/// though ToXml would still write it.
		/// </summary>
		public virtual Boolean Changed
		{
			get
			{
				return m_Segment_changed
					|| m_Title_changed
					|| m_CreatedUser_changed
					|| m_LastModifiedUser_changed
					|| m_Created_changed
					|| m_LastModified_changed
					|| m_Info_changed
					|| m_Destination_changed
				;
			}
		}

		/// <summary>
		/// Returns a new object carrying only the ID, with isReference true. Serialising it yields
		/// a FolderLinkReference element instead of the full record. This object itself is not
		/// altered.
		/// </summary>
		public virtual FolderLink GetReference()
		{
			return new FolderLink
			{
				ID = ID
				,isReference = true
			};
		}

		/// <summary>
		/// True if the list reports its own change (list.Changed()) or if any item's Changed is
		/// true. It stops at the first hit. An unchanged empty list gives false.
		/// </summary>
		public static Boolean ListChanged(SList<FolderLink> list)
		{
			if (list.Changed())
			{
				return true;
			}
			foreach (FolderLink item in list.GetItems())
			{
				if (item.Changed)
				{
					return true;
				};
			};
			return false;
		}

		/// <summary>
		/// The return value of ToXml is not checked, so a request is sent even when no field is
		/// flagged. The reply's root's first child is then read into the same instance, which sets
		/// ID and clears every changed flag.
		/// </summary>
		public static void CreateItem(FolderLink item)
		{
			TextWriter sw = new StringWriter();
			// The XML text goes into the StringWriter and is read back with sw.ToString() once the
			// root element is closed.
			XmlTextWriter xw = new XmlTextWriter(sw);
			xw.WriteStartDocument();
			xw.WriteStartElement("Create");
			FolderLink.FolderLinkConverter.ToXml(item, xw);
			xw.WriteEndElement();
			MessageCompClient.MessageCompResponse res = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
			XmlDocument xDoc = new XmlDocument();
			xDoc.LoadXml(res.ReturnStr);
			FolderLink.FolderLinkConverter.FromXml(item, xDoc.DocumentElement.FirstChild);
		}

		/// <summary>
		/// A request is only sent when ToXml reports that at least one field was written. Example:
		/// an item with ID 5 and only Title edited writes ID and Title, returns true, and is sent.
		/// With no flags set, only ID is written, ToXml returns false, and the request is never
		/// sent. A reference item always returns true, so it is always sent.
		/// </summary>
		public static void UpdateItem(FolderLink item)
		{
			TextWriter sw = new StringWriter();
			XmlTextWriter xw = new XmlTextWriter(sw);
			xw.WriteStartDocument();
			xw.WriteStartElement("Update");
			if (FolderLink.FolderLinkConverter.ToXml(item, xw))
			{
				xw.WriteEndElement();
				MessageCompClient.MessageCompResponse res = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
				XmlDocument xDoc = new XmlDocument();
				xDoc.LoadXml(res.ReturnStr);
				FolderLink.FolderLinkConverter.FromXml(item, xDoc.DocumentElement.FirstChild);
			}
		}

		/// <summary>
		/// Only the ID goes out, as a FolderLinkReference inside "Delete". The reply is parsed but
		/// never applied, so the item's fields and flags stay as they were. LoadXml throws if the
		/// reply is not well-formed XML.
		/// </summary>
		public static void DeleteItem(FolderLink item)
		{
			TextWriter sw = new StringWriter();
			XmlTextWriter xw = new XmlTextWriter(sw);
			xw.WriteStartDocument();
			xw.WriteStartElement("Delete");
			FolderLink.FolderLinkConverter.ToReferenceXml(item, xw);
			xw.WriteEndElement();
			MessageCompClient.MessageCompResponse res = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
			XmlDocument xDoc = new XmlDocument();
			xDoc.LoadXml(res.ReturnStr);
		}

		public class FolderLinkConverter
		{

			/// <summary>
			/// A null item writes nothing. In every case the result is true, so a caller cannot
			/// tell a null from a written reference.
			/// </summary>
			public static Boolean ToReferenceXml(FolderLink u, XmlWriter x)
			{
				if (u == null)
				{
					return true;
				}
				x.WriteStartElement("FolderLinkReference");
				x.WriteStartElement("ID");
				x.WriteValue(u.ID);
				x.WriteEndElement();
				x.WriteEndElement();
				return true;
			}

			/// <summary>
			/// The ID is always written. Each other field is written only when its flag is set.
			/// Segment and the two users are also written when their own object reports Changed,
			/// unless omitAttribute names that field. Title, Created, LastModified, Info and
			/// Destination cannot be omitted. The result tells whether any element beyond ID was
			/// written. A null item gives true with nothing written.
			/// </summary>
			public static Boolean ToXml(FolderLink u, XmlWriter x, String omitAttribute = null)
			{
				if (u == null)
				{
					return true;
				}
				if (u.isReference)
				{
					return ToReferenceXml(u, x);
				}
				Boolean wrote = false;
				x.WriteStartElement("FolderLink");
				x.WriteStartElement("ID");
				x.WriteValue(u.ID);
				x.WriteEndElement();
				// && binds tighter than ||, so the test is: flag set, or (Segment not null and
				// Segment.Changed). Example: Segment loaded unchanged but a folder field later
				// edited gives false || (true && true), so Segment is written.
				if (u.m_Segment_changed || u.Segment != null &&  u.Segment.Changed) { 
					if (omitAttribute != "Segment") { 
						wrote = true;
						x.WriteStartElement("Segment");
						// The nested Folder is serialised by its own converter inside the Segment
						// element. FromXml later reads it back from that element's first child.
						Folder.FolderConverter.ToXml(u.Segment, x);
						x.WriteEndElement();
					}
				}
				if (u.m_Title_changed) { 
					wrote = true;
					x.WriteStartElement("Title");
					x.WriteValue(u.Title);
					x.WriteEndElement();
				}
				if (u.m_CreatedUser_changed || u.CreatedUser != null &&  u.CreatedUser.Changed) { 
					if (omitAttribute != "CreatedUser") { 
						wrote = true;
						x.WriteStartElement("CreatedUser");
						// The user's own converter writes its element inside CreatedUser, matching
						// the FirstChild read in FromXml.
						User.UserConverter.ToXml(u.CreatedUser, x);
						x.WriteEndElement();
					}
				}
				if (u.m_LastModifiedUser_changed || u.LastModifiedUser != null &&  u.LastModifiedUser.Changed) { 
					if (omitAttribute != "LastModifiedUser") { 
						wrote = true;
						x.WriteStartElement("LastModifiedUser");
						User.UserConverter.ToXml(u.LastModifiedUser, x);
						x.WriteEndElement();
					}
				}
				if (u.m_Created_changed) { 
					wrote = true;
					x.WriteStartElement("Created");
					// Dates go through Helper.DateTimeToStr, and FromXml reads them with
					// Helper.ParseDateTime. Both must keep the same format.
					x.WriteValue(Helper.DateTimeToStr(u.Created));
					x.WriteEndElement();
				}
				if (u.m_LastModified_changed) { 
					wrote = true;
					x.WriteStartElement("LastModified");
					x.WriteValue(Helper.DateTimeToStr(u.LastModified));
					x.WriteEndElement();
				}
				if (u.m_Info_changed) { 
					wrote = true;
					x.WriteStartElement("Info");
					x.WriteValue(u.Info);
					x.WriteEndElement();
				}
				if (u.m_Destination_changed) { 
					wrote = true;
					x.WriteStartElement("Destination");
					x.WriteValue(u.Destination);
					x.WriteEndElement();
				}
				x.WriteEndElement();
				return wrote;
			}

			/// <summary>
			/// Builds a new object from a FolderLink or FolderLinkReference element, and returns
			/// null for a null node. A full element must contain all eight child elements. A
			/// missing one makes x[...] null, and .InnerText or .FirstChild then throws. Any other
			/// element name throws "XML Error".
			/// </summary>
			public static FolderLink FromXml(XmlNode x)
			{
				if (x == null)
				{
					return null;
				}
				if (x.Name.Equals("FolderLink"))
				{
					// The nested converter class can reach the protected fields and the ID setter,
					// so the object is filled directly. Every flag is set to false, which means a
					// fresh read counts as unchanged.
					return new FolderLink
					{
						ID = Int32.Parse(x["ID"].InnerText)
						,m_Segment = Folder.FolderConverter.FromXml(x["Segment"].FirstChild)
						,m_Segment_changed = false
						,m_Title = x["Title"].InnerText
						,m_Title_changed = false
						,m_CreatedUser = User.UserConverter.FromXml(x["CreatedUser"].FirstChild)
						,m_CreatedUser_changed = false
						,m_LastModifiedUser = User.UserConverter.FromXml(x["LastModifiedUser"].FirstChild)
						,m_LastModifiedUser_changed = false
						,m_Created = Helper.ParseDateTime(x["Created"].InnerText)
						,m_Created_changed = false
						,m_LastModified = Helper.ParseDateTime(x["LastModified"].InnerText)
						,m_LastModified_changed = false
						,m_Info = x["Info"].InnerText
						,m_Info_changed = false
						,m_Destination = x["Destination"].InnerText
						,m_Destination_changed = false
						,isReference = false
					};
				}
				else if (x.Name.Equals("FolderLinkReference"))
				{
					// A reference carries only the ID. Every other field keeps its default and
					// every flag stays false.
					return new FolderLink
					{
						ID = Int32.Parse(x["ID"].InnerText)
						,isReference = true
					};
				}
				throw new Exception("XML Error");
			}

			/// <summary>
			/// Reads into the existing instance so references held elsewhere stay valid. A null
			/// node returns null and leaves u untouched. A null u falls back to the one-argument
			/// overload and returns a new object.
			/// </summary>
			public static FolderLink FromXml(FolderLink u, XmlNode x)
			{
				if (x == null)
				{
					return null;
				}
				if (u == null)
				{
					return FolderLink.FolderLinkConverter.FromXml(x);
				}
				if (x.Name.Equals("FolderLink"))
				{
					u.ID = Int32.Parse(x["ID"].InnerText);
					// The existing Folder and User objects are passed to their converters so they
					// can be updated rather than replaced.
					u.m_Segment = Folder.FolderConverter.FromXml(u.m_Segment, x["Segment"].FirstChild);
					u.m_Segment_changed = false;
					u.m_Title = x["Title"].InnerText;
					u.m_Title_changed = false;
					u.m_CreatedUser = User.UserConverter.FromXml(u.m_CreatedUser, x["CreatedUser"].FirstChild);
					u.m_CreatedUser_changed = false;
					u.m_LastModifiedUser = User.UserConverter.FromXml(u.m_LastModifiedUser, x["LastModifiedUser"].FirstChild);
					u.m_LastModifiedUser_changed = false;
					// Every flag is cleared right after its value is read. After this, Changed is
					// false and a following UpdateItem sends nothing until a property is set
					// again.
					u.m_Created = Helper.ParseDateTime(x["Created"].InnerText);
					u.m_Created_changed = false;
					u.m_LastModified = Helper.ParseDateTime(x["LastModified"].InnerText);
					u.m_LastModified_changed = false;
					u.m_Info = x["Info"].InnerText;
					u.m_Info_changed = false;
					u.m_Destination = x["Destination"].InnerText;
					u.m_Destination_changed = false;
					u.isReference = false;
					return u;
				}
				else if (x.Name.Equals("FolderLinkReference"))
				{
					// Only ID and isReference change. The other fields keep their earlier values,
					// and so do their changed flags.
					u.ID = Int32.Parse(x["ID"].InnerText);
					u.isReference = true;
					return u;
				}
				// Unlike the one-argument overload, the exception message here is the node's inner
				// text.
				throw new Exception(x.InnerText);
			}

		}


		/// <summary>
		/// Each public flag that is true adds an empty element with the same name to a Get request.
		/// Every flag defaults to false, so a new query sends no follow elements.
		/// </summary>
		public class FolderLinkQuery
		{
			public Boolean FolderLink_Segment;
			public Boolean Folder_Parent;
			public Boolean Folder_SubFolders;
			public Boolean Folder_Events;
			public Boolean TaskFolderEvent_Task;
			public Boolean Task_CreatedBy;
			public Boolean User_Company;
			public Boolean User_Networks;
			public Boolean Network_User;
			public Boolean Task_LastModifiedBy;
			public Boolean Task_AvailableStatus;
			public Boolean Task_Process;
			public Boolean Process_Tasks;
			public Boolean Task_Events;
			public Boolean TaskFolderEvent_CmtStat;
			public Boolean TaskFolderEvent_Status;
			public Boolean TaskFolderEvent_Folder;
			public Boolean TaskFolderEvent_Action;
			public Boolean Action_ActionItems;
			public Boolean ActionItem_Action;
			public Boolean AddDocCmt_Status;
			public Boolean AddDocCmt_Action;
			public Boolean AppendToResult_ResultSet;
			public Boolean AppendToResult_Action;
			public Boolean AssignToFolder_Folder;
			public Boolean AssignToFolder_Action;
			public Boolean AssignToTask_Task;
			public Boolean Task_Items;
			public Boolean TaskItem_Status;
			public Boolean Task_UserItems;
			public Boolean UserTaskItem_CreationUser;
			public Boolean UserTaskItem_LastModifiedUser;
			public Boolean UserTaskItem_Status;
			public Boolean AssignToTask_InitialStatus;
			public Boolean AssignToTask_Groups;
			public Boolean ProjectGroup_Project;
			public Boolean Project_Owner;
			public Boolean Project_Groups;
			public Boolean AssignToTask_Action;
			public Boolean SendMail_MailTemplate;
			public Boolean SendMail_Action;
			public Boolean SendMailToUser_MailTemplate;
			public Boolean SendMailToUser_User;
			public Boolean SendMailToUser_Action;
			public Boolean SetAddField_Field;
			public Boolean SetAddField_Action;
			public Boolean Process_ResearchTasks;
			public Boolean ResearchTask_Process;
			public Boolean ResearchTask_LastModifiedUser;
			public Boolean ResearchTask_CreationUser;
			public Boolean FolderLink_CreatedUser;
			public Boolean FolderLink_LastModifiedUser;

			/// <summary>
			/// Sends Get &gt; FolderLinkReference, with the follow elements placed before the ID
			/// element. The reply's root's first child becomes the result: a full object, a
			/// reference, or null if the root has no children.
			/// </summary>
			public FolderLink Execute(int ID)
			{
				TextWriter sw = new StringWriter();
				XmlTextWriter xw = new XmlTextWriter(sw);
				xw.WriteStartDocument();
				xw.WriteStartElement("Get");
				xw.WriteStartElement("FolderLinkReference");
				// WriteFollow must run while FolderLinkReference is still open, so the follow
				// elements become its children.
				WriteFollow(xw);
				xw.WriteStartElement("ID");
				xw.WriteValue(ID);
				xw.WriteEndElement();
				xw.WriteEndElement();
				xw.WriteEndElement();
				MessageCompClient.MessageCompResponse res = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
				XmlDocument xDoc = new XmlDocument();
				xDoc.LoadXml(res.ReturnStr);
				return FolderLink.FolderLinkConverter.FromXml(xDoc.DocumentElement.FirstChild);
			}

			/// <summary>
			/// Sends Get &gt; FolderLink with follow elements but no ID. Each child of the reply
			/// root goes through the one-argument FromXml. An empty root gives an empty list, and a
			/// child with any other element name throws.
			/// </summary>
			public List<FolderLink> Execute()
			{
				TextWriter sw = new StringWriter();
				XmlTextWriter xw = new XmlTextWriter(sw);
				xw.WriteStartDocument();
				xw.WriteStartElement("Get");
				xw.WriteStartElement("FolderLink");
				WriteFollow(xw);
				xw.WriteEndElement();
				xw.WriteEndElement();
				MessageCompClient.MessageCompResponse res = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
				XmlDocument xDoc = new XmlDocument();
				xDoc.LoadXml(res.ReturnStr);
				List<FolderLink> list = new List<FolderLink>();
				foreach (XmlNode node in xDoc.DocumentElement.ChildNodes)
				{
					list.Add(FolderLink.FolderLinkConverter.FromXml(node));
				}
				return list;
			}

			/// <summary>
			/// Writes one empty element per true flag, always in declaration order, named exactly
			/// after the flag. The caller must have an element open, since these become its
			/// children.
			/// </summary>
			public void WriteFollow(XmlTextWriter xmlWriter)
			{
				if (FolderLink_Segment)
				{
					xmlWriter.WriteStartElement("FolderLink_Segment");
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
				if (FolderLink_CreatedUser)
				{
					xmlWriter.WriteStartElement("FolderLink_CreatedUser");
					xmlWriter.WriteEndElement();
				}
				// FolderLink_CreatedUser and FolderLink_LastModifiedUser are written last,
				// matching their declaration order.
				if (FolderLink_LastModifiedUser)
				{
					xmlWriter.WriteStartElement("FolderLink_LastModifiedUser");
					xmlWriter.WriteEndElement();
				}
			}
		}
	}

}
