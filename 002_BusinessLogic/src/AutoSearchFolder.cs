/*
 * Maps an AutoSearchFolder object to and from XML messages and exchanges them with a server
 * through the message component's ExecuteProcess call. A query object holds boolean flags,
 * WriteFollow turns each true flag into an empty element inside a Get request, and the converter's
 * FromXml parses the reply into one folder or a list. Property setters record per-field changed
 * flags, and ToXml reads them to send the ID plus only the modified fields and the added, removed
 * and changed Runs entries. CreateItem and UpdateItem merge the server reply back into the same
 * instance, which clears the field flags again.
 */
using System;
using System.Xml;
using System.IO;
using System.Globalization;
using System.Collections.Generic;
using VelneZa.MessageCompClient;


namespace BusinessLogic
{
    /// <summary>
    /// Class AutoSearchFolder
    /// </summary>
    public class AutoSearchFolder
    {
		/// <summary>
		/// Represents a query for the class <c>AutoSearchFolder</c>.
		/// </summary>
		public class AutoSearchFolderQuery
		{
			
			// Indicator properties for Associations and Aggregation roles
			public bool AutoSearchFolder_Folder;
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
			public bool Action_ActionItems;
			public bool ActionItem_Action;
			public bool AddDocCmt_Status;
			public bool AddDocCmt_Action;
			public bool AppendToResult_ResultSet;
			public bool AppendToResult_Action;
			public bool AssignToFolder_Folder;
			public bool AssignToFolder_Action;
			public bool AssignToTask_Task;
			public bool Task_Items;
			public bool TaskItem_Status;
			public bool Task_UserItems;
			public bool UserTaskItem_CreationUser;
			public bool UserTaskItem_LastModifiedUser;
			public bool UserTaskItem_Status;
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
			public bool Process_ResearchTasks;
			public bool ResearchTask_Process;
			public bool ResearchTask_LastModifiedUser;
			public bool ResearchTask_CreationUser;
			public bool AutoSearchFolder_Search;
			public bool Search_Owner;
			public bool Search_LastModifiedUser;
			public bool Search_Action;
			public bool AutoSearchFolder_Runs;
			
			
			/// <summary>
			/// Execute Query to return a single object
			/// </summary>
			public AutoSearchFolder Execute(int ID) {
				// XML serialize
				TextWriter writer = new StringWriter();
				// Builds a request such as
				// <Get><AutoSearchFolderReference><AutoSearchFolder_Folder/><ID>7</ID></AutoSearchFolderReference></Get>
				// for ID 7 with only AutoSearchFolder_Folder set; the follow elements come before
				// ID because WriteFollow runs first.
				XmlTextWriter xmlWriter = new XmlTextWriter(writer);
				xmlWriter.WriteStartDocument();
				xmlWriter.WriteStartElement("Get");
				xmlWriter.WriteStartElement("AutoSearchFolderReference");
				this.WriteFollow(xmlWriter);
				xmlWriter.WriteStartElement("ID");
				xmlWriter.WriteValue(ID);
				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();
				// end XML serialize
				
				MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
				
				// XML deserialize
				XmlDocument xmlDoc = new XmlDocument();
				// Clearing the resolver keeps LoadXml from fetching external DTDs or entities
				// named in the reply.
				xmlDoc.XmlResolver = null;
				// LoadXml throws an XmlException if ReturnStr is not well-formed XML.
				xmlDoc.LoadXml(response.ReturnStr);
				// Only the first child of the reply's root is read; it must be named
				// AutoSearchFolder or AutoSearchFolderReference or FromXml throws, and a root with
				// no children yields null.
				return AutoSearchFolderConverter.FromXml(xmlDoc.DocumentElement.FirstChild);
				// end XML deserialize
			}
			/// <summary>
			/// Execute Query to return a list of objects
			/// </summary>
			public List<AutoSearchFolder> Execute() {
				// XML serialize
				TextWriter writer = new StringWriter();
				// Same request shape as the single-object query, but with an AutoSearchFolder
				// element and no ID element, so no ID filter is sent; the follow flags still
				// apply.
				XmlTextWriter xmlWriter = new XmlTextWriter(writer);
				xmlWriter.WriteStartDocument();
				xmlWriter.WriteStartElement("Get");
				xmlWriter.WriteStartElement("AutoSearchFolder");
				this.WriteFollow(xmlWriter);
				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();
				// end XML serialize
				
				MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
				
				// XML deserialize
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.XmlResolver = null;
				xmlDoc.LoadXml(response.ReturnStr);
				List<AutoSearchFolder> list = new List<AutoSearchFolder>();
				// Each child of the reply's root becomes one list entry in document order; an
				// empty root gives an empty list, and a child with any other element name makes
				// FromXml throw, so no list is returned.
				foreach(XmlNode node in xmlDoc.DocumentElement.ChildNodes) {
					list.Add(AutoSearchFolderConverter.FromXml(node));
				}
				return list;
				// end XML deserialize
			}
			/// <summary>
			/// Writes one empty element per true flag, named exactly as the flag and in the order
			/// the flags are declared; with all flags false it writes nothing. A new flag needs
			/// both a field and a matching block here, or it is never sent.
			/// </summary>
			public void WriteFollow(XmlTextWriter xmlWriter) {
				if(this.AutoSearchFolder_Folder) {
					xmlWriter.WriteStartElement("AutoSearchFolder_Folder");
					xmlWriter.WriteEndElement();
				}
				if(this.Folder_Parent) {
					xmlWriter.WriteStartElement("Folder_Parent");
					xmlWriter.WriteEndElement();
				}
				if(this.Folder_SubFolders) {
					xmlWriter.WriteStartElement("Folder_SubFolders");
					xmlWriter.WriteEndElement();
				}
				if(this.Folder_Events) {
					xmlWriter.WriteStartElement("Folder_Events");
					xmlWriter.WriteEndElement();
				}
				if(this.TaskFolderEvent_Task) {
					xmlWriter.WriteStartElement("TaskFolderEvent_Task");
					xmlWriter.WriteEndElement();
				}
				if(this.Task_CreatedBy) {
					xmlWriter.WriteStartElement("Task_CreatedBy");
					xmlWriter.WriteEndElement();
				}
				if(this.User_Company) {
					xmlWriter.WriteStartElement("User_Company");
					xmlWriter.WriteEndElement();
				}
				if(this.User_Networks) {
					xmlWriter.WriteStartElement("User_Networks");
					xmlWriter.WriteEndElement();
				}
				if(this.Network_User) {
					xmlWriter.WriteStartElement("Network_User");
					xmlWriter.WriteEndElement();
				}
				if(this.Task_LastModifiedBy) {
					xmlWriter.WriteStartElement("Task_LastModifiedBy");
					xmlWriter.WriteEndElement();
				}
				if(this.Task_AvailableStatus) {
					xmlWriter.WriteStartElement("Task_AvailableStatus");
					xmlWriter.WriteEndElement();
				}
				if(this.Task_Process) {
					xmlWriter.WriteStartElement("Task_Process");
					xmlWriter.WriteEndElement();
				}
				if(this.Process_Tasks) {
					xmlWriter.WriteStartElement("Process_Tasks");
					xmlWriter.WriteEndElement();
				}
				if(this.Task_Events) {
					xmlWriter.WriteStartElement("Task_Events");
					xmlWriter.WriteEndElement();
				}
				if(this.TaskFolderEvent_CmtStat) {
					xmlWriter.WriteStartElement("TaskFolderEvent_CmtStat");
					xmlWriter.WriteEndElement();
				}
				if(this.TaskFolderEvent_Status) {
					xmlWriter.WriteStartElement("TaskFolderEvent_Status");
					xmlWriter.WriteEndElement();
				}
				if(this.TaskFolderEvent_Folder) {
					xmlWriter.WriteStartElement("TaskFolderEvent_Folder");
					xmlWriter.WriteEndElement();
				}
				if(this.TaskFolderEvent_Action) {
					xmlWriter.WriteStartElement("TaskFolderEvent_Action");
					xmlWriter.WriteEndElement();
				}
				if(this.Action_ActionItems) {
					xmlWriter.WriteStartElement("Action_ActionItems");
					xmlWriter.WriteEndElement();
				}
				if(this.ActionItem_Action) {
					xmlWriter.WriteStartElement("ActionItem_Action");
					xmlWriter.WriteEndElement();
				}
				if(this.AddDocCmt_Status) {
					xmlWriter.WriteStartElement("AddDocCmt_Status");
					xmlWriter.WriteEndElement();
				}
				if(this.AddDocCmt_Action) {
					xmlWriter.WriteStartElement("AddDocCmt_Action");
					xmlWriter.WriteEndElement();
				}
				if(this.AppendToResult_ResultSet) {
					xmlWriter.WriteStartElement("AppendToResult_ResultSet");
					xmlWriter.WriteEndElement();
				}
				if(this.AppendToResult_Action) {
					xmlWriter.WriteStartElement("AppendToResult_Action");
					xmlWriter.WriteEndElement();
				}
				if(this.AssignToFolder_Folder) {
					xmlWriter.WriteStartElement("AssignToFolder_Folder");
					xmlWriter.WriteEndElement();
				}
				if(this.AssignToFolder_Action) {
					xmlWriter.WriteStartElement("AssignToFolder_Action");
					xmlWriter.WriteEndElement();
				}
				if(this.AssignToTask_Task) {
					xmlWriter.WriteStartElement("AssignToTask_Task");
					xmlWriter.WriteEndElement();
				}
				if(this.Task_Items) {
					xmlWriter.WriteStartElement("Task_Items");
					xmlWriter.WriteEndElement();
				}
				if(this.TaskItem_Status) {
					xmlWriter.WriteStartElement("TaskItem_Status");
					xmlWriter.WriteEndElement();
				}
				if(this.Task_UserItems) {
					xmlWriter.WriteStartElement("Task_UserItems");
					xmlWriter.WriteEndElement();
				}
				if(this.UserTaskItem_CreationUser) {
					xmlWriter.WriteStartElement("UserTaskItem_CreationUser");
					xmlWriter.WriteEndElement();
				}
				if(this.UserTaskItem_LastModifiedUser) {
					xmlWriter.WriteStartElement("UserTaskItem_LastModifiedUser");
					xmlWriter.WriteEndElement();
				}
				if(this.UserTaskItem_Status) {
					xmlWriter.WriteStartElement("UserTaskItem_Status");
					xmlWriter.WriteEndElement();
				}
				if(this.AssignToTask_InitialStatus) {
					xmlWriter.WriteStartElement("AssignToTask_InitialStatus");
					xmlWriter.WriteEndElement();
				}
				if(this.AssignToTask_Groups) {
					xmlWriter.WriteStartElement("AssignToTask_Groups");
					xmlWriter.WriteEndElement();
				}
				if(this.ProjectGroup_Project) {
					xmlWriter.WriteStartElement("ProjectGroup_Project");
					xmlWriter.WriteEndElement();
				}
				if(this.Project_Owner) {
					xmlWriter.WriteStartElement("Project_Owner");
					xmlWriter.WriteEndElement();
				}
				if(this.Project_Groups) {
					xmlWriter.WriteStartElement("Project_Groups");
					xmlWriter.WriteEndElement();
				}
				if(this.AssignToTask_Action) {
					xmlWriter.WriteStartElement("AssignToTask_Action");
					xmlWriter.WriteEndElement();
				}
				if(this.SendMail_MailTemplate) {
					xmlWriter.WriteStartElement("SendMail_MailTemplate");
					xmlWriter.WriteEndElement();
				}
				if(this.SendMail_Action) {
					xmlWriter.WriteStartElement("SendMail_Action");
					xmlWriter.WriteEndElement();
				}
				if(this.SendMailToUser_MailTemplate) {
					xmlWriter.WriteStartElement("SendMailToUser_MailTemplate");
					xmlWriter.WriteEndElement();
				}
				if(this.SendMailToUser_User) {
					xmlWriter.WriteStartElement("SendMailToUser_User");
					xmlWriter.WriteEndElement();
				}
				if(this.SendMailToUser_Action) {
					xmlWriter.WriteStartElement("SendMailToUser_Action");
					xmlWriter.WriteEndElement();
				}
				if(this.SetAddField_Field) {
					xmlWriter.WriteStartElement("SetAddField_Field");
					xmlWriter.WriteEndElement();
				}
				if(this.SetAddField_Action) {
					xmlWriter.WriteStartElement("SetAddField_Action");
					xmlWriter.WriteEndElement();
				}
				if(this.Process_ResearchTasks) {
					xmlWriter.WriteStartElement("Process_ResearchTasks");
					xmlWriter.WriteEndElement();
				}
				if(this.ResearchTask_Process) {
					xmlWriter.WriteStartElement("ResearchTask_Process");
					xmlWriter.WriteEndElement();
				}
				if(this.ResearchTask_LastModifiedUser) {
					xmlWriter.WriteStartElement("ResearchTask_LastModifiedUser");
					xmlWriter.WriteEndElement();
				}
				if(this.ResearchTask_CreationUser) {
					xmlWriter.WriteStartElement("ResearchTask_CreationUser");
					xmlWriter.WriteEndElement();
				}
				if(this.AutoSearchFolder_Search) {
					xmlWriter.WriteStartElement("AutoSearchFolder_Search");
					xmlWriter.WriteEndElement();
				}
				if(this.Search_Owner) {
					xmlWriter.WriteStartElement("Search_Owner");
					xmlWriter.WriteEndElement();
				}
				if(this.Search_LastModifiedUser) {
					xmlWriter.WriteStartElement("Search_LastModifiedUser");
					xmlWriter.WriteEndElement();
				}
				if(this.Search_Action) {
					xmlWriter.WriteStartElement("Search_Action");
					xmlWriter.WriteEndElement();
				}
				if(this.AutoSearchFolder_Runs) {
					xmlWriter.WriteStartElement("AutoSearchFolder_Runs");
					xmlWriter.WriteEndElement();
				}
			}
		}
		/// <summary>
		/// Static helpers that write an AutoSearchFolder either as a bare ID reference or as a
		/// change set, and that build or refresh instances from reply XML; being nested, they read
		/// and write the protected backing fields directly.
		/// </summary>
		public class AutoSearchFolderConverter
		{
			/// <summary>
			/// Writes
			/// &lt;AutoSearchFolderReference&gt;&lt;ID&gt;n&lt;/ID&gt;&lt;/AutoSearchFolderReference&gt;;
			/// a null item writes nothing, and the method returns true in both cases.
			/// </summary>
			public static bool ToReferenceXml(AutoSearchFolder u, XmlWriter x) {
				if (u == null) {
					return true;
				}
				x.WriteStartElement("AutoSearchFolderReference");
				x.WriteStartElement("ID");
				x.WriteValue(u.ID);
				x.WriteEndElement();
				x.WriteEndElement();
				return true;
			}
			/// <summary>
			/// Returns true only when some field, nested object or Runs entry was written beyond
			/// the ID, which UpdateItem uses to skip the round trip. omitAttribute suppresses the
			/// Folder or Search element by that name; any other value has no effect here. A null
			/// item returns true without writing.
			/// </summary>
			public static bool ToXml(AutoSearchFolder u, XmlWriter x, string omitAttribute = null)  {
				if (u == null) {
					return true;
				}
				// An item flagged as a reference is sent as its ID alone and counts as changed,
				// since ToReferenceXml returns true.
				if (u.isReference) {
					return ToReferenceXml(u,x);
				}
				bool isChanged = false;
				x.WriteStartElement("AutoSearchFolder");
				x.WriteStartElement("ID");
				x.WriteValue(u.ID);
				x.WriteEndElement();
				// && binds tighter than ||, so Folder is written when it was reassigned or when
				// the current Folder reports its own changes; a Folder loaded from the server and
				// then edited is sent even though m_Folder_changed is false.
				if (u.m_Folder_changed || u.Folder != null && u.Folder.Changed) {
					if (omitAttribute != "Folder") {
						isChanged = true;
						x.WriteStartElement("Folder");
						BusinessLogic.Folder.FolderConverter.ToXml(u.Folder, x);
						x.WriteEndElement();
					}
				}
				if (u.m_Search_changed || u.Search != null && u.Search.Changed) {
					if (omitAttribute != "Search") {
						isChanged = true;
						x.WriteStartElement("Search");
						BusinessLogic.Search.SearchConverter.ToXml(u.Search, x);
						x.WriteEndElement();
					}
				}
				// Plain fields are written only when their own flag is set, so a value restored by
				// FromXml is not sent again.
				if (u.m_PeriodInDays_changed) {
					isChanged = true;
					x.WriteStartElement("PeriodInDays");
					x.WriteValue(u.PeriodInDays);
					x.WriteEndElement();
				}
				if (u.m_AfterUpdate_changed) {
					isChanged = true;
					x.WriteStartElement("AfterUpdate");
					// The boolean goes out as the text 1 or 0.
					if(u.AfterUpdate)
					{
						x.WriteValue("1");
					} else {
						x.WriteValue("0");
					}
					x.WriteEndElement();
				}
				if (u.m_lastrun_changed) {
					isChanged = true;
					x.WriteStartElement("lastrun");
					x.WriteValue(Helper.DateTimeToStr(u.lastrun));
					x.WriteEndElement();
				}
				// The Runs element is written on every full serialization, even when it ends up
				// empty, and does not by itself mark the object as changed.
				x.WriteStartElement("Runs");
				// Removed entries are sent as ID references only, ahead of the current and added
				// entries.
				List<AutoSearchLog> removedRunsElements = u.Runs.GetRemovedItems();
				if (removedRunsElements.Count > 0) {
					x.WriteStartElement("Removed");
					foreach (AutoSearchLog i in removedRunsElements) {
						isChanged = true;
						AutoSearchLog.AutoSearchLogConverter.ToReferenceXml(i, x);
					}
					x.WriteEndElement();
				}
				List<AutoSearchLog> currentRunsElements = u.Runs.GetItems();
                if (currentRunsElements.Count > 0)
                {
					// Items is opened whenever there are current entries, but only entries whose
					// Changed is true are written inside it, each passing Search as the attribute
					// to omit; with three entries of which one changed, the element holds one
					// child.
					x.WriteStartElement("Items");
					foreach (AutoSearchLog i in currentRunsElements) {
						if (i.Changed) {
							isChanged = true;
                            AutoSearchLog.AutoSearchLogConverter.ToXml(i, x, "Search");
						}
					}
					x.WriteEndElement();
				}
				// Added entries are written in full, apart from the omitted Search, and each one
				// marks the object as changed.
				List<AutoSearchLog> addedRunsElements = u.Runs.GetAddedItems();
				if (addedRunsElements.Count > 0) {
					x.WriteStartElement("Added");
					foreach (AutoSearchLog i in addedRunsElements) {
						isChanged = true;
                        AutoSearchLog.AutoSearchLogConverter.ToXml(i, x, "Search");
					}
					x.WriteEndElement();
				}
				x.WriteEndElement();
				
				// Closes the AutoSearchFolder element; callers wrap the output in their own Create
				// or Update element.
				x.WriteEndElement();
				return isChanged;
			}
			/// <summary>
			/// Builds a new object from a full AutoSearchFolder element or an
			/// AutoSearchFolderReference element; a null node gives null. The full form needs ID,
			/// Folder, Search, PeriodInDays, AfterUpdate and lastrun children: for a missing one
			/// the indexer returns null and the access throws NullReferenceException, and a
			/// non-numeric ID makes Int32.Parse throw.
			/// </summary>
			public static AutoSearchFolder FromXml(XmlNode x) {
				if (x == null) {
					return null;
				}
				if (x.Name.Equals("AutoSearchFolder")) {
					AutoSearchFolder u = new AutoSearchFolder();	
					u.ID = Int32.Parse(x["ID"].InnerText);
						// Values go straight into the backing fields and each flag is cleared
						// afterwards, so none of these fields counts as changed after loading.
						u.m_Folder = BusinessLogic.Folder.FolderConverter.FromXml(x["Folder"].FirstChild);
						u.m_Folder_changed = false;
						u.m_Search = BusinessLogic.Search.SearchConverter.FromXml(x["Search"].FirstChild);
						u.m_Search_changed = false;
						// The value is parsed with the invariant culture, matching the format the
						// XML writer uses, so "1.5" reads the same under any culture.
						u.m_PeriodInDays = Double.Parse(x["PeriodInDays"].InnerText, CultureInfo.InvariantCulture);
						u.m_PeriodInDays_changed = false;
						u.m_AfterUpdate = Helper.ParseBool(x["AfterUpdate"].InnerText);
						u.m_AfterUpdate_changed = false;
						u.m_lastrun = Helper.ParseDateTime(x["lastrun"].InnerText);
						u.m_lastrun_changed = false;
					// Without a Runs element the object keeps the empty list from the constructor;
					// with one, every child becomes an AutoSearchLog in document order.
					if(x["Runs"] != null) {
						List<AutoSearchLog> l = new List<AutoSearchLog>();
						foreach(XmlNode n in x["Runs"].ChildNodes) {
							l.Add(AutoSearchLog.AutoSearchLogConverter.FromXml(n));
						}
						u.Runs = new SList<AutoSearchLog>(l);
					}
					u.isReference = false;
					return u;
				} else if (x.Name.Equals("AutoSearchFolderReference")) {
					// A reference carries only the ID; Folder and Search stay null and Runs stays
					// empty.
					return new AutoSearchFolder() {ID = Int32.Parse(x["ID"].InnerText), isReference = true};
				} else {
					// Any other element name is rejected.
					throw new Exception ("XML Error");
				}
            }
			/// <summary>
			/// Refreshes an existing object in place, so callers holding it see the server's
			/// values; a null target falls back to building a new one. Folder and Search are
			/// refreshed through their converters' two-argument FromXml, passing in the current
			/// nested objects.
			/// </summary>
			public static AutoSearchFolder FromXml(AutoSearchFolder u, XmlNode x) { 
				if (x == null) {
					return null;
				}
				if (u == null) {
					return FromXml(x);
				}
				if (x.Name.Equals("AutoSearchFolder")) {
					u.ID = Int32.Parse(x["ID"].InnerText);
						u.m_Folder = BusinessLogic.Folder.FolderConverter.FromXml(u.m_Folder, x["Folder"].FirstChild);
						u.m_Folder_changed = false;
						u.m_Search = BusinessLogic.Search.SearchConverter.FromXml(u.m_Search, x["Search"].FirstChild);
						u.m_Search_changed = false;
						u.m_PeriodInDays = Double.Parse(x["PeriodInDays"].InnerText, CultureInfo.InvariantCulture);
						u.m_PeriodInDays_changed = false;
						u.m_AfterUpdate = Helper.ParseBool(x["AfterUpdate"].InnerText);
						u.m_AfterUpdate_changed = false;
						u.m_lastrun = Helper.ParseDateTime(x["lastrun"].InnerText);
						u.m_lastrun_changed = false;
					// When the reply has no Runs element the existing Runs list is kept as it was;
					// otherwise it is replaced by a new list of the returned entries.
					if(x["Runs"] != null) {
						List<AutoSearchLog> l = new List<AutoSearchLog>();
						foreach(XmlNode n in x["Runs"].ChildNodes) {
							l.Add(AutoSearchLog.AutoSearchLogConverter.FromXml(n));
						}
						u.Runs = new SList<AutoSearchLog>(l);
					}
					u.isReference = false;
					return u; 
				} else if (x.Name.Equals("AutoSearchFolderReference")) {
					// A reference reply updates only the ID and the reference flag, leaving every
					// other field and its change flag as it was.
					u.ID = Int32.Parse(x["ID"].InnerText);
					u.isReference = true;
					return u; 
				} else {
					// Unlike the one-argument overload, the exception message here is the node's
					// inner text.
					throw new Exception (x.InnerText);
				}
			}
		}
		#region Properties
        /// <summary>
        /// Backing field for Folder; its flag tells ToXml to send the association even when the
        /// folder itself is unchanged.
        /// </summary>
        protected Folder m_Folder;
        protected bool m_Folder_changed;
		/// <summary>
		/// Gets or sets the associated 'Folder' object.
		/// </summary>
        public Folder Folder {
            get { return m_Folder;  }
            // Every assignment marks the field changed, even when the same value is assigned
            // again.
            set {
                m_Folder = value;
                m_Folder_changed = true;
            }
        }
        /// <summary>
        /// Passing false assigns the folder without marking it, so ToXml sends it only if the
        /// folder itself reports changes.
        /// </summary>
        public void SetFolder(Folder value, bool changed=true) {
            m_Folder = value;
            m_Folder_changed = changed;
        }

