/*
 * Sends folder create, update and delete requests and folder queries as XML strings through
 * VelneZa.SimpleInterface's message object, then parses the XML reply back into Folder objects.
 * FolderConverter can write a folder in one of two forms. A full Folder element carries only
 * changed fields and collection deltas, while a FolderReference element carries only the ID. It
 * reads either form back and clears change flags as it goes. CreateItem and UpdateItem write the
 * item into a request, send it, then overwrite that same instance from the reply, so the caller's
 * reference stays valid. FolderQuery builds Get requests whose empty flag elements ask for related
 * objects.
 */
using System;
using System.Collections.Generic;

namespace BusinessLogic {
	public partial class Folder {
		public int ID { get; protected set; }
		
		/// <summary>
		/// Reports true when the SList's own Changed check does, or when any current item reports
		/// Changed. Folder.Changed uses this for SubFolders, so the check recurses down the folder
		/// tree.
		/// </summary>
		public static bool ListChanged(SList<BusinessLogic.Folder> list) {
			if (list.Changed()) return true;
			foreach (BusinessLogic.Folder item in list.GetItems()) { if (item.Changed) return true; }
			return false;
		}
		
		public static void CreateItem(BusinessLogic.Folder item) {
			System.IO.TextWriter buffer = new System.IO.StringWriter();
			System.Xml.XmlTextWriter x = new System.Xml.XmlTextWriter(buffer);
			// The request is assembled in the StringWriter and sent as one string: an XML
			// declaration, then a Create root holding the item as written by ToXml.
			x.WriteStartDocument();
			x.WriteStartElement("Create");
			FolderConverter.ToXml(item, x);
			x.WriteEndElement();
			// Sends the request text and takes the reply string, whose root element's first child
			// is read as the stored folder.
			VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
			System.Xml.XmlDocument r = new System.Xml.XmlDocument();
			// A null resolver stops LoadXml from fetching external resources, such as DTDs, that
			// the reply might reference.
			r.XmlResolver = null;
			r.LoadXml(response.ReturnStr);
			// Writes the reply into the same instance, replacing ID, fields and the SubFolders and
			// Events lists and clearing change flags, so the caller's object reflects the reply.
			FolderConverter.FromXml(item, r.DocumentElement.FirstChild);
		}
		
		public static void UpdateItem(BusinessLogic.Folder item) {
			System.IO.TextWriter buffer = new System.IO.StringWriter();
			System.Xml.XmlTextWriter x = new System.Xml.XmlTextWriter(buffer);
			x.WriteStartDocument();
			x.WriteStartElement("Update");
			// ToXml returns whether anything carried a change; when false, no request is sent and
			// the item stays as it is. Example: setting only Description sets
			// m_Description_changed, ToXml writes a Description element and returns true, and the
			// update is sent.
			if (FolderConverter.ToXml(item, x)) {
				x.WriteEndElement();
				VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
				System.Xml.XmlDocument r = new System.Xml.XmlDocument();
				r.XmlResolver = null;
				r.LoadXml(response.ReturnStr);
				FolderConverter.FromXml(item, r.DocumentElement.FirstChild);
			}
		}
		
		public static void DeleteItem(BusinessLogic.Folder item) {
			System.IO.TextWriter buffer = new System.IO.StringWriter();
			System.Xml.XmlTextWriter x = new System.Xml.XmlTextWriter(buffer);
			x.WriteStartDocument();
			x.WriteStartElement("Delete");
			// Only the ID is sent, wrapped as Delete/FolderReference; a null item writes an empty
			// Delete element.
			FolderConverter.ToReferenceXml(item, x);
			x.WriteEndElement();
			VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
			System.Xml.XmlDocument r = new System.Xml.XmlDocument();
			r.XmlResolver = null;
			// A malformed reply makes LoadXml throw an XmlException here.
			r.LoadXml(response.ReturnStr);
		}
		
