/*
 * Models an assignment that links a task, project, user and document, together with tracked
 * metadata, and exchanges it as XML through the message component. The four link properties form
 * the key: they are written in reference form and have no change flags. CreationUser,
 * CreationTime, LastModified, LastModifiedUser, Status and statcmt each carry a flag that their
 * setters raise and FromXml clears. ToXml writes the key plus flagged fields, nesting full User
 * and TaskStatus records, and FromXml either rebuilds an item from a reply or refreshes one. The
 * query type builds Get requests and can add marker elements selected by its boolean fields.
 */
using System;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using VelneZa.MessageCompClient;
using BusinessLogic.Project;

namespace BusinessLogic.Tasks {
public class UserTaskItem {
	/// <summary>
	/// The key properties are plain auto-properties, so assigning them never affects Changed or
	/// what ToXml treats as an edit.
	/// </summary>
	public Task Task { get; set; }

	public void SetTask(Task value, bool changed = true) {
		this.Task = value;
	}


	public BusinessLogic.Project.Project Project { get; set; }

	public void SetProject(BusinessLogic.Project.Project value, bool changed = true) {
		this.Project = value;
	}


	public User User { get; set; }

	public void SetUser(User value, bool changed = true) {
		this.User = value;
	}


	public Document Document { get; set; }

	public void SetDocument(Document value, bool changed = true) {
		this.Document = value;
	}



	protected User m_CreationUser;
	protected bool m_CreationUser_changed;
	public User CreationUser { 
		get { return m_CreationUser; }
		set {
			m_CreationUser = value;
			m_CreationUser_changed = true;
		} 
	}

	/// <summary>
	/// Unlike the CreationUser setter, this method lets the caller choose the flag. Passing false
	/// stores a value without marking it for the next ToXml.
	/// </summary>
	public void SetCreationUser(User value, bool changed = true) {
		m_CreationUser = value;
		m_CreationUser_changed = changed;
	}


	/// <summary>
	/// Written with Helper.DateTimeToStr and read back with Helper.ParseDateTime. There is no Set
	/// method for it, so every assignment marks it changed.
	/// </summary>
	protected DateTime m_CreationTime;
	protected bool m_CreationTime_changed;
	public DateTime CreationTime { 
		get { return m_CreationTime; }
		set {
			m_CreationTime = value;
			m_CreationTime_changed = true;
		} 
	}

	protected DateTime m_LastModified;
	protected bool m_LastModified_changed;
	public DateTime LastModified { 
		get { return m_LastModified; }
		set {
			m_LastModified = value;
			m_LastModified_changed = true;
		} 
	}

	protected User m_LastModifiedUser;
	protected bool m_LastModifiedUser_changed;
	public User LastModifiedUser { 
		get { return m_LastModifiedUser; }
		set {
			m_LastModifiedUser = value;
			m_LastModifiedUser_changed = true;
		} 
	}

	public void SetLastModifiedUser(User value, bool changed = true) {
		m_LastModifiedUser = value;
		m_LastModifiedUser_changed = changed;
	}


	/// <summary>
	/// Besides its own flag, Status counts as an edit in ToXml when the TaskStatus object reports
	/// its own changes.
	/// </summary>
	protected TaskStatus m_Status;
	protected bool m_Status_changed;
	public TaskStatus Status { 
		get { return m_Status; }
		set {
			m_Status = value;
			m_Status_changed = true;
		} 
	}

	public void SetStatus(TaskStatus value, bool changed = true) {
		m_Status = value;
		m_Status_changed = changed;
	}


	protected String m_statcmt;
	protected bool m_statcmt_changed;
	public String statcmt { 
		get { return m_statcmt; }
		set {
			m_statcmt = value;
			m_statcmt_changed = true;
		} 
	}



	/// <summary>
	/// When true, ToXml writes only the four key references and skips every tracked field.
	/// </summary>
	public bool isReference { get; set; }

	public UserTaskItem() {
	}

	/// <summary>
	/// Only the six flags count. An item whose CreationUser, LastModifiedUser or Status object was
	/// edited in place reports false here, even though ToXml would still write that nested record.
	/// Changes to the key never count.
	/// </summary>
	public virtual bool Changed {
		get {
			return false
			|| m_CreationUser_changed
			|| m_CreationTime_changed
			|| m_LastModified_changed
			|| m_LastModifiedUser_changed
			|| m_Status_changed
			|| m_statcmt_changed;
		}
	}

	/// <summary>
	/// The new item holds the four key values and has isReference set; all tracked fields stay at
	/// their defaults and unflagged.
	/// </summary>
	public virtual UserTaskItem GetReference() {
		UserTaskItem item = new UserTaskItem();
		item.Task = Task;
		item.Project = Project;
		item.User = User;
		item.Document = Document;
		item.isReference = true;
		return item;
	}