        protected Search m_Search;
        protected bool m_Search_changed;
		/// <summary>
		/// Gets or sets the associated 'Search' object.
		/// </summary>
        public Search Search {
            get { return m_Search;  }
            set {
                m_Search = value;
                m_Search_changed = true;
            }
        }
        /// <summary>
        /// Same as SetFolder: with changed false the search is written only when it reports its own
        /// changes.
        /// </summary>
        public void SetSearch(Search value, bool changed=true) {
            m_Search = value;
            m_Search_changed = changed;
        }

		
		// Ordered properties
        protected double m_PeriodInDays;
        protected bool m_PeriodInDays_changed;
		/// <summary>
		/// FromXml reads this with the invariant culture; nothing here limits its range, so zero or
		/// negative values pass through.
		/// </summary>
		public double PeriodInDays {
			get {
				return m_PeriodInDays;
			}
			set {
				m_PeriodInDays = value;
				m_PeriodInDays_changed = true;
			}
		}
        protected bool m_AfterUpdate;
        protected bool m_AfterUpdate_changed;
		public bool AfterUpdate {
			get {
				return m_AfterUpdate;
			}
			set {
				m_AfterUpdate = value;
				m_AfterUpdate_changed = true;
			}
		}
        protected DateTime m_lastrun;
        protected bool m_lastrun_changed;
		/// <summary>
		/// The setter is protected, and FromXml writes the backing field directly, so a loaded
		/// lastrun is never marked changed.
		/// </summary>
		public DateTime lastrun {
			get {
				return m_lastrun;
			}
			protected set {
				m_lastrun = value;
				m_lastrun_changed = true;
			}
		}
		#endregion Properties
		#region Collections
		/// <summary>
		/// Never null after construction; FromXml may replace it with a new list built from the
		/// reply.
		/// </summary>
		public SList<AutoSearchLog> Runs { get; protected set; }
		#endregion Collections
				