		/// <summary>
		/// Builds a stub carrying only the ID; ToXml on it writes just a FolderReference. The long
		/// is narrowed with an int cast, so in an unchecked context IDs outside int range do not
		/// keep their value.
		/// </summary>
		public static BusinessLogic.Folder ReferenceFromID(long ID) {
			return new Folder() { ID=(int)ID, isReference=true };
		}
		
		public class FolderConverter {
			// Folder / To XML
			public static bool ToReferenceXml(BusinessLogic.Folder u, System.Xml.XmlWriter x) {
				// A null folder writes nothing yet still reports true.
				if (u == null) { return true; }
				x.WriteStartElement("FolderReference");
					x.WriteStartElement("ID"); x.WriteValue(u.ID); x.WriteEndElement();
				x.WriteEndElement();
				return true;
			}
			
			public static bool ToXml(BusinessLogic.Folder u, System.Xml.XmlWriter x, String omitAttribute=null) {
				// A null folder writes nothing, and a reference stub writes only its ID through
				// ToReferenceXml. Both cases report true, so UpdateItem on a stub still sends a
				// request.
				if (u == null) { return true; }
				if (u.isReference) { return ToReferenceXml(u, x); }
				// changes becomes true only for elements that carry a change; ID and the
				// SubFolders and Events wrappers are always written, even when empty.
				bool changes=false;
				x.WriteStartElement("Folder");
					x.WriteStartElement("ID"); x.WriteValue(u.ID); x.WriteEndElement();
					// Parent is written when the link itself was reassigned or when the parent
					// object has its own changes, nesting the parent's own delta.
					if (u.m_Parent_changed || ((u.Parent != null) && (u.Parent.Changed))) {
						// Children are written with omitAttribute "Parent", so they skip their
						// Parent element. Without this, a child whose Parent is this folder would
						// write this folder again whenever it has changes, recursing back into the
						// same child.
						if (omitAttribute != "Parent") {
							changes=true;
							x.WriteStartElement("Parent");
								ToXml(u.Parent, x);
							x.WriteEndElement();
						}
					}
					x.WriteStartElement("SubFolders");
						// Subfolders taken out of the list are sent only as references, under
						// Removed.
						List<BusinessLogic.Folder> SubFolders_removed = u.SubFolders.GetRemovedItems();
						if (SubFolders_removed.Count > 0) {
							x.WriteStartElement("Removed");
							foreach (BusinessLogic.Folder SubFolders_item in SubFolders_removed) { 
								changes=true;
								ToReferenceXml(SubFolders_item, x);
							}
							x.WriteEndElement();
						}
						List<BusinessLogic.Folder> SubFolders_items = u.SubFolders.GetItems();
						if (SubFolders_items.Count > 0) {
							x.WriteStartElement("Items");
							foreach (BusinessLogic.Folder SubFolders_item in SubFolders_items) {
								// Existing subfolders are sent only if they report Changed, each
								// as its own nested delta.
								if (SubFolders_item.Changed) {
									changes=true;
									ToXml(SubFolders_item, x, "Parent");
								}
							}
							x.WriteEndElement();
						}
						List<BusinessLogic.Folder> SubFolders_added = u.SubFolders.GetAddedItems();
						if (SubFolders_added.Count > 0) {
							x.WriteStartElement("Added");
							// Each added subfolder counts as a change, but ToXml still writes only
							// those of its fields whose change flags are set.
							foreach (BusinessLogic.Folder SubFolders_item in SubFolders_added) {
								changes=true;
								ToXml(SubFolders_item, x, "Parent");
							}
							x.WriteEndElement();
						}
					x.WriteEndElement();
					// Example: for a folder with ID 5 where only Name was set to "A" and both
					// lists are empty, ToXml writes <Folder><ID>5</ID><SubFolders
					// /><Name>A</Name><Events /></Folder> and returns true. Without the Name
					// change it writes the same minus Name and returns false.
					if (u.m_Name_changed) { changes=true; x.WriteStartElement("Name"); x.WriteValue(u.Name); x.WriteEndElement(); }
					if (u.m_Description_changed) { changes=true; x.WriteStartElement("Description"); x.WriteValue(u.Description); x.WriteEndElement(); }
					if (u.m_Text_changed) { changes=true; x.WriteStartElement("Text"); x.WriteValue(u.Text); x.WriteEndElement(); }
					x.WriteStartElement("Events");
						// Events follow the same Removed, Items and Added layout, using
						// TaskFolderEvent's converter and omitting its Folder back link for the
						// same reason Parent is omitted above.
						List<BusinessLogic.Tasks.TaskFolderEvent> Events_removed = u.Events.GetRemovedItems();
						if (Events_removed.Count > 0) {
							x.WriteStartElement("Removed");
							foreach (BusinessLogic.Tasks.TaskFolderEvent Events_item in Events_removed) { 
								changes=true;
								BusinessLogic.Tasks.TaskFolderEvent.TaskFolderEventConverter.ToReferenceXml(Events_item, x);
							}
							x.WriteEndElement();
						}
						List<BusinessLogic.Tasks.TaskFolderEvent> Events_items = u.Events.GetItems();
						if (Events_items.Count > 0) {
							x.WriteStartElement("Items");
							foreach (BusinessLogic.Tasks.TaskFolderEvent Events_item in Events_items) {
								if (Events_item.Changed) {
									changes=true;
									BusinessLogic.Tasks.TaskFolderEvent.TaskFolderEventConverter.ToXml(Events_item, x, "Folder");
								}
							}
							x.WriteEndElement();
						}
						List<BusinessLogic.Tasks.TaskFolderEvent> Events_added = u.Events.GetAddedItems();
						if (Events_added.Count > 0) {
							x.WriteStartElement("Added");
							foreach (BusinessLogic.Tasks.TaskFolderEvent Events_item in Events_added) {
								changes=true;
								BusinessLogic.Tasks.TaskFolderEvent.TaskFolderEventConverter.ToXml(Events_item, x, "Folder");
							}
							x.WriteEndElement();
						}
					x.WriteEndElement();
				x.WriteEndElement();
				return changes;
			}
			
