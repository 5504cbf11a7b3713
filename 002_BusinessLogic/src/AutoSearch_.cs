/*
 * Holds AutoSearch's fields, each paired with a change flag that its public setter raises, and the
 * calls that create, update and delete a record through the message service. The converter reads
 * these flags to send only changed fields and clears them when it loads a reply; the Set methods
 * for Search, AppendAfterResult and Action let code assign a link while choosing whether to raise
 * the flag. CreateItem and UpdateItem merge the reply back into the same instance, so afterwards
 * its field flags are cleared.
 */
using System;
using System.IO;
using System.Xml;

namespace BusinessLogic {
	public partial class AutoSearch {
		/**
		 * Fields
		 */
		protected String m_Name;
		public String Name {
			get { return m_Name; }
			set {
				m_Name = value;
				m_Name_changed = true;
			}
		}
		protected bool m_Name_changed;

		protected String m_Comment;
		public String Comment {
			get { return m_Comment; }
			set {
				m_Comment = value;
				m_Comment_changed = true;
			}
		}
		protected bool m_Comment_changed;

		protected Search m_Search;
		public Search Search {
			get { return m_Search; }
			set {
				m_Search = value;
				m_Search_changed = true;
			}
		}
		/// <summary>
		/// Unlike the property setter, lets the caller leave the flag false, so an assignment made
		/// while loading is not resent by ToXml.
		/// </summary>
		public void SetSearch(Search value, bool changed = true) {
			m_Search = value;
			m_Search_changed = changed;
		}
		protected bool m_Search_changed;

		protected ResultSet m_AppendAfterResult;
		public ResultSet AppendAfterResult {
			get { return m_AppendAfterResult; }
			set {
				m_AppendAfterResult = value;
				m_AppendAfterResult_changed = true;
			}
		}
		public void SetAppendAfterResult(ResultSet value, bool changed = true) {
			m_AppendAfterResult = value;
			m_AppendAfterResult_changed = changed;
		}
		protected bool m_AppendAfterResult_changed;

		protected Boolean m_AppendAfterResult_wholefam;
		public Boolean AppendAfterResult_wholefam { 
			get { return m_AppendAfterResult_wholefam; }
			set {
				m_AppendAfterResult_wholefam = value;
				m_AppendAfterResult_wholefam_changed = true;
			}
		}
		protected bool m_AppendAfterResult_wholefam_changed;

		protected DateTime m_MinDate;
		public DateTime MinDate {
			get { return m_MinDate; }
			set {
				m_MinDate = value;
				m_MinDate_changed = true;
			}
		}
		protected bool m_MinDate_changed;

		protected TimeSpan m_Period;
		public TimeSpan Period {
			get { return m_Period; }
			set {
				m_Period = value;
				m_Period_changed = true;
			}
		}
		protected bool m_Period_changed;

		protected Boolean m_AfterUpdate;
		public Boolean AfterUpdate {
			get { return m_AfterUpdate; }
			set {
				m_AfterUpdate = value;
				m_AfterUpdate_changed = true;
			}
		}
		protected bool m_AfterUpdate_changed;

		protected DateTime m_lastrun;
		public DateTime lastrun {
			get { return m_lastrun; }
			// Protected, so only AutoSearch and its subclasses can set the last run time; outside
			// code receives it through a load.
			protected set {
				m_lastrun = value;
				m_lastrun_changed = true;
			}
		}
		protected bool m_lastrun_changed;

		protected DateTime m_nextrun;
		public DateTime nextrun {
			get { return m_nextrun; }
			protected set {
				m_nextrun = value;
				m_nextrun_changed = true;
			}
		}
		protected bool m_nextrun_changed;

		protected Boolean m_IsActive;
		public Boolean IsActive {
			get { return m_IsActive; }
			set {
				m_IsActive = value;
				m_IsActive_changed = true;
			}
		}
		protected bool m_IsActive_changed;

