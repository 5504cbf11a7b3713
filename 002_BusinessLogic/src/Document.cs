/*
 * Holds one record of scalar fields, each with its own changed flag, converts it to and from XML,
 * and fetches records from a message component. Every setter of a tracked property raises that
 * property's flag. When serialising, the nested converter writes only flagged fields. Its FromXml
 * methods load every field and clear every flag, so a freshly parsed object reports Changed as
 * false. A Document with isReference set stands for the record by ID alone and serialises as a
 * DocumentReference element. The query class builds a Get request in XML, sends it through
 * SimpleInterface, parses the reply and hands the reply's child elements to the converter.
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
	/// <summary>
	/// Each tracked field uses the same three parts: a protected backing field, a public property
	/// whose setter stores the value and sets the matching _changed flag, and the flag itself. The
	/// nested converter reads the backing fields and flags directly.
	/// </summary>
	public class Document
	{
	
		/* protected members */

		protected int m_MEMID;
		/// <summary>
		/// The setter marks the field changed even when the new value equals the old one. So MEMID
		/// = MEMID still makes Changed true and puts MEMID into the next ToXml output.
		/// </summary>
		public int MEMID
		{
		  get
		  {
		    return m_MEMID;
		  }
		  set
		  {
		    m_MEMID = value;
		    m_MEMID_changed = true;
		  }
		}
		/// <summary>
		/// A flag starts false on a new object. Within this class only FromXml sets it back to
		/// false; ToXml leaves it set after writing.
		/// </summary>
		protected bool m_MEMID_changed;

		protected int m_FAMID;
		public int FAMID
		{
		  get
		  {
		    return m_FAMID;
		  }
		  set
		  {
		    m_FAMID = value;
		    m_FAMID_changed = true;
		  }
		}
		protected bool m_FAMID_changed;

		protected DateTime m_VersionDate;
		public DateTime VersionDate
		{
		  get
		  {
		    return m_VersionDate;
		  }
		  set
		  {
		    m_VersionDate = value;
		    m_VersionDate_changed = true;
		  }
		}
		protected bool m_VersionDate_changed;

		protected int m_RS;
		public int RS
		{
		  get
		  {
		    return m_RS;
		  }
		  set
		  {
		    m_RS = value;
		    m_RS_changed = true;
		  }
		}
		protected bool m_RS_changed;

		protected string m_CC;
		public string CC
		{
		  get
		  {
		    return m_CC;
		  }
		  set
		  {
		    m_CC = value;
		    m_CC_changed = true;
		  }
		}
		protected bool m_CC_changed;

		protected string m_DOCNO;
		public string DOCNO
		{
		  get
		  {
		    return m_DOCNO;
		  }
		  set
		  {
		    m_DOCNO = value;
		    m_DOCNO_changed = true;
		  }
		}
		protected bool m_DOCNO_changed;

		protected string m_KD;
		public string KD
		{
		  get
		  {
		    return m_KD;
		  }
		  set
		  {
		    m_KD = value;
		    m_KD_changed = true;
		  }
		}
		protected bool m_KD_changed;

		protected DateTime m_FiledDate;
		public DateTime FiledDate
		{
		  get
		  {
		    return m_FiledDate;
		  }
		  set
		  {
		    m_FiledDate = value;
		    m_FiledDate_changed = true;
		  }
		}
		protected bool m_FiledDate_changed;

		protected DateTime m_LastPubDate;
		public DateTime LastPubDate
		{
		  get
		  {
		    return m_LastPubDate;
		  }
		  set
		  {
		    m_LastPubDate = value;
		    m_LastPubDate_changed = true;
		  }
		}
		protected bool m_LastPubDate_changed;

		protected string m_ApplicantionNumber;
		public string ApplicantionNumber
		{
		  get
		  {
		    return m_ApplicantionNumber;
		  }
		  set
		  {
		    m_ApplicantionNumber = value;
		    m_ApplicantionNumber_changed = true;
		  }
		}
		protected bool m_ApplicantionNumber_changed;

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

		protected string m_Applicant;
		public string Applicant
		{
		  get
		  {
		    return m_Applicant;
		  }
		  set
		  {
		    m_Applicant = value;
		    m_Applicant_changed = true;
		  }
		}
		protected bool m_Applicant_changed;

		protected string m_Inventor;
		public string Inventor
		{
		  get
		  {
		    return m_Inventor;
		  }
		  set
		  {
		    m_Inventor = value;
		    m_Inventor_changed = true;
		  }
		}
		protected bool m_Inventor_changed;

		protected DateTime m_Priodate;
		public DateTime Priodate
		{
		  get
		  {
		    return m_Priodate;
		  }
		  set
		  {
		    m_Priodate = value;
		    m_Priodate_changed = true;
		  }
		}
		protected bool m_Priodate_changed;

		protected DateTime m_Pubdate;
		public DateTime Pubdate
		{
		  get
		  {
		    return m_Pubdate;
		  }
		  set
		  {
		    m_Pubdate = value;
		    m_Pubdate_changed = true;
		  }
		}
		protected bool m_Pubdate_changed;

		protected DateTime m_Grantdate;
		public DateTime Grantdate
		{
		  get
		  {
		    return m_Grantdate;
		  }
		  set
		  {
		    m_Grantdate = value;
		    m_Grantdate_changed = true;
		  }
		}
		protected bool m_Grantdate_changed;

		protected int m_ForwaredRefCount;
		public int ForwaredRefCount
		{
		  get
		  {
		    return m_ForwaredRefCount;
		  }
		  set
		  {
		    m_ForwaredRefCount = value;
		    m_ForwaredRefCount_changed = true;
		  }
		}
		protected bool m_ForwaredRefCount_changed;

		/// <summary>
		/// ID has no change flag and a protected setter. It is filled by FromXml or copied by
		/// GetReference, and it stays 0 on a Document built with new.
		/// </summary>
		public int ID  { get; protected set; }
		/// <summary>
		/// When true, ToXml writes only a DocumentReference element with the ID and ignores all
		/// other fields and flags.
		/// </summary>
		public bool isReference  { get; set; }
	
		public Document ()
		{
		}

		/* Change-tracking methods */

		public virtual bool Changed
		{
		  get
		  {
			// ORs the seventeen field flags, so one set flag is enough. ID and isReference are not
			// part of the check.
			return
				m_MEMID_changed || 
				m_FAMID_changed || 
				m_VersionDate_changed || 
				m_RS_changed || 
				m_CC_changed || 
				m_DOCNO_changed || 
				m_KD_changed || 
				m_FiledDate_changed || 
				m_LastPubDate_changed || 
				m_ApplicantionNumber_changed || 
				m_Title_changed || 
				m_Applicant_changed || 
				m_Inventor_changed || 
				m_Priodate_changed || 
				m_Pubdate_changed || 
				m_Grantdate_changed || 
				m_ForwaredRefCount_changed ;
		  }
		}

		public virtual Document GetReference()
		{
		  // The new object has only this ID and isReference set, with every other field at its
		  // default and every flag false. It reports Changed as false and serialises as a
		  // DocumentReference element holding just the ID.
		  return new Document{ID = this.ID, isReference = true};
		}

		/// <summary>
		/// Checks the list itself first, then each item's Changed, and returns true at the first
		/// hit. A list where nothing reports a change returns false.
		/// </summary>
		public static bool ListChanged(SList<Document> list) {
			if(list.Changed()) return true;
			foreach(Document item in list.GetItems()) {
				if(item.Changed) return true;
			}
			return false;
		}

		/* Converter class */
		public class DocumentConverter
		{

		  // Methods for reference objects

		  public static bool ToReferenceXml(Document u, XmlWriter x)
		  {
			// A null object writes nothing and still returns true.
			if (u == null) return true;

			x.WriteStartElement("DocumentReference");
			  x.WriteStartElement("ID");
				x.WriteValue(u.ID);
			  x.WriteEndElement();
			x.WriteEndElement();

			return true;
		 
		  }

		  // Methods for Document objects

		  public static bool ToXml(Document u, XmlWriter x, string omitAttribute = null)
		  {
			if (u == null) return true;

			// References take this path and always return true, even though no data field is sent.
			if (u.isReference) return ToReferenceXml(u, x);

			// The method's return value is this flag. It says whether any data field was written,
			// not whether any XML was written at all.
			bool anyChanged = false;
			x.WriteStartElement("Document");
			  // ID is written unconditionally, so a Document with no flags set still yields a
			  // Document element containing only ID, and the method returns false.
			  x.WriteStartElement("ID");
				x.WriteValue(u.ID);
			  x.WriteEndElement();

			  // Each block below emits its element only when its flag is set. Example: after
			  // FromXml followed by Title = "X", only ID and Title are written and the method
			  // returns true.
			  if (u.m_MEMID_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("MEMID");
			       x.WriteValue(u.MEMID);
			      x.WriteEndElement();
			  }

			  if (u.m_FAMID_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("FAMID");
			       x.WriteValue(u.FAMID);
			      x.WriteEndElement();
			  }

			  if (u.m_VersionDate_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("VersionDate");
			       // DateTime fields are written as strings from Helper.DateTimeToStr and read
			       // back by FromXml with Helper.ParseDateTime, so the two formats must stay
			       // matched.
			       x.WriteValue(Helper.DateTimeToStr(u.VersionDate));
			      x.WriteEndElement();
			  }

			  if (u.m_RS_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("RS");
			       x.WriteValue(u.RS);
			      x.WriteEndElement();
			  }

			  if (u.m_CC_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("CC");
			       x.WriteValue(u.CC);
			      x.WriteEndElement();
			  }

			  if (u.m_DOCNO_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("DOCNO");
			       x.WriteValue(u.DOCNO);
			      x.WriteEndElement();
			  }

			  if (u.m_KD_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("KD");
			       x.WriteValue(u.KD);
			      x.WriteEndElement();
			  }

			  if (u.m_FiledDate_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("FiledDate");
			       x.WriteValue(Helper.DateTimeToStr(u.FiledDate));
			      x.WriteEndElement();
			  }

			  if (u.m_LastPubDate_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("LastPubDate");
			       x.WriteValue(Helper.DateTimeToStr(u.LastPubDate));
			      x.WriteEndElement();
			  }

			  if (u.m_ApplicantionNumber_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("ApplicantionNumber");
			       x.WriteValue(u.ApplicantionNumber);
			      x.WriteEndElement();
			  }

			  if (u.m_Title_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("Title");
			       x.WriteValue(u.Title);
			      x.WriteEndElement();
			  }

			  if (u.m_Applicant_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("Applicant");
			       x.WriteValue(u.Applicant);
			      x.WriteEndElement();
			  }

			  if (u.m_Inventor_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("Inventor");
			       x.WriteValue(u.Inventor);
			      x.WriteEndElement();
			  }

			  if (u.m_Priodate_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("Priodate");
			       x.WriteValue(Helper.DateTimeToStr(u.Priodate));
			      x.WriteEndElement();
			  }

			  if (u.m_Pubdate_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("Pubdate");
			       x.WriteValue(Helper.DateTimeToStr(u.Pubdate));
			      x.WriteEndElement();
			  }

			  if (u.m_Grantdate_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("Grantdate");
			       x.WriteValue(Helper.DateTimeToStr(u.Grantdate));
			      x.WriteEndElement();
			  }

			  if (u.m_ForwaredRefCount_changed)
			  {
			      anyChanged = true;
			      x.WriteStartElement("ForwaredRefCount");
			       x.WriteValue(u.ForwaredRefCount);
			      x.WriteEndElement();
			  }

			x.WriteEndElement();
			return anyChanged;
		  }

		  public static Document FromXml(XmlNode x)
		  {
			// A null node yields null. This lets callers pass the FirstChild of an empty element
			// straight through.
			if (x == null) return null;

			// The element name chooses the shape: either a full Document or a DocumentReference
			// carrying only ID. The name comparison is case-sensitive.
			if(x.Name.Equals("Document"))
			{
			  // Every child element must be present. For a missing one the indexer returns null
			  // and reading InnerText throws; Int32.Parse throws on non-numeric text. Flags are
			  // set false so the result reports Changed as false.
			  return new Document {
				ID = Int32.Parse(x["ID"].InnerText),
				
				m_MEMID = Int32.Parse(x["MEMID"].InnerText),
				m_MEMID_changed = false,
				
				m_FAMID = Int32.Parse(x["FAMID"].InnerText),
				m_FAMID_changed = false,
				
				m_VersionDate = Helper.ParseDateTime(x["VersionDate"].InnerText),
				m_VersionDate_changed = false,
				
				m_RS = Int32.Parse(x["RS"].InnerText),
				m_RS_changed = false,
				
				m_CC = x["CC"].InnerText,
				m_CC_changed = false,
				
				m_DOCNO = x["DOCNO"].InnerText,
				m_DOCNO_changed = false,
				
				m_KD = x["KD"].InnerText,
				m_KD_changed = false,
				
				m_FiledDate = Helper.ParseDateTime(x["FiledDate"].InnerText),
				m_FiledDate_changed = false,
				
				m_LastPubDate = Helper.ParseDateTime(x["LastPubDate"].InnerText),
				m_LastPubDate_changed = false,
				
				m_ApplicantionNumber = x["ApplicantionNumber"].InnerText,
				m_ApplicantionNumber_changed = false,
				
				m_Title = x["Title"].InnerText,
				m_Title_changed = false,
				
				m_Applicant = x["Applicant"].InnerText,
				m_Applicant_changed = false,
				
				m_Inventor = x["Inventor"].InnerText,
				m_Inventor_changed = false,
				
				m_Priodate = Helper.ParseDateTime(x["Priodate"].InnerText),
				m_Priodate_changed = false,
				
				m_Pubdate = Helper.ParseDateTime(x["Pubdate"].InnerText),
				m_Pubdate_changed = false,
				
				m_Grantdate = Helper.ParseDateTime(x["Grantdate"].InnerText),
				m_Grantdate_changed = false,
				
				m_ForwaredRefCount = Int32.Parse(x["ForwaredRefCount"].InnerText),
				m_ForwaredRefCount_changed = false,
				
			  	isReference = false

			  };
			}
			else if(x.Name.Equals("DocumentReference"))
			{
			  // Only ID is read; every other field stays at its default.
			  return new Document {
				ID = Int32.Parse(x["ID"].InnerText),
			  	isReference = true

			  };
			}
			else
			{
			  // Any other element name makes parsing fail with this exception.
			  throw new Exception("XML Error");
			}
		  }

		  public static Document FromXml(Document u, XmlNode x)
		  {
			// Fills an existing object so that references already held to u see the new values. A
			// null node returns null and leaves u untouched; a null u falls back to creating a new
			// object.
			if (x == null) return null;
			if (u == null) return FromXml(x);

			if(x.Name.Equals("Document"))
			{
			  // Overwrites all fields and clears all flags, which discards any local changes not
			  // yet sent.
			  u.ID = Int32.Parse(x["ID"].InnerText);

			  u.m_MEMID = Int32.Parse(x["MEMID"].InnerText);
			  u.m_MEMID_changed = false;

			  u.m_FAMID = Int32.Parse(x["FAMID"].InnerText);
			  u.m_FAMID_changed = false;

			  u.m_VersionDate = Helper.ParseDateTime(x["VersionDate"].InnerText);
			  u.m_VersionDate_changed = false;

			  u.m_RS = Int32.Parse(x["RS"].InnerText);
			  u.m_RS_changed = false;

			  u.m_CC = x["CC"].InnerText;
			  u.m_CC_changed = false;

			  u.m_DOCNO = x["DOCNO"].InnerText;
			  u.m_DOCNO_changed = false;

			  u.m_KD = x["KD"].InnerText;
			  u.m_KD_changed = false;

			  u.m_FiledDate = Helper.ParseDateTime(x["FiledDate"].InnerText);
			  u.m_FiledDate_changed = false;

			  u.m_LastPubDate = Helper.ParseDateTime(x["LastPubDate"].InnerText);
			  u.m_LastPubDate_changed = false;

			  u.m_ApplicantionNumber = x["ApplicantionNumber"].InnerText;
			  u.m_ApplicantionNumber_changed = false;

			  u.m_Title = x["Title"].InnerText;
			  u.m_Title_changed = false;

			  u.m_Applicant = x["Applicant"].InnerText;
			  u.m_Applicant_changed = false;

			  u.m_Inventor = x["Inventor"].InnerText;
			  u.m_Inventor_changed = false;

			  u.m_Priodate = Helper.ParseDateTime(x["Priodate"].InnerText);
			  u.m_Priodate_changed = false;

			  u.m_Pubdate = Helper.ParseDateTime(x["Pubdate"].InnerText);
			  u.m_Pubdate_changed = false;

			  u.m_Grantdate = Helper.ParseDateTime(x["Grantdate"].InnerText);
			  u.m_Grantdate_changed = false;

			  u.m_ForwaredRefCount = Int32.Parse(x["ForwaredRefCount"].InnerText);
			  u.m_ForwaredRefCount_changed = false;

			  u.isReference = false;
			  
			}
			else if(x.Name.Equals("DocumentReference"))
			{
			  // Only ID and isReference change here; the previous data fields and flags stay in u.
			  u.ID = Int32.Parse(x["ID"].InnerText);
			  u.isReference = true;
			}
			else
			{
			  // Unlike the other overload, this exception carries the node's inner text as its
			  // message.
			  throw new Exception(x.InnerText);
			}

			return u;
		  }

		}

		/* Query Operators */
		public class DocumentQuery
		{

		  public Document Execute( int ID )
		  {
		    // The request is built in an in-memory StringWriter as Get, then DocumentReference,
		    // then ID. The string is sent only after every element is closed.
		    System.IO.TextWriter buffer = new System.IO.StringWriter();
		    XmlTextWriter xmlWriter = new XmlTextWriter(buffer);

		    xmlWriter.WriteStartDocument();
		    
		    xmlWriter.WriteStartElement("Get");
		    xmlWriter.WriteStartElement("DocumentReference");

		    // Follow markers would go inside the reference element, ahead of ID. For Document,
		    // WriteFollow writes nothing.
		    this.WriteFollow(xmlWriter);

		    xmlWriter.WriteStartElement("ID");
		    xmlWriter.WriteValue(ID);
		    xmlWriter.WriteEndElement();

		    xmlWriter.WriteEndElement();
		    xmlWriter.WriteEndElement();

		    // Sends the request text and reads the reply from ReturnStr.
		    MessageCompResponse theResponse = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
		    
		    XmlDocument reader = new XmlDocument();
		    // With no resolver set, loading the reply does not fetch external DTDs or entities it
		    // refers to.
		    reader.XmlResolver = null;
		    reader.LoadXml(theResponse.ReturnStr);
		    
		    // The reply root wraps the result, so its first child is converted. A root with no
		    // children gives a null FirstChild, and the method then returns null.
		    return Document.DocumentConverter.FromXml(reader.DocumentElement.FirstChild);
		  }

		  public List<Document> Execute()
		  {
		    System.IO.TextWriter buffer = new System.IO.StringWriter();
		    XmlTextWriter xmlWriter = new XmlTextWriter(buffer);

		    xmlWriter.WriteStartDocument();
		    
		    xmlWriter.WriteStartElement("Get");
		    // Without an ID the Get names the Document element itself, and every record in the
		    // reply is returned.
		    xmlWriter.WriteStartElement("Document");

		    this.WriteFollow(xmlWriter);

		    

		    xmlWriter.WriteEndElement();
		    xmlWriter.WriteEndElement();

		    MessageCompResponse theResponse = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
		    
		    XmlDocument reader = new XmlDocument();
		    reader.XmlResolver = null;
		    reader.LoadXml(theResponse.ReturnStr);
		    
		    List<Document> theList = new List<Document>();
		    // Each child of the reply root is converted in order. A child that is not a Document
		    // or DocumentReference element makes FromXml throw, and the whole call fails.
		    foreach(XmlNode node in reader.DocumentElement.ChildNodes) {
		    theList.Add(Document.DocumentConverter.FromXml(node));
		    }
		    return theList;
		  }

		  /// <summary>
		  /// Adds nothing for this type, but keeps both Execute methods in the same shape as in
		  /// DocumentLinkQuery.
		  /// </summary>
		  public void WriteFollow(XmlTextWriter xmlWriter)
		  {
		  }

		}

	}
}