			// Folder / From XML
			public static BusinessLogic.Folder FromXml(System.Xml.XmlNode x) {
				// Builds a new Folder from a Folder or FolderReference node; a null node gives
				// null, and any other element name throws.
				if (x == null) { return null; }
				if (x.Name.Equals("Folder")) {
					BusinessLogic.Folder u = new BusinessLogic.Folder();
					// ID, Parent, Name, Description and Text child elements are read without
					// checks, so the node must contain each of them. An empty Parent element gives
					// a null FirstChild and therefore a null parent.
					u.ID = int.Parse(x["ID"].InnerText);
					u.m_Parent = FromXml(x["Parent"].FirstChild);
					// Each flag is cleared after its field is set, so the loaded object reports no
					// changes until a setter runs.
					u.m_Parent_changed = false;
					if (x["SubFolders"] != null) {
						List<BusinessLogic.Folder> Folder_SubFolders=new List<BusinessLogic.Folder>();
						foreach (System.Xml.XmlNode xx in x["SubFolders"].ChildNodes) { 
							BusinessLogic.Folder t = FromXml(xx);
							// SetParent with false links each child back to this folder without
							// marking the child changed.
							t.SetParent(u, false);
							Folder_SubFolders.Add(t);
						}
						// A fresh SList built from the loaded items replaces the constructor's
						// empty list; when SubFolders is absent, that empty list stays.
						u.SubFolders=new SList<BusinessLogic.Folder>(Folder_SubFolders);
					}
					u.m_Name = x["Name"].InnerText;
					u.m_Name_changed = false;
					u.m_Description = x["Description"].InnerText;
					u.m_Description_changed = false;
					u.m_Text = x["Text"].InnerText;
					u.m_Text_changed = false;
					if (x["Events"] != null) {
						List<BusinessLogic.Tasks.TaskFolderEvent> Folder_Events=new List<BusinessLogic.Tasks.TaskFolderEvent>();
						foreach (System.Xml.XmlNode xx in x["Events"].ChildNodes) { 
							BusinessLogic.Tasks.TaskFolderEvent t = BusinessLogic.Tasks.TaskFolderEvent.TaskFolderEventConverter.FromXml(xx);
							// Events are linked back through SetFolder with false, mirroring the
							// subfolder handling.
							t.SetFolder(u, false);
							Folder_Events.Add(t);
						}
						u.Events=new SList<BusinessLogic.Tasks.TaskFolderEvent>(Folder_Events);
					}
					u.isReference = false;
					return u;
				} else
				if (x.Name.Equals("FolderReference")) {
					// A reference node gives a stub holding only the ID; its other fields stay at
					// their defaults.
					return new BusinessLogic.Folder() { ID=int.Parse(x["ID"].InnerText), isReference=true };
				} else
				throw new Exception("XML Error");
			}
			public static BusinessLogic.Folder FromXml(BusinessLogic.Folder u, System.Xml.XmlNode x) {
				// Merges a node into an existing folder so references to it stay valid. A null
				// node returns null without touching u, and a null u falls back to building a new
				// folder.
				if (x == null) { return null; }
				if (u == null) { return FromXml(x); }
				// Unknown element names throw, with the node's inner text as the message.
				if (x.Name.Equals("Folder")) {
					u.ID = int.Parse(x["ID"].InnerText);
					// The parent is merged recursively into the parent object already held, or
					// built new when there is none.
					u.m_Parent = FromXml(u.m_Parent, x["Parent"].FirstChild);
					u.m_Parent_changed = false;
					if (x["SubFolders"] != null) {
						List<BusinessLogic.Folder> Folder_SubFolders=new List<BusinessLogic.Folder>();
						foreach (System.Xml.XmlNode xx in x["SubFolders"].ChildNodes) { 
							// Subfolders and events are not merged: the lists are rebuilt from new
							// objects, so earlier child instances are no longer in them.
							BusinessLogic.Folder t = FromXml(xx);
							t.SetParent(u, false);
							Folder_SubFolders.Add(t);
						}
						u.SubFolders=new SList<BusinessLogic.Folder>(Folder_SubFolders);
					}
					u.m_Name = x["Name"].InnerText;
					u.m_Name_changed = false;
					u.m_Description = x["Description"].InnerText;
					u.m_Description_changed = false;
					u.m_Text = x["Text"].InnerText;
					u.m_Text_changed = false;
					if (x["Events"] != null) {
						List<BusinessLogic.Tasks.TaskFolderEvent> Folder_Events=new List<BusinessLogic.Tasks.TaskFolderEvent>();
						foreach (System.Xml.XmlNode xx in x["Events"].ChildNodes) { 
							BusinessLogic.Tasks.TaskFolderEvent t = BusinessLogic.Tasks.TaskFolderEvent.TaskFolderEventConverter.FromXml(xx);
							t.SetFolder(u, false);
							Folder_Events.Add(t);
						}
						u.Events=new SList<BusinessLogic.Tasks.TaskFolderEvent>(Folder_Events);
					}
					u.isReference = false;
					return u;
				} else
				if (x.Name.Equals("FolderReference")) {
					// A reference node changes only ID and isReference; the other fields keep what
					// u already had.
					u.ID = int.Parse(x["ID"].InnerText);
					u.isReference = true;
					return u;
				} else
				throw new Exception(x.InnerText);
			}
			