	/// <summary>
	/// Returns true if the list reports its own change or any item's Changed is true. Edits inside
	/// nested records, which only ToXml notices, are not detected here.
	/// </summary>
	public static bool ListChanged(SList<UserTaskItem> list) {
		if (list.Changed()) {
			return true;
		}

		foreach (UserTaskItem item in list.GetItems()) {
			if (item.Changed) {
				return true;
			}
		}

		return false;
	}

	public class UserTaskItemConverter {
		/// <summary>
		/// A null item writes nothing and returns true. Otherwise the four keys are written in the
		/// fixed order Task, Project, User, Document, each in its own wrapper element and through
		/// its own type's reference converter.
		/// </summary>
		public static bool ToReferenceXml(UserTaskItem u, XmlWriter x) {
			if (u == null) {
				return true;
			}
	
				x.WriteStartElement("UserTaskItemReference");
				x.WriteStartElement("Task");
				BusinessLogic.Tasks.Task.TaskConverter.ToReferenceXml(u.Task, x);
				x.WriteEndElement();
				x.WriteStartElement("Project");
				BusinessLogic.Project.Project.ProjectConverter.ToReferenceXml(u.Project, x);
				x.WriteEndElement();
				x.WriteStartElement("User");
				BusinessLogic.User.UserConverter.ToReferenceXml(u.User, x);
				x.WriteEndElement();
				x.WriteStartElement("Document");
				BusinessLogic.Document.DocumentConverter.ToReferenceXml(u.Document, x);
				x.WriteEndElement();
				x.WriteEndElement();
	
			return true;
		}
	
		/// <summary>
		/// For a non-null item that is not a reference, the key wrappers are written first and do
		/// not affect the result. A nested record is written when its flag is set or it reports its
		/// own changes, unless omitAttribute names it, and an omitted field does not set
		/// hasChanges. Example: if only Status was edited in place and omitAttribute is "Status",
		/// only the key is written and the result is false.
		/// </summary>
		public static bool ToXml(UserTaskItem u, XmlWriter x, string omitAttribute = null) {
			if (u == null) {
				return true;
			}
	
			if (u.isReference) {
				return ToReferenceXml(u, x);
			}
	
			bool hasChanges = false;
			x.WriteStartElement("UserTaskItem");
			x.WriteStartElement("Task");
				BusinessLogic.Tasks.Task.TaskConverter.ToReferenceXml(u.Task, x);
				x.WriteEndElement();
				x.WriteStartElement("Project");
				BusinessLogic.Project.Project.ProjectConverter.ToReferenceXml(u.Project, x);
				x.WriteEndElement();
				x.WriteStartElement("User");
				BusinessLogic.User.UserConverter.ToReferenceXml(u.User, x);
				x.WriteEndElement();
				x.WriteStartElement("Document");
				BusinessLogic.Document.DocumentConverter.ToReferenceXml(u.Document, x);
				x.WriteEndElement();
			// A nested user is written in full through UserConverter.ToXml, so the wrapper element
			// holds a user record rather than a reference.
			if (u.m_CreationUser_changed || (u.CreationUser != null && u.CreationUser.Changed)) {
				if (omitAttribute != "CreationUser") {
					hasChanges = true;
					x.WriteStartElement("CreationUser");
					BusinessLogic.User.UserConverter.ToXml(u.CreationUser, x, null);
					x.WriteEndElement();
				}
			}
			// The two times are written whenever their flags are set; omitAttribute is checked
			// only for the three nested records.
			if (u.m_CreationTime_changed) {
				hasChanges = true;
				x.WriteStartElement("CreationTime");
				x.WriteValue(Helper.DateTimeToStr(u.CreationTime));
				x.WriteEndElement();
			}
			if (u.m_LastModified_changed) {
				hasChanges = true;
				x.WriteStartElement("LastModified");
				x.WriteValue(Helper.DateTimeToStr(u.LastModified));
				x.WriteEndElement();
			}
			if (u.m_LastModifiedUser_changed || (u.LastModifiedUser != null && u.LastModifiedUser.Changed)) {
				if (omitAttribute != "LastModifiedUser") {
					hasChanges = true;
					x.WriteStartElement("LastModifiedUser");
					BusinessLogic.User.UserConverter.ToXml(u.LastModifiedUser, x, null);
					x.WriteEndElement();
				}
			}
			if (u.m_Status_changed || (u.Status != null && u.Status.Changed)) {
				if (omitAttribute != "Status") {
					hasChanges = true;
					x.WriteStartElement("Status");
					BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.ToXml(u.Status, x, null);
					x.WriteEndElement();
				}
			}
			// statcmt is written as plain text and read back through InnerText.
			if (u.m_statcmt_changed) {
				hasChanges = true;
				x.WriteStartElement("statcmt");
				x.WriteValue(u.statcmt);
				x.WriteEndElement();
			}
			x.WriteEndElement();
	
			return hasChanges;
		}
	
