/*
 * Represents a link record holding a Document, two User objects and scalar fields, each with its
 * own change flag. It sends create, update, delete and get requests for that record as XML through
 * SimpleInterface. The object-valued fields have Set methods that can store a value without
 * raising the flag, and ToXml also writes a nested object whenever that object reports Changed.
 * CreateItem and UpdateItem write the record, send it, and then reload the same instance from the
 * reply with the in-place FromXml, which clears all flags. DeleteItem sends only a reference. The
 * query class adds optional follow markers to a Get request.
 */
using System;
using System.Collections.Generic;
// BusinessLogic namespace dependencies:

using VelneZa.MessageCompClient;


// BusinessLogic's dependencies

using System.Xml;
using VelneZa;

namespace BusinessLogic
{
	public class DocumentLink
	{
	
		/* protected members */

		protected Document m_Document;
		/// <summary>
		/// Holds the Document object itself, and assigning it raises the link's flag. Edits made
		/// later inside that Document reach ToXml through Document.Changed, not through this flag.
		/// </summary>
		public Document Document
		{
		  get
		  {
		    return m_Document;
		  }
		  set
		  {
		    m_Document = value;
		    m_Document_changed = true;
		  }
		}
		/// <summary>
		/// Lets a caller attach a Document without marking the link changed, for example
		/// SetDocument(d, false). ToXml will still write d when d.Changed is true.
		/// </summary>
		public void SetDocument(Document value, bool changed = true)
		{
		  m_Document = value;
		  m_Document_changed = changed;
		}
		protected bool m_Document_changed;

		protected string m_Title;
		public string Title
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
		protected bool m_Title_changed;

		protected User m_CreatedUser;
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
		/// Works like SetDocument, but for the creating user.
		/// </summary>
		public void SetCreatedUser(User value, bool changed = true)
		{
		  m_CreatedUser = value;
		  m_CreatedUser_changed = changed;
		}
		protected bool m_CreatedUser_changed;

		protected User m_LastModifiedUser;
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
		/// <summary>
		/// Works like SetDocument, but for the last modifying user.
		/// </summary>
		public void SetLastModifiedUser(User value, bool changed = true)
		{
		  m_LastModifiedUser = value;
		  m_LastModifiedUser_changed = changed;
		}
		protected bool m_LastModifiedUser_changed;

		protected DateTime m_Created;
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
		protected bool m_Created_changed;

		protected DateTime m_LastModified;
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
		protected bool m_LastModified_changed;

		protected string m_Info;
		public string Info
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
		protected bool m_Info_changed;

		protected string m_Destination;
		public string Destination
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
		protected bool m_Destination_changed;

		/// <summary>
		/// ID has no change flag. Outside this class and its nested and derived classes it is
		/// filled only by FromXml or copied by GetReference.
		/// </summary>
		public int ID  { get; protected set; }
		public bool isReference  { get; set; }
	
		public DocumentLink ()
		{
		}

		/* Change-tracking methods */

		public virtual bool Changed
		{
		  get
		  {
			// Checks only the link's own eight flags. A change inside the nested Document or the
			// User objects does not make this true, although ToXml does write such nested changes.
			return
				m_Document_changed || 
				m_Title_changed || 
				m_CreatedUser_changed || 
				m_LastModifiedUser_changed || 
				m_Created_changed || 
				m_LastModified_changed || 
				m_Info_changed || 
				m_Destination_changed ;
		  }
		}

		public virtual DocumentLink GetReference()
		{
		  // The new object has only this ID and isReference set, so ToXml turns it into a
		  // DocumentLinkReference element.
		  return new DocumentLink{ID = this.ID, isReference = true};
		}

		/// <summary>
		/// Uses the same rule as Document.ListChanged, so an item whose only change sits inside a
		/// nested Document or User is not counted.
		/// </summary>
		public static bool ListChanged(SList<DocumentLink> list) {
			if(list.Changed()) return true;
			foreach(DocumentLink item in list.GetItems()) {
				if(item.Changed) return true;
			}
			return false;
		}

