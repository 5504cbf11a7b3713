/*
 * Holds a comment status record whose edits are tracked, and exchanges it as XML through the
 * message component. Each setter of Description, Value and Icon raises a flag for its field, and
 * Changed combines those flags. The converter writes only flagged fields, so a request carries
 * just the edits. CreateItem and UpdateItem send a Create or Update document through
 * ExecuteProcess and copy the returned record back into the same object, which clears the flags;
 * DeleteItem sends only the ID. The query type builds Get requests for one item by ID or for all
 * items, and parses the reply into new objects.
 */
using System;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using VelneZa.MessageCompClient;
using BusinessLogic;

namespace BusinessLogic.Project {
public class DocCommentStatus {
	/// <summary>
	/// The setter is protected, so outside this type the ID is set only by the converter's FromXml
	/// or by GetReference. A newly built item keeps ID 0 until CreateItem copies the reply back
	/// into it.
	/// </summary>
	public int ID { get; protected set; }


	/// <summary>
	/// When true, ToXml writes only the ID in the DocCommentStatusReference form and skips all
	/// tracked fields.
	/// </summary>
	public bool isReference { get; set; }


	/// <summary>
	/// Each field has a change flag that its setter raises even when the new value equals the old
	/// one. The flag is cleared only when FromXml loads that field from a reply.
	/// </summary>
	protected String m_Description;
	protected bool m_Description_changed;
	public String Description { 
		get { return m_Description; }
		set {
			m_Description = value;
			m_Description_changed=true;
		} 
	}

	protected int m_Value;
	protected bool m_Value_changed;
	public int Value { 
		get { return m_Value; }
		set {
			m_Value = value;
			m_Value_changed=true;
		} 
	}

	/// <summary>
	/// Icon bytes travel as Base64 text. A null Icon with its flag set is written as an empty
	/// element, which FromXml later reads back as an empty array rather than null.
	/// </summary>
	protected byte[] m_Icon;
	protected bool m_Icon_changed;
	public byte[] Icon { 
		get { return m_Icon; }
		set {
			m_Icon = value;
			m_Icon_changed=true;
		} 
	}


	public DocCommentStatus() {}

	/// <summary>
	/// Only the three field flags count. Changes to ID or isReference are not tracked, so an item
	/// whose only edit is its ID reports false.
	/// </summary>
	public virtual bool Changed {
		get {
			return false
			|| m_Description_changed
			|| m_Value_changed
			|| m_Icon_changed;
		}
	}

	/// <summary>
	/// The new object carries only the ID and has isReference set, so serializing it produces the
	/// short reference form; Description, Value and Icon stay at their defaults.
	/// </summary>
	public virtual DocCommentStatus GetReference() {
		DocCommentStatus item = new DocCommentStatus();
		item.ID = ID;
		item.isReference = true;
		return item;
	}

	/// <summary>
	/// Returns true if the list itself reports a change or any member has a flagged field, stopping
	/// at the first hit. An unchanged list whose members are unchanged gives false.
	/// </summary>
	public static bool ListChanged(SList<DocCommentStatus> list) {
		if (list.Changed()) {
			return true;
		}

		foreach (DocCommentStatus item in list.GetItems()) {
			if (item.Changed) {
				return true;
			}
		}

		return false;
	}

	/// <summary>
	/// The hasChanges result of ToXml is not checked here, so an item with no edits is still sent.
	/// The item is then overwritten from the first child of the reply's root element, which also
	/// clears its flags.
	/// </summary>
	public static void CreateItem(DocCommentStatus item) {
		TextWriter stringWriter = new StringWriter();
		XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
		xmlWriter.WriteStartDocument();
		xmlWriter.WriteStartElement("Create");
		BusinessLogic.Project.DocCommentStatus.DocCommentStatusConverter.ToXml(item, xmlWriter);
		xmlWriter.WriteEndElement();
		
		// The reply must be well-formed XML whose root's first child is a DocCommentStatus or
		// DocCommentStatusReference element; otherwise LoadXml or FromXml throws.
		MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
		XmlDocument xd = new XmlDocument();
		xd.LoadXml(response.ReturnStr);
		BusinessLogic.Project.DocCommentStatus.DocCommentStatusConverter.FromXml(item, xd.DocumentElement.FirstChild);
	}