        /// <summary>
        /// Stays 0, the int default, for a new object until CreateItem merges the server reply,
        /// which sets it from the reply's ID element.
        /// </summary>
        public int ID { get; protected set; }
        /// <summary>
        /// When true, ToXml writes only the ID, so any field changes on this instance are not sent.
        /// </summary>
        public bool isReference { get; set; }
		
		/// <summary>
		/// Creating Runs here lets ToXml and Changed call its methods without null checks.
		/// </summary>
		public AutoSearchFolder() {
			this.Runs = 
			new SList<AutoSearchLog>();
		}
        /// <summary>
        /// True when any field flag is set or the Runs list or one of its entries reports a change;
        /// a nested Folder or Search that changed on its own is not counted here, though ToXml
        /// still sends it.
        /// </summary>
        public virtual bool Changed {
            get {
                return m_Folder_changed
                    || m_Search_changed
                    || m_PeriodInDays_changed
                    || m_AfterUpdate_changed
                    || m_lastrun_changed
                    || AutoSearchLog.ListChanged(Runs);
            }
        }
        /// <summary>
        /// Returns a new instance carrying only the ID and the reference flag; the original keeps
        /// its fields and flags.
        /// </summary>
        public virtual AutoSearchFolder GetReference() {
            return new AutoSearchFolder() { ID = ID, isReference = true };
        }

		
        /// <summary>
        /// True when the list itself reports changes or any current item does; an unchanged empty
        /// list gives false.
        /// </summary>
        public static bool ListChanged(SList<AutoSearchFolder> list) {
            if (list.Changed()) {
                return true;
            }
            foreach(AutoSearchFolder item in list.GetItems()) {
                if (item.Changed) {
                    return true;
                }
            }
            return false;
        }
		
		
		