		/* Helper methods */
		public static void CreateItem(DocumentLink item)
		{
		    // The full ToXml output is wrapped in a Create element. The boolean returned by ToXml
		    // is not checked, so the request is sent even when no field is flagged.
		    System.IO.TextWriter buffer = new System.IO.StringWriter();
		    XmlTextWriter xmlWriter = new XmlTextWriter(buffer);

		    xmlWriter.WriteStartDocument();
		    
		    xmlWriter.WriteStartElement("Create");
		    DocumentLink.DocumentLinkConverter.ToXml(item, xmlWriter);
		    xmlWriter.WriteEndElement();

		    // After the reply loads, the in-place FromXml overwrites item, including its ID, with
		    // the reply's values and clears all flags.
		    MessageCompResponse theResponse = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
		    
		    XmlDocument reader = new XmlDocument();
		    reader.XmlResolver = null;
		    reader.LoadXml(theResponse.ReturnStr);
		    
		    // Follow down 1 level to get rid of the Response element.
		    DocumentLink.DocumentLinkConverter.FromXml(item, reader.DocumentElement.FirstChild);
		  
		}

		public static void UpdateItem(DocumentLink item)
		{
		    System.IO.TextWriter buffer = new System.IO.StringWriter();
		    XmlTextWriter xmlWriter = new XmlTextWriter(buffer);

		    xmlWriter.WriteStartDocument();
		    
		    xmlWriter.WriteStartElement("Update");
		    // The request is sent only when ToXml reports a written field, or when item is a
		    // reference. Otherwise nothing is sent and item keeps its values and flags.
		    if (DocumentLink.DocumentLinkConverter.ToXml(item, xmlWriter))
		    {
		    	xmlWriter.WriteEndElement();

			    MessageCompResponse theResponse = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
			    
			    XmlDocument reader = new XmlDocument();
			    reader.XmlResolver = null;
			    reader.LoadXml(theResponse.ReturnStr);
			    
			    // Follow down 1 level to get rid of the Response element.
			    DocumentLink.DocumentLinkConverter.FromXml(item, reader.DocumentElement.FirstChild);
		    }
		}

		public static void DeleteItem(DocumentLink item)
		{
		    System.IO.TextWriter buffer = new System.IO.StringWriter();
		    XmlTextWriter xmlWriter = new XmlTextWriter(buffer);

		    xmlWriter.WriteStartDocument();
		    
		    xmlWriter.WriteStartElement("Delete");
		    // Only the ID goes out, as a DocumentLinkReference inside Delete, whatever the item's
		    // flags are.
		    DocumentLink.DocumentLinkConverter.ToReferenceXml(item, xmlWriter);
		    xmlWriter.WriteEndElement();

		    MessageCompResponse theResponse = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
		    
		    XmlDocument reader = new XmlDocument();
		    reader.XmlResolver = null;
		    // LoadXml throws if the reply is not well-formed XML. The item is not reloaded
		    // afterwards, so its fields and flags stay as they were.
		    reader.LoadXml(theResponse.ReturnStr);
		  
		}

		/* Converter class */
		public class DocumentLinkConverter
		{

		  // Methods for reference objects

		  public static bool ToReferenceXml(DocumentLink u, XmlWriter x)
		  {
			// A null object writes nothing and still returns true.
			if (u == null) return true;

			x.WriteStartElement("DocumentLinkReference");
			  x.WriteStartElement("ID");
				x.WriteValue(u.ID);
			  x.WriteEndElement();
			x.WriteEndElement();

			return true;
		 
		  }

		  // Methods for DocumentLink objects