			public FolderConverter() {
			}
		}
		
		/// <summary>
		/// Each public flag, false by default, asks the server to follow one relation; WriteFollow
		/// turns every flag that is set into an empty element of the same name before Execute sends
		/// the request.
		/// </summary>
		public class FolderQuery {
			public bool Folder_Parent=false;
			public bool Folder_SubFolders=false;
			public bool Folder_Events=false;
			public bool TaskFolderEvent_Task=false;
			public bool Task_CreatedBy=false;
			public bool User_Company=false;
			public bool User_Networks=false;
			public bool Network_User=false;
			public bool Task_LastModifiedBy=false;
			public bool Task_AvailableStatus=false;
			public bool Task_Process=false;
			public bool Process_Tasks=false;
			public bool Task_Events=false;
			public bool TaskFolderEvent_CmtStat=false;
			public bool TaskFolderEvent_Status=false;
			public bool TaskFolderEvent_Folder=false;
			public bool TaskFolderEvent_Action=false;
			public bool Action_ActionItems=false;
			public bool ActionItem_Action=false;
			public bool AddDocCmt_Status=false;
			public bool AddDocCmt_Action=false;
			public bool AppendToResult_ResultSet=false;
			public bool AppendToResult_Action=false;
			public bool AssignToFolder_Folder=false;
			public bool AssignToFolder_Action=false;
			public bool AssignToTask_Task=false;
			public bool Task_Items=false;
			public bool TaskItem_Status=false;
			public bool Task_UserItems=false;
			public bool UserTaskItem_CreationUser=false;
			public bool UserTaskItem_LastModifiedUser=false;
			public bool UserTaskItem_Status=false;
			public bool AssignToTask_InitialStatus=false;
			public bool AssignToTask_Groups=false;
			public bool ProjectGroup_Project=false;
			public bool Project_Owner=false;
			public bool Project_Groups=false;
			public bool AssignToTask_Action=false;
			public bool SendMail_MailTemplate=false;
			public bool SendMail_Action=false;
			public bool SendMailToUser_MailTemplate=false;
			public bool SendMailToUser_User=false;
			public bool SendMailToUser_Action=false;
			public bool SetAddField_Field=false;
			public bool SetAddField_Action=false;
			public bool Process_ResearchTasks=false;
			public bool ResearchTask_Process=false;
			public bool ResearchTask_LastModifiedUser=false;
			public bool ResearchTask_CreationUser=false;
			