		/// <summary>
		/// Both forms read each key through its FirstChild and clear every change flag.
		/// </summary>
		public static UserTaskItem FromXml(XmlNode x) {
			if (x == null) {
				return null;
			}
	
			// The full form needs every key child and every tracked child. If one is missing, the
			// indexer returns null and the FirstChild or InnerText access throws.
			if (x.Name.Equals("UserTaskItem")) {
				return new UserTaskItem() {
				Task = BusinessLogic.Tasks.Task.TaskConverter.FromXml(x["Task"].FirstChild), 
				Project = BusinessLogic.Project.Project.ProjectConverter.FromXml(x["Project"].FirstChild), 
				User = BusinessLogic.User.UserConverter.FromXml(x["User"].FirstChild), 
				Document = BusinessLogic.Document.DocumentConverter.FromXml(x["Document"].FirstChild), 
				m_CreationUser = BusinessLogic.User.UserConverter.FromXml(x["CreationUser"].FirstChild), 
				m_CreationUser_changed = false, 
				m_CreationTime = Helper.ParseDateTime(x["CreationTime"].InnerText), 
				m_CreationTime_changed = false, 
				m_LastModified = Helper.ParseDateTime(x["LastModified"].InnerText), 
				m_LastModified_changed = false, 
				m_LastModifiedUser = BusinessLogic.User.UserConverter.FromXml(x["LastModifiedUser"].FirstChild), 
				m_LastModifiedUser_changed = false, 
				m_Status = BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.FromXml(x["Status"].FirstChild), 
				m_Status_changed = false, 
				m_statcmt = x["statcmt"].InnerText, 
				m_statcmt_changed = false, 
				isReference = false
				};
			}
			else if (x.Name.Equals("UserTaskItemReference")) {
				// The reference form reads only the four keys, so the tracked fields keep their
				// defaults.
				return new UserTaskItem() {
				Task = BusinessLogic.Tasks.Task.TaskConverter.FromXml(x["Task"].FirstChild), 
				Project = BusinessLogic.Project.Project.ProjectConverter.FromXml(x["Project"].FirstChild), 
				User = BusinessLogic.User.UserConverter.FromXml(x["User"].FirstChild), 
				Document = BusinessLogic.Document.DocumentConverter.FromXml(x["Document"].FirstChild), 
				isReference = true
				};
			}
			// Any other element name throws, so callers must pass a node of one of the two handled
			// kinds.
			throw new Exception("XML Error");
		}
	
		/// <summary>
		/// Refreshes u in place. For a full node, the existing key objects are updated by each
		/// converter's two-argument FromXml, while the nested users and status are reassigned from
		/// that call's return value. For a reference node, the key objects are replaced with new
		/// ones, and the tracked fields and flags stay as they were.
		/// </summary>
		public static UserTaskItem FromXml(UserTaskItem u, XmlNode x) {
			if (x == null) {
				return null;
			}
	
			if (u == null) {
				return FromXml(x);
			}
	
			if (x.Name.Equals("UserTaskItem")) {
				BusinessLogic.Tasks.Task.TaskConverter.FromXml(u.Task, x["Task"].FirstChild);
				BusinessLogic.Project.Project.ProjectConverter.FromXml(u.Project, x["Project"].FirstChild);
				BusinessLogic.User.UserConverter.FromXml(u.User, x["User"].FirstChild);
				BusinessLogic.Document.DocumentConverter.FromXml(u.Document, x["Document"].FirstChild);
				// Each nested value is reassigned from what the converter returns, so a current
				// value of null is replaced by that result.
				u.m_CreationUser = BusinessLogic.User.UserConverter.FromXml(u.m_CreationUser, x["CreationUser"].FirstChild);
				u.m_CreationUser_changed = false;
				u.m_CreationTime = Helper.ParseDateTime(x["CreationTime"].InnerText);
				u.m_CreationTime_changed = false;
				u.m_LastModified = Helper.ParseDateTime(x["LastModified"].InnerText);
				u.m_LastModified_changed = false;
				u.m_LastModifiedUser = BusinessLogic.User.UserConverter.FromXml(u.m_LastModifiedUser, x["LastModifiedUser"].FirstChild);
				u.m_LastModifiedUser_changed = false;
				u.m_Status = BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.FromXml(u.m_Status, x["Status"].FirstChild);
				u.m_Status_changed = false;
				u.m_statcmt = x["statcmt"].InnerText;
				u.m_statcmt_changed = false;
				u.isReference = false;
				return u;
			}else if (x.Name.Equals("UserTaskItemReference")) {
				u.Task = BusinessLogic.Tasks.Task.TaskConverter.FromXml(x["Task"].FirstChild);
				u.Project = BusinessLogic.Project.Project.ProjectConverter.FromXml(x["Project"].FirstChild);
				u.User = BusinessLogic.User.UserConverter.FromXml(x["User"].FirstChild);
				u.Document = BusinessLogic.Document.DocumentConverter.FromXml(x["Document"].FirstChild);
				u.isReference = true;
				return u;
			}
			// Unlike the one-argument form, this exception uses the node's text as its message.
			throw new Exception(x.InnerText);
		}
	
	}
	