	public static void UpdateItem(DocCommentStatus item) {
		TextWriter stringWriter = new StringWriter();
		XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
		xmlWriter.WriteStartDocument();
		xmlWriter.WriteStartElement("Update");
		// ToXml returns false when no field is flagged. In that case no request is sent and the
		// item keeps its current values and flags.
		if (BusinessLogic.Project.DocCommentStatus.DocCommentStatusConverter.ToXml(item, xmlWriter)) {
			xmlWriter.WriteEndElement();
			
			MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
			XmlDocument xd = new XmlDocument();
			xd.LoadXml(response.ReturnStr);
			BusinessLogic.Project.DocCommentStatus.DocCommentStatusConverter.FromXml(item, xd.DocumentElement.FirstChild);			
		}
	}


	public static void DeleteItem(DocCommentStatus item) {
		TextWriter stringWriter = new StringWriter();
		XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
		xmlWriter.WriteStartDocument();
		xmlWriter.WriteStartElement("Delete");
		// Only the ID is sent, through the reference form, whatever isReference holds.
		BusinessLogic.Project.DocCommentStatus.DocCommentStatusConverter.ToReferenceXml(item, xmlWriter);
		xmlWriter.WriteEndElement();
		
		MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());				
		// The reply is parsed, so a malformed reply throws, but nothing from it is copied into the
		// item.
		XmlDocument xd = new XmlDocument();
		xd.LoadXml(response.ReturnStr);
	}

	public class DocCommentStatusConverter {

		/// <summary>
		/// A null item writes nothing and still returns true. Otherwise the method writes a
		/// DocCommentStatusReference element whose only child is the ID.
		/// </summary>
		public static bool ToReferenceXml(DocCommentStatus u, XmlWriter x) {
			if (u == null) {
				return true;
			}

			x.WriteStartElement("DocCommentStatusReference");
				x.WriteStartElement("ID");
				x.WriteValue(u.ID);
				x.WriteEndElement();

			x.WriteEndElement();

			return true;
		}

		/// <summary>
		/// The ID is written whenever the item is non-null and not a reference. Example: after
		/// Value = 3 on item 7, the element holds ID 7 and Value 3 and the result is true; with no
		/// flags set it holds only the ID and the result is false. A null item writes nothing and
		/// returns true.
		/// </summary>
		public static bool ToXml(DocCommentStatus u, XmlWriter x, string omitAttribute = null) {
			if (u == null) {
				return true;
			}

			if (u.isReference) {
				return ToReferenceXml(u, x);
			}

			bool hasChanges = false;
			x.WriteStartElement("DocCommentStatus");
			x.WriteStartElement("ID");
			x.WriteValue(u.ID);
			x.WriteEndElement();
			if (u.m_Description_changed) {
				hasChanges = true;
				x.WriteStartElement("Description");
				x.WriteValue(u.Description);
				x.WriteEndElement();
			}
			if (u.m_Value_changed) {
				hasChanges = true;
				x.WriteStartElement("Value");
				x.WriteValue(u.Value);
				x.WriteEndElement();
			}
			if (u.m_Icon_changed) {
				hasChanges = true;
				x.WriteStartElement("Icon");
				if (u.Icon != null) {
					x.WriteValue(Convert.ToBase64String(u.Icon));
				}
				x.WriteEndElement();
			}
			x.WriteEndElement();

			return hasChanges;
		}