		protected ActionItems.Action m_Action;
		public ActionItems.Action Action {
			get { return m_Action; }
			set {
				m_Action = value;
				m_Action_changed = true;
			}
		}
		public void SetAction(ActionItems.Action value, bool changed = true) {
			m_Action = value;
			m_Action_changed = changed;
		}
		protected bool m_Action_changed;

		/// <summary>
		/// Changes to Runs are tracked by the list and its entries rather than by a flag here; the
		/// setter is protected, so only this class and subclasses can replace the list.
		/// </summary>
		public SList<AutoSearchLog> Runs { get; protected set; }

		/**
		 * Constructor
		 */
		public AutoSearch () {
			// Starting with an empty list means ToXml and Changed find a list even when no Runs
			// were loaded.
			Runs = new SList<AutoSearchLog>();
		}

		/// <summary>
		/// True if any field flag is set or AutoSearchLog.ListChanged reports a change in Runs; a
		/// change made inside the nested Search or Action is not seen here, although ToXml does
		/// resend them.
		/// </summary>
		public virtual bool Changed {
			get {
				return m_Name_changed || m_Comment_changed || m_Search_changed || m_AppendAfterResult_changed || m_AppendAfterResult_wholefam_changed || m_MinDate_changed || m_Period_changed || m_AfterUpdate_changed || m_lastrun_changed || m_nextrun_changed || m_IsActive_changed || m_Action_changed || AutoSearchLog.ListChanged(this.Runs) ;
			}
		}

		/// <summary>
		/// Returns a new object with only the ID and isReference set, which ToXml writes in the
		/// short reference form.
		/// </summary>
		public virtual AutoSearch GetReference() {
			return new AutoSearch() {ID = this.ID, isReference = true};
		}

		/// <summary>
		/// True if the list itself reports a change, otherwise if any current item is Changed; an
		/// empty, unchanged list gives false.
		/// </summary>
		public static bool ListChanged(SList<AutoSearch> list) {
			if (list.Changed()) {
				return true;
			} else {
				foreach (AutoSearch item in list.GetItems()) {
					if (item.Changed) {
						return true;
					}
				}
				return false;
			}
		}

		/// <summary>
		/// Sends Create with the item's changed fields and merges the reply's first child back into
		/// the same item, which takes the ID from the reply and clears the field flags. Fields
		/// never set on a new item are left out of the request.
		/// </summary>
		public static void CreateItem (AutoSearch item) {
			TextWriter stringWriter = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);

			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Create");
			AutoSearch.AutoSearchConverter.ToXml(item, xmlWriter);
			xmlWriter.WriteEndElement();

			VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());

			XmlDocument returnXml = new XmlDocument();
			returnXml.LoadXml(response.ReturnStr);
			AutoSearch.AutoSearchConverter.FromXml(item, returnXml.DocumentElement.FirstChild);
		}

		public static void UpdateItem (AutoSearch item) {
			TextWriter stringWriter = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);

			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Update");
			// When ToXml reports no changes, nothing is sent and the item is left as it was; the
			// partly written request is dropped.
			if (AutoSearch.AutoSearchConverter.ToXml(item, xmlWriter)) {
				xmlWriter.WriteEndElement();

				VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());

				XmlDocument returnXml = new XmlDocument();
				returnXml.LoadXml(response.ReturnStr);
				AutoSearch.AutoSearchConverter.FromXml(item, returnXml.DocumentElement.FirstChild);
			}
		}

		/// <summary>
		/// Sends only the item's reference; the reply is parsed, so malformed XML throws, but the
		/// item itself is not altered.
		/// </summary>
		public static void DeleteItem (AutoSearch item) {
			TextWriter stringWriter = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);

			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Delete");
			AutoSearch.AutoSearchConverter.ToReferenceXml(item, xmlWriter);
			xmlWriter.WriteEndElement();

			VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());

			XmlDocument returnXml = new XmlDocument();
			returnXml.LoadXml(response.ReturnStr);
		}
	}
}