			/// <summary>
			/// Fetches one folder by ID. The request is Get/FolderReference with the follow flags
			/// first and the ID after, and the reply root's first child is parsed into a new
			/// Folder, giving null if that root has no child.
			/// </summary>
			public BusinessLogic.Folder Execute(int ID) {
				System.IO.TextWriter buffer = new System.IO.StringWriter();
				System.Xml.XmlTextWriter x = new System.Xml.XmlTextWriter(buffer);
				x.WriteStartDocument();
				x.WriteStartElement("Get");
				x.WriteStartElement("FolderReference");
				WriteFollow(x);
				x.WriteStartElement("ID"); x.WriteValue(ID); x.WriteEndElement();
				x.WriteEndElement();
				x.WriteEndElement();
				VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
				System.Xml.XmlDocument r = new System.Xml.XmlDocument();
				r.XmlResolver = null;
				r.LoadXml(response.ReturnStr);
				return BusinessLogic.Folder.FolderConverter.FromXml(r.DocumentElement.FirstChild);
			}
			
			/// <summary>
			/// Requests folders with no ID in the request. Each child of the reply root becomes one
			/// Folder, so an empty reply gives an empty list and a child that is neither Folder nor
			/// FolderReference throws.
			/// </summary>
			public List<BusinessLogic.Folder> Execute() {
				System.IO.TextWriter buffer = new System.IO.StringWriter();
				System.Xml.XmlTextWriter x = new System.Xml.XmlTextWriter(buffer);
				x.WriteStartDocument();
				x.WriteStartElement("Get");
				x.WriteStartElement("Folder");
				WriteFollow(x);
				x.WriteEndElement();
				x.WriteEndElement();
				VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
				System.Xml.XmlDocument r = new System.Xml.XmlDocument();
				r.XmlResolver = null;
				r.LoadXml(response.ReturnStr);
				List<BusinessLogic.Folder> data=new List<BusinessLogic.Folder>();
				foreach (System.Xml.XmlNode xx in r.DocumentElement.ChildNodes) { 
					data.Add(BusinessLogic.Folder.FolderConverter.FromXml(xx));
				}
				return data;
			}
			
