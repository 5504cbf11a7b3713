/*
 * Holds a research task whose properties each carry a "changed" flag, and moves it to and from a
 * remote store as XML. Setting a property raises its flag. Create, update and delete serialize the
 * item under a command root element and send the string through the message component's
 * ExecuteProcess. The converter's FromXml reads the reply back into the item and clears the flags.
 * ResearchTaskQuery builds "Get" requests with optional follow elements and turns the reply nodes
 * into tasks. All four request kinds pass the same command id, and only the root element name
 * differs.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using BusinessLogic;
using VelneZa;
using VelneZa.MessageCompClient;

namespace BusinessLogic.Tasks
{
    /// <summary>
    /// Each data property pairs a protected value field with a bool flag. The public setter always
    /// raises the flag; only the converter's FromXml methods and the Set* methods with
    /// changed=false lower it.
    /// </summary>
    public class ResearchTask
    {
		/// <summary>
		/// ID has no change flag. It is assigned only inside this class, by GetReference and the
		/// converter, so changing it never makes Changed true.
		/// </summary>
		public int ID { get; protected set; }
		/// <summary>
		/// When true, ToXml writes just the reference element with the ID, and the other fields are
		/// ignored.
		/// </summary>
		public bool isReference { get; set; }

		protected String m_Name;
        protected bool m_Name_changed;
		public String Name { 
			get { return m_Name;} 
			set { m_Name = value; 
		      	      m_Name_changed = true; 
			} 
		}

		protected Process m_Process;
		protected bool m_Process_changed;
		public Process Process { 
			get { return m_Process;} 
			set { m_Process = value; 
		      	      m_Process_changed = true; 
			} 
		}
		/// <summary>
		/// Unlike the property setter, this lets the caller decide the flag. Passing changed=false
		/// assigns a Process without it being sent on the next update.
		/// </summary>
		public void SetProcess(Process value, bool changed = true)
		{ m_Process = value; 
		  m_Process_changed = changed; 
		}

		protected DateTime m_LastModified;
		protected bool m_LastModified_changed;
		public DateTime LastModified { 
			get { return m_LastModified;} 
			set { m_LastModified = value; 
		      	      m_LastModified_changed = true; 
			} 
		}

		protected User m_LastModifiedUser;
		protected bool m_LastModifiedUser_changed;
		public User LastModifiedUser { 
			get { return m_LastModifiedUser;} 
			set { m_LastModifiedUser = value; 
		      	      m_LastModifiedUser_changed = true; 
			} 
		}
		public void SetLastModifiedUser(User value, bool changed = true)
		{ m_LastModifiedUser = value; 
		  m_LastModifiedUser_changed = changed; 
		}

		protected DateTime m_CreationDate;
		protected bool m_CreationDate_changed;
		public DateTime CreationDate { 
			get { return m_CreationDate;} 
			set { m_CreationDate = value; 
		      	      m_CreationDate_changed = true; 
			} 
		}

		protected User m_CreationUser;
		protected bool m_CreationUser_changed;
		public User CreationUser { 
			get { return m_CreationUser;} 
			set { m_CreationUser = value; 
		      	      m_CreationUser_changed = true; 
			} 
		}
		public void SetCreationUser(User value, bool changed = true)
		{ m_CreationUser = value; 
		  m_CreationUser_changed = changed; 
		}


		/// <summary>
		/// Ors only this object's own flags. Unlike ToXml, it does not look at Process.Changed or
		/// the users' Changed, so an edit inside a nested object is not reported here. A task
		/// freshly read by FromXml gives false; assigning Name then gives true.
		/// </summary>
		public virtual bool Changed
		{
			get {
				return
				m_Name_changed
				|| m_Process_changed
				|| m_LastModified_changed
				|| m_LastModifiedUser_changed
				|| m_CreationDate_changed
				|| m_CreationUser_changed
				;
			}
		}

		/// <summary>
		/// The returned instance has only ID and isReference set. All its flags are false, so its
		/// Changed is false and ToXml writes it as a reference.
		/// </summary>
		public virtual ResearchTask GetReference()
		{
			return new ResearchTask() { ID = ID, isReference = true };
		}


		/// <summary>
		/// Returns true if the list reports a change of its own or if any item's Changed is true,
		/// stopping at the first hit. An empty, unchanged list gives false.
		/// </summary>
		public static bool ListChanged(SList<ResearchTask> list)
		{
			if (list.Changed()) return true;
			
			foreach (ResearchTask item in list.GetItems())
			{
				if (item.Changed) return true;
			}
			return false;
		}

		/// <summary>
		/// Sends the item's changed fields wrapped in &lt;Create&gt;, then overwrites the item from
		/// the first child of the reply's root, which clears every flag. The bool from ToXml is not
		/// checked here, so a request holding only the ID is still sent. XmlResolver is set to null
		/// so that loading the reply resolves no external resources.
		/// </summary>
		public static void CreateItem(ResearchTask item)
		{
			System.IO.TextWriter stream = new System.IO.StringWriter();
			System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stream);
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Create");
			ResearchTaskConverter.ToXml(item, xmlWriter);
			xmlWriter.WriteEndElement();
			MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stream.ToString());
			XmlDocument doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.LoadXml(response.ReturnStr);
			ResearchTaskConverter.FromXml(item, doc.DocumentElement.FirstChild);
		}

		/// <summary>
		/// Builds an &lt;Update&gt; request and sends it only when ToXml reports at least one field
		/// beyond the ID. For an item with no raised flags and no changed nested objects, nothing
		/// is sent and the item stays as it is.
		/// </summary>
		public static void UpdateItem(ResearchTask item)
		{
			System.IO.TextWriter stream = new System.IO.StringWriter();
			System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stream);
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Update");
			if (ResearchTaskConverter.ToXml(item, xmlWriter))
			{
				xmlWriter.WriteEndElement();
				MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stream.ToString());
				XmlDocument doc = new XmlDocument();
				doc.XmlResolver = null;
				doc.LoadXml(response.ReturnStr);
				ResearchTaskConverter.FromXml(item, doc.DocumentElement.FirstChild);
			}
		}

		/// <summary>
		/// Sends only the reference (the ID) under &lt;Delete&gt;. The reply is parsed, so a
		/// malformed reply throws, but the item itself is left unchanged.
		/// </summary>
		public static void DeleteItem(ResearchTask item)
		{
			System.IO.TextWriter stream = new System.IO.StringWriter();
			System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stream);
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Delete");
			ResearchTaskConverter.ToReferenceXml(item, xmlWriter);
			xmlWriter.WriteEndElement();
			MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stream.ToString());
			XmlDocument doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.LoadXml(response.ReturnStr);
		}


        /// <summary>
        /// Static helpers that map ResearchTask to and from XML. Nested Process and User values are
        /// delegated to those types' own converters.
        /// </summary>
        public class ResearchTaskConverter
        {

			/// <summary>
			/// Writes
			/// &lt;ResearchTaskReference&gt;&lt;ID&gt;n&lt;/ID&gt;&lt;/ResearchTaskReference&gt;. A
			/// null task writes nothing and still returns true.
			/// </summary>
			public static bool ToReferenceXml(ResearchTask u, XmlWriter x)
			{
				if (u == null) return true; 

				x.WriteStartElement("ResearchTaskReference");
			x.WriteStartElement("ID");
			x.WriteValue(u.ID);
			x.WriteEndElement();
				x.WriteEndElement();
				return true; 
			}

			/// <summary>
			/// Always writes the ID and then each field whose flag is set. It returns true only if
			/// at least one such field was written. A null task or a reference returns true after
			/// writing nothing or only the reference. omitAttribute skips the nested element with
			/// that exact name, even if it changed.
			/// </summary>
			public static bool ToXml(ResearchTask u, XmlWriter x, String omitAttribute = null)
			{
				if (u == null) return true; 

				if (u.isReference)
				{
					return ToReferenceXml(u, x);
				}

				// Set by each written field. For a task with only ID and CreationDate changed, it
				// ends true and the output is <ResearchTask><ID/><CreationDate/></ResearchTask>.
				bool test_bool = false;
				x.WriteStartElement("ResearchTask");
			x.WriteStartElement("ID");
			x.WriteValue(u.ID);
			x.WriteEndElement();
				if (u.m_Name_changed) {
						test_bool = true;
						x.WriteStartElement("Name");
						
						x.WriteValue(u.Name);
						x.WriteEndElement();
				}
				// Nested objects are also written when their own flag is clear but the object
				// reports Changed. For example, an untouched Process reference whose inner data
				// was edited is still sent.
				if ((u.m_Process_changed || (u.Process != null && u.Process.Changed))) {
					if (omitAttribute != "Process")
					{
						test_bool = true;
						x.WriteStartElement("Process");
						Process.ProcessConverter.ToXml(u.Process, x);
						x.WriteEndElement();
					}
				}
				if (u.m_LastModified_changed) {
						test_bool = true;
						x.WriteStartElement("LastModified");
						
						// Dates go out as strings from Helper.DateTimeToStr, and FromXml reads
						// them back with Helper.ParseDateTime.
						x.WriteValue(BusinessLogic.Helper.DateTimeToStr(u.LastModified));
						x.WriteEndElement();
				}
				if ((u.m_LastModifiedUser_changed || (u.LastModifiedUser != null && u.LastModifiedUser.Changed))) {
					if (omitAttribute != "LastModifiedUser")
					{
						test_bool = true;
						x.WriteStartElement("LastModifiedUser");
						User.UserConverter.ToXml(u.LastModifiedUser, x);
						x.WriteEndElement();
					}
				}
				if (u.m_CreationDate_changed) {
						test_bool = true;
						x.WriteStartElement("CreationDate");
						
						x.WriteValue(BusinessLogic.Helper.DateTimeToStr(u.CreationDate));
						x.WriteEndElement();
				}
				if ((u.m_CreationUser_changed || (u.CreationUser != null && u.CreationUser.Changed))) {
					if (omitAttribute != "CreationUser")
					{
						test_bool = true;
						x.WriteStartElement("CreationUser");
						User.UserConverter.ToXml(u.CreationUser, x);
						x.WriteEndElement();
					}
				}
				x.WriteEndElement();
				return test_bool;
			}

			/// <summary>
			/// Creates a new task from a node. A full "ResearchTask" node must contain every child
			/// element; a missing one makes x[...] null and the access throws. All flags start
			/// false because the object mirrors the received data. A reference node yields only the
			/// ID. Any other element name throws, and a null node returns null.
			/// </summary>
			public static ResearchTask FromXml(System.Xml.XmlNode x)
			{
				if (x == null) return null;
			if (x.Name.Equals("ResearchTask")) {  
				return new ResearchTask()
				{ID = Int32.Parse(x["ID"].InnerText),
					m_Name = x["Name"].InnerText,
					m_Name_changed = false,
					m_Process = Process.ProcessConverter.FromXml(x["Process"].FirstChild),
					m_Process_changed = false,
					m_LastModified = BusinessLogic.Helper.ParseDateTime(x["LastModified"].InnerText),
					m_LastModified_changed = false,
					m_LastModifiedUser = User.UserConverter.FromXml(x["LastModifiedUser"].FirstChild),
					m_LastModifiedUser_changed = false,
					m_CreationDate = BusinessLogic.Helper.ParseDateTime(x["CreationDate"].InnerText),
					m_CreationDate_changed = false,
					m_CreationUser = User.UserConverter.FromXml(x["CreationUser"].FirstChild),
					m_CreationUser_changed = false,
				isReference = false };
			}
			if (x.Name.Equals("ResearchTaskReference")) {
				return new ResearchTask() {
					ID = Int32.Parse(x["ID"].InnerText),
				isReference = true};
			}
			
			throw new Exception("XML Error");
			}

			/// <summary>
			/// Fills an existing task in place and returns it. Nested values are passed to the
			/// in-place overloads together with the current nested objects. A null node returns
			/// null and leaves u untouched, while a null u falls back to creating a new task.
			/// </summary>
			public static ResearchTask FromXml(ResearchTask u, System.Xml.XmlNode x)
			{
				if (x == null) return null;
				if (u == null) return FromXml(x);
			if (x.Name.Equals("ResearchTask")) {  
				u.ID = Int32.Parse(x["ID"].InnerText);
					u.m_Name = x["Name"].InnerText;
					u.m_Name_changed = false;
					u.m_Process = Process.ProcessConverter.FromXml(u.m_Process, x["Process"].FirstChild);
					u.m_Process_changed = false;
					u.m_LastModified = BusinessLogic.Helper.ParseDateTime(x["LastModified"].InnerText);
					u.m_LastModified_changed = false;
					u.m_LastModifiedUser = User.UserConverter.FromXml(u.m_LastModifiedUser, x["LastModifiedUser"].FirstChild);
					u.m_LastModifiedUser_changed = false;
					u.m_CreationDate = BusinessLogic.Helper.ParseDateTime(x["CreationDate"].InnerText);
					u.m_CreationDate_changed = false;
					u.m_CreationUser = User.UserConverter.FromXml(u.m_CreationUser, x["CreationUser"].FirstChild);
					u.m_CreationUser_changed = false;
					// Reading a full node turns a former reference into a full object again.
					u.isReference = false;
				return u;
			} 
			// For a reference node only ID and isReference are replaced. The other fields and
			// their flags keep their previous values.
			if (x.Name.Equals("ResearchTaskReference")) {
				u.ID = Int32.Parse(x["ID"].InnerText);
				u.isReference = true;
				return u;
			}
			
			// Unlike the single-argument overload, this throws with the node's inner text as the
			// message.
			throw new Exception(x.InnerText);
			}

		}	
                
        /// <summary>
        /// Query options. Each true flag is sent as an empty element of the same name inside the
        /// request.
        /// </summary>
        public class ResearchTaskQuery
        {
			public bool ResearchTask_Process;
			public bool Process_Tasks;
			public bool Task_CreatedBy;
			public bool User_Company;
			public bool User_Networks;
			public bool Network_User;
			public bool Task_LastModifiedBy;
			public bool Task_AvailableStatus;
			public bool Task_Process;
			public bool Process_ResearchTasks;
			public bool ResearchTask_LastModifiedUser;
			public bool ResearchTask_CreationUser;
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
			/// Request shape: &lt;Get&gt;&lt;ResearchTaskReference&gt;follow
			/// elements&lt;ID&gt;n&lt;/ID&gt;&lt;/ResearchTaskReference&gt;&lt;/Get&gt;. It returns
			/// the first child of the reply root converted to a new task, or null if the root has
			/// no child.
			/// </summary>
			public ResearchTask Execute(int ID)
			{
				System.IO.TextWriter stream = new System.IO.StringWriter();
                System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stream);
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("ResearchTaskReference");
                WriteFollow(xmlWriter);
                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();

                MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stream.ToString());
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
                return ResearchTaskConverter.FromXml(doc.DocumentElement.FirstChild);
			}

			/// <summary>
			/// Asks for all tasks with &lt;Get&gt;&lt;ResearchTask&gt;follow
			/// elements&lt;/ResearchTask&gt;&lt;/Get&gt;. Each child of the reply root becomes one
			/// new task. An empty root gives an empty list, and a child with another element name
			/// throws.
			/// </summary>
			public List<ResearchTask> Execute()
			{
				System.IO.TextWriter stream = new System.IO.StringWriter();
                System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stream);
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("ResearchTask");
                WriteFollow(xmlWriter);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();

                MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stream.ToString());
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
				List<ResearchTask> list = new List<ResearchTask>();
				foreach (XmlNode item in doc.DocumentElement.ChildNodes)
				{
					list.Add(ResearchTaskConverter.FromXml(item));
				}
                return list;
			}

			/// <summary>
			/// Must be called while a request element is open, because it writes child elements
			/// into it. The flags are emitted in this fixed order. For example,
			/// ResearchTask_Process and Task_Items set to true write &lt;ResearchTask_Process
			/// /&gt;&lt;Task_Items /&gt;.
			/// </summary>
			public void WriteFollow(System.Xml.XmlTextWriter xmlWriter)
			{
				if (ResearchTask_Process)
				{
					xmlWriter.WriteStartElement("ResearchTask_Process");
					xmlWriter.WriteEndElement();
				}

				if (Process_Tasks)
				{
					xmlWriter.WriteStartElement("Process_Tasks");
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

				if (Process_ResearchTasks)
				{
					xmlWriter.WriteStartElement("Process_ResearchTasks");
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

				if (Task_Events)
				{
					xmlWriter.WriteStartElement("Task_Events");
					xmlWriter.WriteEndElement();
				}

				if (TaskFolderEvent_Task)
				{
					xmlWriter.WriteStartElement("TaskFolderEvent_Task");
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

				// A flag added to this class is sent only if it also gets a matching block here.
				if (SetAddField_Action)
				{
					xmlWriter.WriteStartElement("SetAddField_Action");
					xmlWriter.WriteEndElement();
				}

			}

			
		}

	}

}