		  public static bool ToXml(DocumentLink u, XmlWriter x, string omitAttribute = null)
		  {
			if (u == null) return true;

			// References take this path and always return true.
			if (u.isReference) return ToReferenceXml(u, x);
			
			bool anyChanged = false;
			x.WriteStartElement("DocumentLink");
			  // ID is always written, so a link with no changes still yields a DocumentLink
			  // element containing only ID, and the method returns false.
			  x.WriteStartElement("ID");
				x.WriteValue(u.ID);
			  x.WriteEndElement();

			  // The nested Document is written when the link's own flag is set or when the
			  // Document reports Changed. The Document converter then writes only that Document's
			  // changed fields, or a DocumentReference when it is a reference. A flagged null
			  // Document gives an empty Document element.
			  if (u.m_Document_changed || (u.Document != null && u.Document.Changed))
			  {
			  	// omitAttribute is compared with the element name. Passing "Document" skips this
			  	// block, and the block then cannot set anyChanged.
			  	if (omitAttribute != "Document")
			  	{
				    anyChanged = true;

				    x.WriteStartElement("Document");
				     BusinessLogic.Document.DocumentConverter.ToXml(u.Document, x);
				    x.WriteEndElement();
				}
			  }

			  if (u.m_Title_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("Title");
			       x.WriteValue(u.Title);
			      x.WriteEndElement();
			  }

			  // The creating user follows the same rule, with the inner XML written by
			  // User.UserConverter.ToXml.
			  if (u.m_CreatedUser_changed || (u.CreatedUser != null && u.CreatedUser.Changed))
			  {
			  	if (omitAttribute != "CreatedUser")
			  	{
				    anyChanged = true;

				    x.WriteStartElement("CreatedUser");
				     User.UserConverter.ToXml(u.CreatedUser, x);
				    x.WriteEndElement();
				}
			  }

			  if (u.m_LastModifiedUser_changed || (u.LastModifiedUser != null && u.LastModifiedUser.Changed))
			  {
			  	if (omitAttribute != "LastModifiedUser")
			  	{
				    anyChanged = true;

				    x.WriteStartElement("LastModifiedUser");
				     User.UserConverter.ToXml(u.LastModifiedUser, x);
				    x.WriteEndElement();
				}
			  }

			  if (u.m_Created_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("Created");
			       // The timestamp is converted with Helper.DateTimeToStr, and FromXml reads it
			       // back with Helper.ParseDateTime.
			       x.WriteValue(Helper.DateTimeToStr(u.Created));
			      x.WriteEndElement();
			  }

			  if (u.m_LastModified_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("LastModified");
			       x.WriteValue(Helper.DateTimeToStr(u.LastModified));
			      x.WriteEndElement();
			  }

			  if (u.m_Info_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("Info");
			       x.WriteValue(u.Info);
			      x.WriteEndElement();
			  }

			  if (u.m_Destination_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("Destination");
			       x.WriteValue(u.Destination);
			      x.WriteEndElement();
			  }

			x.WriteEndElement();
			return anyChanged;
		  }

		  public static DocumentLink FromXml(XmlNode x)
		  {
			// A null node yields null.
			if (x == null) return null;

			if(x.Name.Equals("DocumentLink"))
			{
			  // Each object field needs its wrapper element, whose FirstChild is handed to that
			  // type's converter. An empty wrapper therefore gives a null field, while a missing
			  // wrapper throws when FirstChild is read. All scalar elements must also be present.
			  return new DocumentLink {
				ID = Int32.Parse(x["ID"].InnerText),
				
				m_Document = BusinessLogic.Document.DocumentConverter.FromXml(x["Document"].FirstChild),
				m_Document_changed = false,
				
				m_Title = x["Title"].InnerText,
				m_Title_changed = false,
				
				m_CreatedUser = User.UserConverter.FromXml(x["CreatedUser"].FirstChild),
				m_CreatedUser_changed = false,
				
				m_LastModifiedUser = User.UserConverter.FromXml(x["LastModifiedUser"].FirstChild),
				m_LastModifiedUser_changed = false,
				
				m_Created = Helper.ParseDateTime(x["Created"].InnerText),
				m_Created_changed = false,
				
				m_LastModified = Helper.ParseDateTime(x["LastModified"].InnerText),
				m_LastModified_changed = false,
				
				m_Info = x["Info"].InnerText,
				m_Info_changed = false,
				
				m_Destination = x["Destination"].InnerText,
				m_Destination_changed = false,
				
			  	isReference = false

			  };
			}
			else if(x.Name.Equals("DocumentLinkReference"))
			{
			  // Only ID is read; every other field stays at its default.
			  return new DocumentLink {
				ID = Int32.Parse(x["ID"].InnerText),
			  	isReference = true
			  };
			}
			else
			{
			  throw new Exception("XML Error");
			}
		  }

		  public static DocumentLink FromXml(DocumentLink u, XmlNode x)
		  {
			// A null node returns null and leaves u untouched; a null u falls back to creating a
			// new link.
			if (x == null) return null;
			if (u == null) return FromXml(x);

			if(x.Name.Equals("DocumentLink"))
			{
			  u.ID = Int32.Parse(x["ID"].InnerText);

			  // The existing Document is passed in, so it is filled in place when present and
			  // created new when m_Document is null. Both User fields below follow the same
			  // pattern.
			  u.m_Document = BusinessLogic.Document.DocumentConverter.FromXml(u.m_Document, x["Document"].FirstChild);
			  u.m_Document_changed = false;

			  u.m_Title = x["Title"].InnerText;
			  u.m_Title_changed = false;

			  u.m_CreatedUser = User.UserConverter.FromXml(u.m_CreatedUser, x["CreatedUser"].FirstChild);
			  u.m_CreatedUser_changed = false;

			  u.m_LastModifiedUser = User.UserConverter.FromXml(u.m_LastModifiedUser, x["LastModifiedUser"].FirstChild);
			  u.m_LastModifiedUser_changed = false;

			  u.m_Created = Helper.ParseDateTime(x["Created"].InnerText);
			  u.m_Created_changed = false;

			  u.m_LastModified = Helper.ParseDateTime(x["LastModified"].InnerText);
			  u.m_LastModified_changed = false;

			  u.m_Info = x["Info"].InnerText;
			  u.m_Info_changed = false;

			  u.m_Destination = x["Destination"].InnerText;
			  u.m_Destination_changed = false;

			  u.isReference = false;
			  
			}
			else if(x.Name.Equals("DocumentLinkReference"))
			{
			  // Only ID and isReference change here; the previous data fields, including the
			  // nested objects, stay in u.
			  u.ID = Int32.Parse(x["ID"].InnerText);
			  u.isReference = true;
			}
			else
			{
			  throw new Exception(x.InnerText);
			}

			return u;
		  }

		}