			/// <summary>
			/// Writes the set flags in field order; for example, with Folder_Parent and
			/// Folder_Events set it writes &lt;Folder_Parent /&gt;&lt;Folder_Events /&gt;. The
			/// output goes into the element already open, so the caller must start that element
			/// first.
			/// </summary>
			public void WriteFollow(System.Xml.XmlTextWriter xmlWriter) {
				if (Folder_Parent) { xmlWriter.WriteStartElement("Folder_Parent"); xmlWriter.WriteEndElement(); }
				if (Folder_SubFolders) { xmlWriter.WriteStartElement("Folder_SubFolders"); xmlWriter.WriteEndElement(); }
				if (Folder_Events) { xmlWriter.WriteStartElement("Folder_Events"); xmlWriter.WriteEndElement(); }
				if (TaskFolderEvent_Task) { xmlWriter.WriteStartElement("TaskFolderEvent_Task"); xmlWriter.WriteEndElement(); }
				if (Task_CreatedBy) { xmlWriter.WriteStartElement("Task_CreatedBy"); xmlWriter.WriteEndElement(); }
				if (User_Company) { xmlWriter.WriteStartElement("User_Company"); xmlWriter.WriteEndElement(); }
				if (User_Networks) { xmlWriter.WriteStartElement("User_Networks"); xmlWriter.WriteEndElement(); }
				if (Network_User) { xmlWriter.WriteStartElement("Network_User"); xmlWriter.WriteEndElement(); }
				if (Task_LastModifiedBy) { xmlWriter.WriteStartElement("Task_LastModifiedBy"); xmlWriter.WriteEndElement(); }
				if (Task_AvailableStatus) { xmlWriter.WriteStartElement("Task_AvailableStatus"); xmlWriter.WriteEndElement(); }
				if (Task_Process) { xmlWriter.WriteStartElement("Task_Process"); xmlWriter.WriteEndElement(); }
				if (Process_Tasks) { xmlWriter.WriteStartElement("Process_Tasks"); xmlWriter.WriteEndElement(); }
				if (Task_Events) { xmlWriter.WriteStartElement("Task_Events"); xmlWriter.WriteEndElement(); }
				if (TaskFolderEvent_CmtStat) { xmlWriter.WriteStartElement("TaskFolderEvent_CmtStat"); xmlWriter.WriteEndElement(); }
				if (TaskFolderEvent_Status) { xmlWriter.WriteStartElement("TaskFolderEvent_Status"); xmlWriter.WriteEndElement(); }
				if (TaskFolderEvent_Folder) { xmlWriter.WriteStartElement("TaskFolderEvent_Folder"); xmlWriter.WriteEndElement(); }
				if (TaskFolderEvent_Action) { xmlWriter.WriteStartElement("TaskFolderEvent_Action"); xmlWriter.WriteEndElement(); }
				if (Action_ActionItems) { xmlWriter.WriteStartElement("Action_ActionItems"); xmlWriter.WriteEndElement(); }
				if (ActionItem_Action) { xmlWriter.WriteStartElement("ActionItem_Action"); xmlWriter.WriteEndElement(); }
				if (AddDocCmt_Status) { xmlWriter.WriteStartElement("AddDocCmt_Status"); xmlWriter.WriteEndElement(); }
				if (AddDocCmt_Action) { xmlWriter.WriteStartElement("AddDocCmt_Action"); xmlWriter.WriteEndElement(); }
				if (AppendToResult_ResultSet) { xmlWriter.WriteStartElement("AppendToResult_ResultSet"); xmlWriter.WriteEndElement(); }
				if (AppendToResult_Action) { xmlWriter.WriteStartElement("AppendToResult_Action"); xmlWriter.WriteEndElement(); }
				if (AssignToFolder_Folder) { xmlWriter.WriteStartElement("AssignToFolder_Folder"); xmlWriter.WriteEndElement(); }
				if (AssignToFolder_Action) { xmlWriter.WriteStartElement("AssignToFolder_Action"); xmlWriter.WriteEndElement(); }
				if (AssignToTask_Task) { xmlWriter.WriteStartElement("AssignToTask_Task"); xmlWriter.WriteEndElement(); }
				if (Task_Items) { xmlWriter.WriteStartElement("Task_Items"); xmlWriter.WriteEndElement(); }
				if (TaskItem_Status) { xmlWriter.WriteStartElement("TaskItem_Status"); xmlWriter.WriteEndElement(); }
				if (Task_UserItems) { xmlWriter.WriteStartElement("Task_UserItems"); xmlWriter.WriteEndElement(); }
				if (UserTaskItem_CreationUser) { xmlWriter.WriteStartElement("UserTaskItem_CreationUser"); xmlWriter.WriteEndElement(); }
				if (UserTaskItem_LastModifiedUser) { xmlWriter.WriteStartElement("UserTaskItem_LastModifiedUser"); xmlWriter.WriteEndElement(); }
				if (UserTaskItem_Status) { xmlWriter.WriteStartElement("UserTaskItem_Status"); xmlWriter.WriteEndElement(); }
				if (AssignToTask_InitialStatus) { xmlWriter.WriteStartElement("AssignToTask_InitialStatus"); xmlWriter.WriteEndElement(); }
				if (AssignToTask_Groups) { xmlWriter.WriteStartElement("AssignToTask_Groups"); xmlWriter.WriteEndElement(); }
				if (ProjectGroup_Project) { xmlWriter.WriteStartElement("ProjectGroup_Project"); xmlWriter.WriteEndElement(); }
				if (Project_Owner) { xmlWriter.WriteStartElement("Project_Owner"); xmlWriter.WriteEndElement(); }
				if (Project_Groups) { xmlWriter.WriteStartElement("Project_Groups"); xmlWriter.WriteEndElement(); }
				if (AssignToTask_Action) { xmlWriter.WriteStartElement("AssignToTask_Action"); xmlWriter.WriteEndElement(); }
				if (SendMail_MailTemplate) { xmlWriter.WriteStartElement("SendMail_MailTemplate"); xmlWriter.WriteEndElement(); }
				if (SendMail_Action) { xmlWriter.WriteStartElement("SendMail_Action"); xmlWriter.WriteEndElement(); }
				if (SendMailToUser_MailTemplate) { xmlWriter.WriteStartElement("SendMailToUser_MailTemplate"); xmlWriter.WriteEndElement(); }
				if (SendMailToUser_User) { xmlWriter.WriteStartElement("SendMailToUser_User"); xmlWriter.WriteEndElement(); }
				if (SendMailToUser_Action) { xmlWriter.WriteStartElement("SendMailToUser_Action"); xmlWriter.WriteEndElement(); }
				if (SetAddField_Field) { xmlWriter.WriteStartElement("SetAddField_Field"); xmlWriter.WriteEndElement(); }
				if (SetAddField_Action) { xmlWriter.WriteStartElement("SetAddField_Action"); xmlWriter.WriteEndElement(); }
				if (Process_ResearchTasks) { xmlWriter.WriteStartElement("Process_ResearchTasks"); xmlWriter.WriteEndElement(); }
				if (ResearchTask_Process) { xmlWriter.WriteStartElement("ResearchTask_Process"); xmlWriter.WriteEndElement(); }
				if (ResearchTask_LastModifiedUser) { xmlWriter.WriteStartElement("ResearchTask_LastModifiedUser"); xmlWriter.WriteEndElement(); }
				if (ResearchTask_CreationUser) { xmlWriter.WriteStartElement("ResearchTask_CreationUser"); xmlWriter.WriteEndElement(); }
			}
			
			public FolderQuery() {
			}
		}
	}
}
