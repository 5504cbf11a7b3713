/*
 * Builds XML requests for fetching AutoSearch records, and converts AutoSearch objects to and from
 * the XML exchanged with the message service. AutoSearchQuery holds one flag per related link;
 * WriteFollow turns each set flag into an empty element inside the request, and the two Execute
 * overloads send a Get request and decode the reply through AutoSearchConverter.FromXml.
 * AutoSearchConverter.ToXml writes the ID plus only the fields whose change flags are set, and its
 * return value tells callers whether anything changed. FromXml either builds a new object or
 * refreshes an existing one, and clears each change flag it loads, so a freshly read object does
 * not resend those fields.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml;

namespace BusinessLogic {
	public partial class AutoSearch {
		/// <summary>
		/// Set only inside this class, by the converter when reading XML and by GetReference; a new
		/// object keeps 0 until a reply is merged back into it.
		/// </summary>
		public int ID { get; protected set; }
		/// <summary>
		/// When true the object carries only its ID: ToXml then writes just an AutoSearchReference
		/// element, and FromXml sets this from the element name it reads.
		/// </summary>
		public bool isReference { get; set; }

		/**
		 * Queries
		 */
		public class AutoSearchQuery {
			/// <summary>
			/// Each flag, when true, makes WriteFollow emit an empty element of the same name in
			/// the Get request; all default to false, so a fresh query adds no such elements.
			/// </summary>
			public bool AutoSearch_Search;
			public bool Search_Owner;
			public bool User_Company;
			public bool User_Networks;
			public bool Network_User;
			public bool Search_LastModifiedUser;
			public bool Search_Action;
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
			public bool SendMailToUser_MailTemplate;
			public bool SendMailToUser_User;
			public bool SendMailToUser_Action;
			public bool SetAddField_Field;
			public bool SetAddField_Action;
			public bool AutoSearch_AppendAfterResult;
			public bool AutoSearch_Action;
			public bool AutoSearch_Runs;

			/// <summary>
			/// Fetches one AutoSearch by ID: the request is a Get element holding an
			/// AutoSearchReference with the follow flags and then the ID, and the reply root's
			/// first child is decoded. If that root has no children, FromXml receives null and
			/// returns null.
			/// </summary>
			public AutoSearch Execute(int ID) {
				TextWriter stringWriter = new StringWriter();
				XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);

				xmlWriter.WriteStartDocument();
				xmlWriter.WriteStartElement("Get");
				xmlWriter.WriteStartElement("AutoSearchReference");
				// Follow elements go inside the reference element, ahead of the ID element.
				WriteFollow(xmlWriter);
				xmlWriter.WriteStartElement("ID"); xmlWriter.WriteValue(ID); xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();

				// ExecuteProcess takes the command id and the request text; its ReturnStr holds
				// the reply XML, and LoadXml throws XmlException if that text is not well-formed.
				VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
				XmlDocument doc = new XmlDocument();
				doc.LoadXml(response.ReturnStr);

				// The reply wraps the result in a root element, so the object is its first child;
				// that child may be a full AutoSearch or an AutoSearchReference, and FromXml
				// throws for any other name.
				return AutoSearch.AutoSearchConverter.FromXml(doc.DocumentElement.FirstChild);
			}

			/// <summary>
			/// Requests AutoSearch records with no ID in the request; each child of the reply's
			/// root becomes one list entry, so an empty root yields an empty list.
			/// </summary>
			public List<AutoSearch> Execute() {
				TextWriter stringWriter = new StringWriter();
				XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);

				xmlWriter.WriteStartDocument();
				xmlWriter.WriteStartElement("Get");
				xmlWriter.WriteStartElement("AutoSearch");
				WriteFollow(xmlWriter);
				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();

				VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
				XmlDocument doc = new XmlDocument();
				doc.LoadXml(response.ReturnStr);

				List<AutoSearch> list = new List<AutoSearch>();
				// Every child node is passed to FromXml, which throws unless the node's name is
				// AutoSearch or AutoSearchReference.
				foreach (XmlNode child in doc.DocumentElement.ChildNodes) {
					list.Add(AutoSearch.AutoSearchConverter.FromXml(child));
				}
				return list;
			}

			/// <summary>
			/// Writes one empty element per true flag, in the fixed order of the checks below, into
			/// whichever element the caller has open; with no flags set it writes nothing. Example:
			/// with only Search_Owner and Search_Action true, the output is &lt;Search_Owner
			/// /&gt;&lt;Search_Action /&gt;.
			/// </summary>
			public void WriteFollow(XmlTextWriter xmlWriter) {
				if (AutoSearch_Search == true) {
					xmlWriter.WriteStartElement("AutoSearch_Search");
					xmlWriter.WriteEndElement();
				}
				if (Search_Owner == true) {
					xmlWriter.WriteStartElement("Search_Owner");
					xmlWriter.WriteEndElement();
				}
				if (User_Company == true) {
					xmlWriter.WriteStartElement("User_Company");
					xmlWriter.WriteEndElement();
				}
				if (User_Networks == true) {
					xmlWriter.WriteStartElement("User_Networks");
					xmlWriter.WriteEndElement();
				}
				if (Network_User == true) {
					xmlWriter.WriteStartElement("Network_User");
					xmlWriter.WriteEndElement();
				}
				if (Search_LastModifiedUser == true) {
					xmlWriter.WriteStartElement("Search_LastModifiedUser");
					xmlWriter.WriteEndElement();
				}
				if (Search_Action == true) {
					xmlWriter.WriteStartElement("Search_Action");
					xmlWriter.WriteEndElement();
				}
				if (Action_ActionItems == true) {
					xmlWriter.WriteStartElement("Action_ActionItems");
					xmlWriter.WriteEndElement();
				}
				if (ActionItem_Action == true) {
					xmlWriter.WriteStartElement("ActionItem_Action");
					xmlWriter.WriteEndElement();
				}
				if (AddDocCmt_Status == true) {
					xmlWriter.WriteStartElement("AddDocCmt_Status");
					xmlWriter.WriteEndElement();
				}
				if (AddDocCmt_Action == true) {
					xmlWriter.WriteStartElement("AddDocCmt_Action");
					xmlWriter.WriteEndElement();
				}
				if (AppendToResult_ResultSet == true) {
					xmlWriter.WriteStartElement("AppendToResult_ResultSet");
					xmlWriter.WriteEndElement();
				}
				if (AppendToResult_Action == true) {
					xmlWriter.WriteStartElement("AppendToResult_Action");
					xmlWriter.WriteEndElement();
				}
				if (AssignToFolder_Folder == true) {
					xmlWriter.WriteStartElement("AssignToFolder_Folder");
					xmlWriter.WriteEndElement();
				}
				if (Folder_Parent == true) {
					xmlWriter.WriteStartElement("Folder_Parent");
					xmlWriter.WriteEndElement();
				}
				if (Folder_SubFolders == true) {
					xmlWriter.WriteStartElement("Folder_SubFolders");
					xmlWriter.WriteEndElement();
				}
				if (Folder_Events == true) {
					xmlWriter.WriteStartElement("Folder_Events");
					xmlWriter.WriteEndElement();
				}
				if (TaskFolderEvent_Task == true) {
					xmlWriter.WriteStartElement("TaskFolderEvent_Task");
					xmlWriter.WriteEndElement();
				}
				if (Task_CreatedBy == true) {
					xmlWriter.WriteStartElement("Task_CreatedBy");
					xmlWriter.WriteEndElement();
				}
				if (Task_LastModifiedBy == true) {
					xmlWriter.WriteStartElement("Task_LastModifiedBy");
					xmlWriter.WriteEndElement();
				}
				if (Task_AvailableStatus == true) {
					xmlWriter.WriteStartElement("Task_AvailableStatus");
					xmlWriter.WriteEndElement();
				}
				if (Task_Process == true) {
					xmlWriter.WriteStartElement("Task_Process");
					xmlWriter.WriteEndElement();
				}
				if (Process_Tasks == true) {
					xmlWriter.WriteStartElement("Process_Tasks");
					xmlWriter.WriteEndElement();
				}
				if (Task_Events == true) {
					xmlWriter.WriteStartElement("Task_Events");
					xmlWriter.WriteEndElement();
				}
				if (TaskFolderEvent_CmtStat == true) {
					xmlWriter.WriteStartElement("TaskFolderEvent_CmtStat");
					xmlWriter.WriteEndElement();
				}
				if (TaskFolderEvent_Status == true) {
					xmlWriter.WriteStartElement("TaskFolderEvent_Status");
					xmlWriter.WriteEndElement();
				}
				if (TaskFolderEvent_Folder == true) {
					xmlWriter.WriteStartElement("TaskFolderEvent_Folder");
					xmlWriter.WriteEndElement();
				}
				if (TaskFolderEvent_Action == true) {
					xmlWriter.WriteStartElement("TaskFolderEvent_Action");
					xmlWriter.WriteEndElement();
				}
				if (Task_Items == true) {
					xmlWriter.WriteStartElement("Task_Items");
					xmlWriter.WriteEndElement();
				}
				if (TaskItem_Status == true) {
					xmlWriter.WriteStartElement("TaskItem_Status");
					xmlWriter.WriteEndElement();
				}
				if (Task_UserItems == true) {
					xmlWriter.WriteStartElement("Task_UserItems");
					xmlWriter.WriteEndElement();
				}
				if (UserTaskItem_CreationUser == true) {
					xmlWriter.WriteStartElement("UserTaskItem_CreationUser");
					xmlWriter.WriteEndElement();
				}
				if (UserTaskItem_LastModifiedUser == true) {
					xmlWriter.WriteStartElement("UserTaskItem_LastModifiedUser");
					xmlWriter.WriteEndElement();
				}
				if (UserTaskItem_Status == true) {
					xmlWriter.WriteStartElement("UserTaskItem_Status");
					xmlWriter.WriteEndElement();
				}
				if (Process_ResearchTasks == true) {
					xmlWriter.WriteStartElement("Process_ResearchTasks");
					xmlWriter.WriteEndElement();
				}
				if (ResearchTask_Process == true) {
					xmlWriter.WriteStartElement("ResearchTask_Process");
					xmlWriter.WriteEndElement();
				}
				if (ResearchTask_LastModifiedUser == true) {
					xmlWriter.WriteStartElement("ResearchTask_LastModifiedUser");
					xmlWriter.WriteEndElement();
				}
				if (ResearchTask_CreationUser == true) {
					xmlWriter.WriteStartElement("ResearchTask_CreationUser");
					xmlWriter.WriteEndElement();
				}
				if (AssignToFolder_Action == true) {
					xmlWriter.WriteStartElement("AssignToFolder_Action");
					xmlWriter.WriteEndElement();
				}
				if (AssignToTask_Task == true) {
					xmlWriter.WriteStartElement("AssignToTask_Task");
					xmlWriter.WriteEndElement();
				}
				if (AssignToTask_InitialStatus == true) {
					xmlWriter.WriteStartElement("AssignToTask_InitialStatus");
					xmlWriter.WriteEndElement();
				}
				if (AssignToTask_Groups == true) {
					xmlWriter.WriteStartElement("AssignToTask_Groups");
					xmlWriter.WriteEndElement();
				}
				if (ProjectGroup_Project == true) {
					xmlWriter.WriteStartElement("ProjectGroup_Project");
					xmlWriter.WriteEndElement();
				}
				if (Project_Owner == true) {
					xmlWriter.WriteStartElement("Project_Owner");
					xmlWriter.WriteEndElement();
				}
				if (Project_Groups == true) {
					xmlWriter.WriteStartElement("Project_Groups");
					xmlWriter.WriteEndElement();
				}
				if (AssignToTask_Action == true) {
					xmlWriter.WriteStartElement("AssignToTask_Action");
					xmlWriter.WriteEndElement();
				}
				if (SendMail_MailTemplate == true) {
					xmlWriter.WriteStartElement("SendMail_MailTemplate");
					xmlWriter.WriteEndElement();
				}
				if (SendMail_Action == true) {
					xmlWriter.WriteStartElement("SendMail_Action");
					xmlWriter.WriteEndElement();
				}
				if (SendMailToUser_MailTemplate == true) {
					xmlWriter.WriteStartElement("SendMailToUser_MailTemplate");
					xmlWriter.WriteEndElement();
				}
				if (SendMailToUser_User == true) {
					xmlWriter.WriteStartElement("SendMailToUser_User");
					xmlWriter.WriteEndElement();
				}
				if (SendMailToUser_Action == true) {
					xmlWriter.WriteStartElement("SendMailToUser_Action");
					xmlWriter.WriteEndElement();
				}
				if (SetAddField_Field == true) {
					xmlWriter.WriteStartElement("SetAddField_Field");
					xmlWriter.WriteEndElement();
				}
				if (SetAddField_Action == true) {
					xmlWriter.WriteStartElement("SetAddField_Action");
					xmlWriter.WriteEndElement();
				}
				if (AutoSearch_AppendAfterResult == true) {
					xmlWriter.WriteStartElement("AutoSearch_AppendAfterResult");
					xmlWriter.WriteEndElement();
				}
				if (AutoSearch_Action == true) {
					xmlWriter.WriteStartElement("AutoSearch_Action");
					xmlWriter.WriteEndElement();
				}
				if (AutoSearch_Runs == true) {
					xmlWriter.WriteStartElement("AutoSearch_Runs");
					xmlWriter.WriteEndElement();
				}
			}
		}

		/**
		 * XmlConverter
		 */
		public class AutoSearchConverter {
			/// <summary>
			/// Writes an AutoSearchReference element holding only the ID, or nothing for null; it
			/// returns true in both cases, so UpdateItem sends a request whenever the item is null
			/// or a reference.
			/// </summary>
			public static bool ToReferenceXml(AutoSearch u, XmlWriter x) {
				if (u == null) {
					return true;
				}

				x.WriteStartElement("AutoSearchReference");
				x.WriteStartElement("ID"); x.WriteValue(u.ID); x.WriteEndElement();
				x.WriteEndElement();

				return true;
			}

			/// <summary>
			/// Returns true only if at least one field or Runs entry was written. A nested Search,
			/// AppendAfterResult or Action is written when either this object's own flag is set or
			/// the nested object reports Changed, unless its name equals omitAttribute.
			/// </summary>
			public static bool ToXml(AutoSearch u, XmlWriter x, String omitAttribute = null) {
				if (u == null) {
					return true;
				}
				// A reference object carries only an ID, so it is written in the short form and
				// its field flags are ignored.
				if (u.isReference) {
					return ToReferenceXml(u, x);
				}

				bool retVal = false;
				// The element is always opened and the ID always written, so a call with nothing
				// changed still outputs <AutoSearch><ID>n</ID><Runs /></AutoSearch> and returns
				// false.
				x.WriteStartElement("AutoSearch");
				// primitive
				x.WriteStartElement("ID"); x.WriteValue(u.ID); x.WriteEndElement();
				if (u.m_Name_changed) {
					retVal = true;
					x.WriteStartElement("Name");
						x.WriteValue(u.Name);
					x.WriteEndElement();
				}
				if (u.m_Comment_changed) {
					retVal = true;
					x.WriteStartElement("Comment");
						x.WriteValue(u.Comment);
					x.WriteEndElement();
				}
				// The outer Search element is this object's field name; the nested converter
				// writes the Search inside it, which FromXml later reads back through the first
				// child of that element.
				if (u.m_Search_changed || (u.Search != null && u.Search.Changed)) {
					if (omitAttribute != "Search") {
						retVal = true;
						x.WriteStartElement("Search");
						Search.SearchConverter.ToXml(u.Search, x);
						x.WriteEndElement();
					}
				}
				if (u.m_AppendAfterResult_changed || (u.AppendAfterResult != null && u.AppendAfterResult.Changed)) {
					if (omitAttribute != "AppendAfterResult") {
						retVal = true;
						x.WriteStartElement("AppendAfterResult");
						ResultSet.ResultSetConverter.ToXml(u.AppendAfterResult, x);
						x.WriteEndElement();
					}
				}
				// Booleans travel as the text 1 or 0.
				if (u.m_AppendAfterResult_wholefam_changed) {
					retVal = true;
					x.WriteStartElement("AppendAfterResult_wholefam");
					if (u.AppendAfterResult_wholefam)
						x.WriteValue("1");
					else
						x.WriteValue("0");
					x.WriteEndElement();
				}
				if (u.m_MinDate_changed) {
					retVal = true;
					x.WriteStartElement("MinDate");
						// Dates are formatted by Helper.DateTimeToStr and read back by
						// Helper.ParseDateTime, so the two have to agree on the text format.
						x.WriteValue(Helper.DateTimeToStr(u.MinDate));
					x.WriteEndElement();
				}
				if (u.m_Period_changed) {
					retVal = true;
					x.WriteStartElement("Period");
						// The period is sent as total seconds, a double; for example 90 minutes is
						// written as 5400, and FromXml turns that back into
						// TimeSpan.FromSeconds(5400).
						x.WriteValue(u.Period.TotalSeconds);
					x.WriteEndElement();
				}
				if (u.m_AfterUpdate_changed) {
					retVal = true;
					x.WriteStartElement("AfterUpdate");
					if (u.AfterUpdate)
						x.WriteValue("1");
					else
						x.WriteValue("0");
					x.WriteEndElement();
				}
				// lastrun and nextrun have protected setters, so their flags can only be raised
				// from inside AutoSearch or a subclass; a freshly loaded object does not send
				// them.
				if (u.m_lastrun_changed) {
					retVal = true;
					x.WriteStartElement("lastrun");
						x.WriteValue(Helper.DateTimeToStr(u.lastrun));
					x.WriteEndElement();
				}
				if (u.m_nextrun_changed) {
					retVal = true;
					x.WriteStartElement("nextrun");
						x.WriteValue(Helper.DateTimeToStr(u.nextrun));
					x.WriteEndElement();
				}
				if (u.m_IsActive_changed) {
					retVal = true;
					x.WriteStartElement("IsActive");
					if (u.IsActive)
						x.WriteValue("1");
					else
						x.WriteValue("0");
					x.WriteEndElement();
				}
				// As with Search, a change inside the nested Action is enough to resend it, even
				// if the Action reference itself was never reassigned.
				if (u.m_Action_changed || (u.Action != null && u.Action.Changed)) {
					if (omitAttribute != "Action") {
						retVal = true;
						x.WriteStartElement("Action");
						BusinessLogic.ActionItems.Action.ActionConverter.ToXml(u.Action, x);
						x.WriteEndElement();
					}
				}
				// list
				x.WriteStartElement("Runs");
					// Runs is written as up to three groups: Removed entries as references only,
					// Items holding the changed existing entries, and Added entries in full.
					List<AutoSearchLog> rList_Runs = u.Runs.GetRemovedItems();
					// Each removed entry counts as a change, so removing a log alone makes
					// UpdateItem send a request.
					if (rList_Runs.Count > 0) {
						x.WriteStartElement("Removed");
						foreach (AutoSearchLog obj in rList_Runs) {
							retVal = true;
							AutoSearchLog.AutoSearchLogConverter.ToReferenceXml(obj, x);
						}
						x.WriteEndElement();
					}
					List<AutoSearchLog> cList_Runs = u.Runs.GetItems();
					// The Items wrapper is written whenever the list has entries, but only changed
					// entries go into it and only they set retVal; three unchanged entries produce
					// an empty <Items /> and leave the return value false.
					if (cList_Runs.Count > 0) {
						x.WriteStartElement("Items");
						foreach (AutoSearchLog obj in cList_Runs) {
							if (obj.Changed) {
								retVal = true;
								// Passing "Search" as omitAttribute leaves out each log's Search
								// field; FromXml relinks it to this AutoSearch on reading.
								AutoSearchLog.AutoSearchLogConverter.ToXml(obj, x, "Search");
							}
						}
						x.WriteEndElement();
					}
					List<AutoSearchLog> aList_Runs = u.Runs.GetAddedItems();
					if (aList_Runs.Count > 0) {
						x.WriteStartElement("Added");
						foreach (AutoSearchLog obj in aList_Runs) {
							retVal = true;
							AutoSearchLog.AutoSearchLogConverter.ToXml(obj, x, "Search");
						}
						x.WriteEndElement();
					}
				// Closes Runs and then AutoSearch; both end calls are needed to keep the caller's
				// open elements balanced.
				x.WriteEndElement();
				x.WriteEndElement();

				return retVal;
			}

			/// <summary>
			/// Builds a new object from either a full AutoSearch element or an AutoSearchReference;
			/// a null node yields null and any other element name throws. Every scalar and object
			/// child except Runs must be present, since each is read through the indexer without a
			/// null check and a missing one raises NullReferenceException.
			/// </summary>
			public static AutoSearch FromXml(XmlNode x) {
				if (x == null) {
					return null;
				}

				if (x.Name.Equals("AutoSearch")) {
					AutoSearch u = new AutoSearch();

					// primitive
					u.ID = int.Parse(x["ID"].InnerText);
					// Each value goes straight into the backing field and its flag is cleared, so
					// the loaded object's own field flags are all false.
					u.m_Name = x["Name"].InnerText;
					u.m_Name_changed = false;
					u.m_Comment = x["Comment"].InnerText;
					u.m_Comment_changed = false;
					// object
					u.m_Search = BusinessLogic.Search.SearchConverter.FromXml(x["Search"].FirstChild);
					u.m_Search_changed = false;
					// object
					u.m_AppendAfterResult = BusinessLogic.ResultSet.ResultSetConverter.FromXml(x["AppendAfterResult"].FirstChild);
					u.m_AppendAfterResult_changed = false;
					// primitive
					u.m_AppendAfterResult_wholefam = Helper.ParseBool(x["AppendAfterResult_wholefam"].InnerText);
					u.m_AppendAfterResult_wholefam_changed = false;
					u.m_MinDate = Helper.ParseDateTime(x["MinDate"].InnerText);
					u.m_MinDate_changed = false;
					double tmpPeriod;
					// Period is parsed as invariant-culture seconds that may carry a decimal
					// point, exponent or thousands separators, so "1,800" gives 30 minutes; if
					// parsing fails m_Period keeps its value, which is TimeSpan.Zero for this new
					// object.
					if (Double.TryParse(x["Period"].InnerText, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out tmpPeriod)) {
						u.m_Period = TimeSpan.FromSeconds(tmpPeriod);
					}
					u.m_Period_changed = false;
					u.m_AfterUpdate = Helper.ParseBool(x["AfterUpdate"].InnerText);
					u.m_AfterUpdate_changed = false;
					u.m_lastrun = Helper.ParseDateTime(x["lastrun"].InnerText);
					u.m_lastrun_changed = false;
					u.m_nextrun = Helper.ParseDateTime(x["nextrun"].InnerText);
					u.m_nextrun_changed = false;
					u.m_IsActive = Helper.ParseBool(x["IsActive"].InnerText);
					u.m_IsActive_changed = false;
					// object
					u.m_Action = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(x["Action"].FirstChild);
					u.m_Action_changed = false;
					// object lists
					if (x["Runs"] != null) {
						List<AutoSearchLog> list_Runs = new List<AutoSearchLog>();
						foreach (XmlNode child in x["Runs"].ChildNodes) {
							AutoSearchLog obj = AutoSearchLog.AutoSearchLogConverter.FromXml(child);
						    // SetSearch with false links each log back to its owner without
						    // marking the log changed, matching the Search field that ToXml leaves
						    // out.
						    obj.SetSearch(u, false);
							list_Runs.Add(obj);
						}
						// The list is replaced by a new SList built from the loaded entries.
						u.Runs = new SList<AutoSearchLog>(list_Runs);
					}
					u.isReference = false;

					return u;
				} else if (x.Name.Equals("AutoSearchReference")) {
					// A reference node gives an object with only the ID set; all other fields keep
					// their defaults and Runs stays empty.
					AutoSearch u = new AutoSearch();
					// primitive
					u.ID = int.Parse(x["ID"].InnerText);
					u.isReference = true;
					return u;
				} else {
					throw new Exception("XML Error");
				}
			}

			/// <summary>
			/// Refreshes an existing object in place, so callers holding the instance see the new
			/// values; a null u falls back to building a new object, and a null node returns null
			/// without touching u. The nested Search, AppendAfterResult and Action are passed to
			/// their converters together with the current instances, while Runs entries are always
			/// built anew.
			/// </summary>
			public static AutoSearch FromXml(AutoSearch u, XmlNode x) {
				if (x == null) {
					return null;
				}
				if (u == null) {
					return FromXml(x);
				}
				if (x.Name.Equals("AutoSearch")) {
					// primitive
					u.ID = int.Parse(x["ID"].InnerText);
					u.m_Name = x["Name"].InnerText;
					u.m_Name_changed = false;
					u.m_Comment = x["Comment"].InnerText;
					u.m_Comment_changed = false;
					// object
					u.m_Search = BusinessLogic.Search.SearchConverter.FromXml(u.m_Search, x["Search"].FirstChild);
					u.m_Search_changed = false;
					// object
					u.m_AppendAfterResult = ResultSet.ResultSetConverter.FromXml(u.m_AppendAfterResult, x["AppendAfterResult"].FirstChild);
					u.m_AppendAfterResult_changed = false;
					// primitive
					u.m_AppendAfterResult_wholefam = Helper.ParseBool(x["AppendAfterResult_wholefam"].InnerText);
					u.m_AppendAfterResult_wholefam_changed = false;
					u.m_MinDate = Helper.ParseDateTime(x["MinDate"].InnerText);
					u.m_MinDate_changed = false;
					double tmpPeriod;
					if (Double.TryParse(x["Period"].InnerText, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out tmpPeriod)) {
						u.m_Period = TimeSpan.FromSeconds(tmpPeriod);
					}
					u.m_Period_changed = false;
					u.m_AfterUpdate = Helper.ParseBool(x["AfterUpdate"].InnerText);
					u.m_AfterUpdate_changed = false;
					u.m_lastrun = Helper.ParseDateTime(x["lastrun"].InnerText);
					u.m_lastrun_changed = false;
					u.m_nextrun = Helper.ParseDateTime(x["nextrun"].InnerText);
					u.m_nextrun_changed = false;
					u.m_IsActive = Helper.ParseBool(x["IsActive"].InnerText);
					u.m_IsActive_changed = false;
					// object
					u.m_Action = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(u.m_Action, x["Action"].FirstChild);
					u.m_Action_changed = false;
					// object lists
					if (x["Runs"] != null) {
						List<AutoSearchLog> list_Runs = new List<AutoSearchLog>();
						foreach (XmlNode child in x["Runs"].ChildNodes) {
							AutoSearchLog obj = AutoSearchLog.AutoSearchLogConverter.FromXml(child);
							obj.SetSearch(u, false);
							list_Runs.Add(obj);
						}
						u.Runs = new SList<AutoSearchLog>(list_Runs);
					}
					u.isReference = false;

					return u;
				} else if (x.Name.Equals("AutoSearchReference")) {
					// primitive
					u.ID = int.Parse(x["ID"].InnerText);
					// Only the ID is taken from a reference node; all other fields keep the values
					// the object held before.
					u.isReference = true;

					return u;
				} else {
					throw new Exception(x.InnerText);
				}
			}
		}
	}
}