		/* Query Operators */
		public class DocumentLinkQuery
		{

		  /// <summary>
		  /// Each field that is true makes WriteFollow add an empty element of the same name to the
		  /// Get request. All of them default to false.
		  /// </summary>
		  public bool DocumentLink_Document;
		  public bool DocumentLink_CreatedUser;
		  public bool User_Company;
		  public bool User_Networks;
		  public bool Network_User;
		  public bool DocumentLink_LastModifiedUser;


		  public DocumentLink Execute( int ID )
		  {
		    System.IO.TextWriter buffer = new System.IO.StringWriter();
		    XmlTextWriter xmlWriter = new XmlTextWriter(buffer);

		    xmlWriter.WriteStartDocument();
		    
		    xmlWriter.WriteStartElement("Get");
		    xmlWriter.WriteStartElement("DocumentLinkReference");

		    // Follow markers go inside the reference element, ahead of ID.
		    this.WriteFollow(xmlWriter);

		    xmlWriter.WriteStartElement("ID");
		    xmlWriter.WriteValue(ID);
		    xmlWriter.WriteEndElement();

		    xmlWriter.WriteEndElement();
		    xmlWriter.WriteEndElement();

		    MessageCompResponse theResponse = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
		    
		    XmlDocument reader = new XmlDocument();
		    reader.XmlResolver = null;
		    reader.LoadXml(theResponse.ReturnStr);
		    
		    // A reply root with no children gives a null FirstChild, and the method then returns
		    // null.
		    return DocumentLink.DocumentLinkConverter.FromXml(reader.DocumentElement.FirstChild);
		  }

		  public List<DocumentLink> Execute()
		  {
		    System.IO.TextWriter buffer = new System.IO.StringWriter();
		    XmlTextWriter xmlWriter = new XmlTextWriter(buffer);

		    xmlWriter.WriteStartDocument();
		    
		    xmlWriter.WriteStartElement("Get");
		    // Without an ID the Get names the DocumentLink element itself, and every record in the
		    // reply is returned.
		    xmlWriter.WriteStartElement("DocumentLink");

		    this.WriteFollow(xmlWriter);

		    

		    xmlWriter.WriteEndElement();
		    xmlWriter.WriteEndElement();

		    MessageCompResponse theResponse = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
		    
		    XmlDocument reader = new XmlDocument();
		    reader.XmlResolver = null;
		    reader.LoadXml(theResponse.ReturnStr);
		    
		    List<DocumentLink> theList = new List<DocumentLink>();
		    // Each child of the reply root must be a DocumentLink or DocumentLinkReference
		    // element; any other element makes FromXml throw.
		    foreach(XmlNode node in reader.DocumentElement.ChildNodes) {
		    theList.Add(DocumentLink.DocumentLinkConverter.FromXml(node));
		    }
		    return theList;
		  }

		  public void WriteFollow(XmlTextWriter xmlWriter)
		  {
		    // Markers are written in declaration order as empty elements. Example: with
		    // DocumentLink_Document and User_Company true, the Get target receives those two empty
		    // elements, in that order, before any ID.
		    if (DocumentLink_Document)
		    {
		      xmlWriter.WriteStartElement("DocumentLink_Document");
		      xmlWriter.WriteEndElement();
		    }

		    if (DocumentLink_CreatedUser)
		    {
		      xmlWriter.WriteStartElement("DocumentLink_CreatedUser");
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

		    if (DocumentLink_LastModifiedUser)
		    {
		      xmlWriter.WriteStartElement("DocumentLink_LastModifiedUser");
		      xmlWriter.WriteEndElement();
		    }

		  }

		}
	}
}