		#region CRUD
		/// <summary>
		/// Creates a new object in the database.
		/// </summary>
		public static void CreateItem(AutoSearchFolder item) {
			// Sends <Create> wrapping the item's change set; for a new item the ID written is 0,
			// and merging the reply gives it the server's ID and clears its field flags.
			TextWriter writer = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(writer);
			
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Create");
			// Only fields whose flags are set are written, so a property that was never assigned
			// is left out of the create request.
			AutoSearchFolderConverter.ToXml(item, xmlWriter);
			xmlWriter.WriteEndElement();
			
			// Server XML
			MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(response.ReturnStr);
			// Merging into the same instance keeps references held by callers valid.
			AutoSearchFolderConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
			
		}
		/// <summary>
		/// Updates an existing object in the database.
		/// </summary>
		public static void UpdateItem(AutoSearchFolder item) {
			// XML serialize
			TextWriter writer = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(writer);
			
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Update");
			// When ToXml reports nothing beyond the ID, no request is sent and the partly written
			// XML is dropped, so an unmodified item costs no round trip.
			if (AutoSearchFolderConverter.ToXml(item, xmlWriter)) {
				xmlWriter.WriteEndElement();
			
				MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());	
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.XmlResolver = null;
				xmlDoc.LoadXml(response.ReturnStr);	 
				// Merging the reply clears the field flags, so a second UpdateItem without further
				// edits sends nothing unless Runs or a nested object still reports changes.
				AutoSearchFolderConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
			// end XML deserialize
			}
		}
		/// <summary>
		/// Deletes an existing object in the database.
		/// </summary>
		public static void DeleteItem(AutoSearchFolder item) {
			// XML serialize
			TextWriter writer = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(writer);
			
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Delete");
			// Delete sends only the ID reference; a null item yields an empty Delete element.
			AutoSearchFolderConverter.ToReferenceXml(item, xmlWriter);
			xmlWriter.WriteEndElement();
			// end XML serialize
			
			MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());   
			
			// XML deserialize
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			// The reply is parsed so that malformed XML raises an exception; its content is not
			// read and the item is left unchanged.
			xmlDoc.LoadXml(response.ReturnStr);    
			// end XML deserialize
		}
		#endregion CRUD
		

    }
}