		/// <summary>
		/// The full form needs ID, Description, Value and Icon children. If one is missing, the
		/// indexer returns null and reading it throws. Any element name other than the two handled
		/// here also throws.
		/// </summary>
		public static DocCommentStatus FromXml(XmlNode x) {
			if (x == null) {
				return null;
			}

			if (x.Name.Equals("DocCommentStatus")) {
				return new DocCommentStatus() {
				ID = int.Parse(x["ID"].InnerText), 
				m_Description = x["Description"].InnerText, 
				m_Description_changed = false, 
				m_Value = int.Parse(x["Value"].InnerText), 
				m_Value_changed = false, 
				m_Icon = Convert.FromBase64String(x["Icon"].InnerText), 
				m_Icon_changed = false, 
				isReference = false
				};
			}else if (x.Name.Equals("DocCommentStatusReference")) {
				return new DocCommentStatus() {
				ID = int.Parse(x["ID"].InnerText), 
				isReference = true
				};
			}
			throw new Exception("XML Error");
		}

		/// <summary>
		/// Overwrites u in place and returns it; a null u falls back to building a new object. For
		/// a reference node only ID and isReference change, so any loaded field values and their
		/// flags stay as they were.
		/// </summary>
		public static DocCommentStatus FromXml(DocCommentStatus u, XmlNode x) {
			if (x == null) {
				return null;
			}

			if (u == null) {
				return FromXml(x);
			}

			if (x.Name.Equals("DocCommentStatus")) {
				u.ID = int.Parse(x["ID"].InnerText);
				u.m_Description = x["Description"].InnerText;
				u.m_Description_changed = false;
				u.m_Value = int.Parse(x["Value"].InnerText);
				u.m_Value_changed = false;
				u.m_Icon = Convert.FromBase64String(x["Icon"].InnerText);
				u.m_Icon_changed = false;
				u.isReference = false;
				return u;
			}else if (x.Name.Equals("DocCommentStatusReference")) {
				u.ID = int.Parse(x["ID"].InnerText);
				u.isReference = true;
				return u;
			}
			throw new Exception(x.InnerText);
		}
	}

	public class DocCommentStatusQuery {

		/// <summary>
		/// Requests one record by wrapping the ID in a reference element. Because the first child
		/// of the reply root is parsed, a reference reply yields an item with only its ID set.
		/// </summary>
		public DocCommentStatus Execute(int ID) {
			TextWriter stringWriter = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Get");
			xmlWriter.WriteStartElement("DocCommentStatusReference");
			WriteFollow(xmlWriter);
			xmlWriter.WriteStartElement("ID");
			xmlWriter.WriteValue(ID);
			xmlWriter.WriteEndElement();
			xmlWriter.WriteEndElement();
			xmlWriter.WriteEndElement();
			
			MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());				
			XmlDocument xd = new XmlDocument();
			xd.LoadXml(response.ReturnStr);
			return BusinessLogic.Project.DocCommentStatus.DocCommentStatusConverter.FromXml(xd.DocumentElement.FirstChild);
		}

		/// <summary>
		/// Requests all records with an empty DocCommentStatus element and parses each child of the
		/// reply root. An empty root gives an empty list, and a child that is neither known element
		/// makes FromXml throw.
		/// </summary>
		public List<DocCommentStatus> Execute() {
			
			
			TextWriter stringWriter = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("Get");
			xmlWriter.WriteStartElement("DocCommentStatus");
			WriteFollow(xmlWriter);
			xmlWriter.WriteEndElement();
			xmlWriter.WriteEndElement();
			
			MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
			XmlDocument xd = new XmlDocument();
			xd.LoadXml(response.ReturnStr);

			List<DocCommentStatus> list = new List<DocCommentStatus>();
			foreach (XmlNode node in xd.DocumentElement.ChildNodes) {
				list.Add(BusinessLogic.Project.DocCommentStatus.DocCommentStatusConverter.FromXml(node));
			}
			return list;
		}

		/// <summary>
		/// Writes nothing, so Get requests for this type contain no elements beyond the ones the
		/// Execute methods write.
		/// </summary>
		public void WriteFollow(XmlTextWriter xmlWriter) {
		}
	}
}
}