	/// <summary>
	/// Each true flag adds an empty marker element of the same name to the Get request. All flags
	/// default to false, so a new query sends no markers.
	/// </summary>
	public class UserTaskItemQuery {	
		public bool UserTaskItem_CreationUser;
		public bool User_Company;
		public bool User_Networks;
		public bool Network_User;
		public bool UserTaskItem_LastModifiedUser;
		public bool UserTaskItem_Status;
	
		/// <summary>
		/// Looks up one item by its four-part key, each part written in reference form inside a
		/// UserTaskItemReference element, with the markers ahead of the key. The first child of the
		/// reply root is parsed by the one-argument FromXml, so a full reply gives a new item with
		/// no flags set.
		/// </summary>
		public UserTaskItem Execute(BusinessLogic.Tasks.Task Task, BusinessLogic.Project.Project Project, User User, Document Document) {
			TextWriter stringWriter = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Get");
			xmlWriter.WriteStartElement("UserTaskItemReference");
			WriteFollow(xmlWriter);
			xmlWriter.WriteStartElement("Task");
			BusinessLogic.Tasks.Task.TaskConverter.ToReferenceXml(Task, xmlWriter);
			xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("Project");
			BusinessLogic.Project.Project.ProjectConverter.ToReferenceXml(Project, xmlWriter);
			xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("User");
			BusinessLogic.User.UserConverter.ToReferenceXml(User, xmlWriter);
			xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("Document");
			BusinessLogic.Document.DocumentConverter.ToReferenceXml(Document, xmlWriter);
			xmlWriter.WriteEndElement();
			xmlWriter.WriteEndElement();
			xmlWriter.WriteEndElement();
			
			MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());				
			XmlDocument xd = new XmlDocument();
			xd.LoadXml(response.ReturnStr);
			return BusinessLogic.Tasks.UserTaskItem.UserTaskItemConverter.FromXml(xd.DocumentElement.FirstChild);
		}
		
		/// <summary>
		/// Requests every item: the UserTaskItem element holds only the marker elements. Each child
		/// of the reply root becomes one list entry, and an empty root gives an empty list.
		/// </summary>
		public List<UserTaskItem> Execute() {
			
			
			TextWriter stringWriter = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Get");
			xmlWriter.WriteStartElement("UserTaskItem");
			WriteFollow(xmlWriter);
			xmlWriter.WriteEndElement();
			xmlWriter.WriteEndElement();
			
			MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
			XmlDocument xd = new XmlDocument();
			xd.LoadXml(response.ReturnStr);

			List<UserTaskItem> list = new List<UserTaskItem>();
			foreach (XmlNode node in xd.DocumentElement.ChildNodes) {
				list.Add(BusinessLogic.Tasks.UserTaskItem.UserTaskItemConverter.FromXml(node));
			}
			return list;
		}
		
		
		/// <summary>
		/// Markers are written in a fixed order, whichever are set. Example: with only User_Company
		/// and UserTaskItem_Status true, the request gets User_Company followed by
		/// UserTaskItem_Status.
		/// </summary>
		public void WriteFollow(XmlTextWriter xmlWriter) {
			if (UserTaskItem_CreationUser) {
				xmlWriter.WriteStartElement("UserTaskItem_CreationUser");
				xmlWriter.WriteEndElement();
			}
			if (User_Company) {
				xmlWriter.WriteStartElement("User_Company");
				xmlWriter.WriteEndElement();
			}
			if (User_Networks) {
				xmlWriter.WriteStartElement("User_Networks");
				xmlWriter.WriteEndElement();
			}
			if (Network_User) {
				xmlWriter.WriteStartElement("Network_User");
				xmlWriter.WriteEndElement();
			}
			if (UserTaskItem_LastModifiedUser) {
				xmlWriter.WriteStartElement("UserTaskItem_LastModifiedUser");
				xmlWriter.WriteEndElement();
			}
			if (UserTaskItem_Status) {
				xmlWriter.WriteStartElement("UserTaskItem_Status");
				xmlWriter.WriteEndElement();
			}
		}
	}
	
	
	
}

}
