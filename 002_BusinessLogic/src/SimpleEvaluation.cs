/*
 * Holds an evaluation record with a document, a status, text, two timestamps and two users, and
 * tracks which of those fields have been edited since they were last loaded. Each public setter
 * raises a flag for its field. The nested converter reads those flags to put only the edited
 * fields into XML, and clears them when it fills the object from a server reply. CreateItem,
 * UpdateItem, DeleteItem and the nested query each build an XML request, send it through the
 * message component's ExecuteProcess call and parse the reply's ReturnStr. A record whose
 * isReference is true stands for its ID alone and is serialized as a reference element.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;
using VelneZa.MessageCompClient;
using VelneZa;
using System.Xml.XPath;
using System.IO;
using System.Runtime.CompilerServices;

namespace BusinessLogic
{
  public class SimpleEvaluation
  {
    #region Properties 

    /// <summary>
    /// Set by GetReference and by the nested converter from a reply's ID element; a freshly
    /// constructed object holds 0 until CreateItem loads the server's reply into it.
    /// </summary>
    public int ID { get; protected set; }
    /// <summary>
    /// When true the object carries only its ID: ToXml writes a SimpleEvaluationReference element
    /// instead of the fields, and FromXml sets this for reference elements.
    /// </summary>
    public bool isReference { get; set; }
    
    protected Document m_Document;
    /// <summary>
    /// Assigning through any of these properties raises the field's flag even when the value is
    /// unchanged, so the next ToXml includes that field.
    /// </summary>
    public Document Document {
      get { return m_Document; } 
      set { m_Document = value; m_Document_changed = true;} 
    }
    /// <summary>Sets Document with an explicit change flag.</summary>
    public void SetDocument(Document value, bool changed = true) {
      // Passing false lets a caller attach a value without it being sent by the next UpdateItem.
      m_Document = value;
      m_Document_changed = changed;
    }

    protected int m_MemID;
    public int MemID {
      get { return m_MemID; } 
      set { m_MemID = value; m_MemID_changed = true;} 
    }
    
    protected DocumentStatus m_Status;
    public DocumentStatus Status {
      get { return m_Status; } 
      set { m_Status = value; m_Status_changed = true;} 
    }
    /// <summary>Sets Status with an explicit change flag.</summary>
    public void SetStatus(DocumentStatus value, bool changed = true) {
      m_Status = value;
      m_Status_changed = changed;
    }

    protected string m_Text;
    public string Text {
      get { return m_Text; } 
      set { m_Text = value; m_Text_changed = true;} 
    }
    
    protected DateTime m_CreationDate;
    public DateTime CreationDate {
      get { return m_CreationDate; } 
      set { m_CreationDate = value; m_CreationDate_changed = true;} 
    }
    
    protected User m_CreationUser;
    public User CreationUser {
      get { return m_CreationUser; } 
      set { m_CreationUser = value; m_CreationUser_changed = true;} 
    }
    /// <summary>Sets CreationUser with an explicit change flag.</summary>
    public void SetCreationUser(User value, bool changed = true) {
      m_CreationUser = value;
      m_CreationUser_changed = changed;
    }

    protected DateTime m_LastModified;
    public DateTime LastModified {
      get { return m_LastModified; } 
      set { m_LastModified = value; m_LastModified_changed = true;} 
    }
    
    protected User m_LastModUser;
    public User LastModUser {
      get { return m_LastModUser; } 
      set { m_LastModUser = value; m_LastModUser_changed = true;} 
    }
    /// <summary>Sets LastModUser with an explicit change flag.</summary>
    public void SetLastModUser(User value, bool changed = true) {
      m_LastModUser = value;
      m_LastModUser_changed = changed;
    }
    
    #endregion Properties

    #region Change tracking
    /// <summary>
    /// One flag per tracked field. Each is raised by the matching setter and cleared by the
    /// converter's FromXml or by a Set method called with false.
    /// </summary>
    protected bool m_Document_changed;
    protected bool m_MemID_changed;
    protected bool m_Status_changed;
    protected bool m_Text_changed;
    protected bool m_CreationDate_changed;
    protected bool m_CreationUser_changed;
    protected bool m_LastModified_changed;
    protected bool m_LastModUser_changed;
    #endregion Change tracking


    #region Constructors
    public SimpleEvaluation() 
    { 
    }
    #endregion
    
    #region Overrides
    /// <summary>
    /// Reads only the eight own flags. An edit made inside the referenced Document, Status or
    /// either User leaves this false, although ToXml still writes such a nested change.
    /// </summary>
    public virtual bool Changed
    { 
      get 
      {
        return m_Document_changed || m_MemID_changed || m_Status_changed || m_Text_changed || m_CreationDate_changed || m_CreationUser_changed || m_LastModified_changed || m_LastModUser_changed;
      } 
    }
    #endregion
    
    #region References
    /// <summary>
    /// The copy has default field values and all flags false, so passing it to ToXml produces just
    /// a SimpleEvaluationReference with the ID.
    /// </summary>
    public virtual SimpleEvaluation GetReference()
    {
      return new SimpleEvaluation() { ID = ID, isReference = true };
    }
    #endregion
    
    #region Static List functions
    /// <summary>
    /// Returns true as soon as the list reports its own change or any item's Changed is true; an
    /// empty, unchanged list gives false. Items are checked through Changed, so edits made only
    /// inside nested objects are not seen here.
    /// </summary>
    public static bool ListChanged(SList<SimpleEvaluation> list)
    {
      if (list.Changed()) { return true; }

      foreach (SimpleEvaluation item in list.GetItems()) {
        if (item.Changed) { return true; }
      }

      return false;
    }
    #endregion
    
    #region Data Access
        
    /// <summary>
    /// Sends a Create request holding every changed field, then loads the first child of the
    /// reply's root element back into the same instance. This gives it the server's ID and clears
    /// its flags. The request is sent even when no field was changed.
    /// </summary>
    public static void CreateItem(SimpleEvaluation item)
    {
      TextWriter sw = new StringWriter();
      XmlTextWriter xmlWriter = new XmlTextWriter(sw);
      xmlWriter.WriteStartDocument();
      xmlWriter.WriteStartElement("Create");

      SimpleEvaluationConverter.ToXml(item, xmlWriter);

      xmlWriter.WriteEndElement();
      
      MessageCompResponse Response =  SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
          
      XmlDocument xmlDoc = new XmlDocument();
      // With no resolver, external entities or DTDs referenced by the reply are not fetched while
      // parsing.
      xmlDoc.XmlResolver = null;
      xmlDoc.LoadXml(Response.ReturnStr);

      SimpleEvaluationConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
    }
    
    /// <summary>
    /// When ToXml reports that no field was written, nothing is sent and the item is left as it is.
    /// Otherwise the reply is loaded back into the item, which clears its flags.
    /// </summary>
    public static void UpdateItem(SimpleEvaluation item) 
    {
      TextWriter sw = new StringWriter();
      XmlTextWriter xmlWriter = new XmlTextWriter(sw);
      xmlWriter.WriteStartDocument();
      xmlWriter.WriteStartElement("Update");

      if (SimpleEvaluationConverter.ToXml(item, xmlWriter))
      {
        xmlWriter.WriteEndElement();

        MessageCompResponse Response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());

        XmlDocument xmlDoc = new XmlDocument();
        xmlDoc.XmlResolver = null;
        xmlDoc.LoadXml(Response.ReturnStr);

        SimpleEvaluationConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
      }
    }

    /// <summary>
    /// Only the item's ID is sent, inside a reference element. A malformed reply makes LoadXml
    /// throw, but the item itself is never modified.
    /// </summary>
    public static void DeleteItem(SimpleEvaluation item) 
    {
      TextWriter sw = new StringWriter();
      XmlTextWriter xmlWriter = new XmlTextWriter(sw);
      xmlWriter.WriteStartDocument();
      xmlWriter.WriteStartElement("Delete");

      SimpleEvaluationConverter.ToReferenceXml(item, xmlWriter);

      xmlWriter.WriteEndElement();      

      MessageCompResponse Response =  SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
          
      XmlDocument xmlDoc = new XmlDocument();
      xmlDoc.XmlResolver = null;
      xmlDoc.LoadXml(Response.ReturnStr);
    }

    /// <summary>
    /// Maps SimpleEvaluation objects to and from their XML elements. Because it is nested, it reads
    /// and writes the protected fields, the flags and the ID setter directly.
    /// </summary>
    public class SimpleEvaluationConverter 
    {
      /// <summary>Writes reference Xml and returns true</summary>
      public static bool ToReferenceXml(SimpleEvaluation u, XmlWriter x) {
        // A null item writes nothing and still returns true.
        if (u == null) { return true; }
        x.WriteStartElement("SimpleEvaluationReference");
          x.WriteStartElement("ID");
            x.WriteValue(u.ID);
          x.WriteEndElement();
        x.WriteEndElement();
        return true;
      }
      
      /// <summary>Writes Xml and returns true if item was changed</summary>
      public static bool ToXml(SimpleEvaluation u, XmlWriter x, string omitAttribute = null) {
        // A null item writes nothing yet returns true, so UpdateItem(null) still sends an Update
        // request with an empty body.
        if (u == null) { return true; }
        if (u.isReference) { return ToReferenceXml(u, x); }
      
        // The ID element is always written, but wrote only turns true when a field element follows
        // it. Example: after a load, setting Text to "x" yields
        // <SimpleEvaluation><ID>5</ID><Text>x</Text></SimpleEvaluation> and returns true; with no
        // edits only the ID is written and false is returned.
        bool wrote = false;
        x.WriteStartElement("SimpleEvaluation");
          x.WriteStartElement("ID");
            x.WriteValue(u.ID);
          x.WriteEndElement();
          // Object-valued fields are also written when the referenced object reports its own
          // Changed, even if the field was never reassigned. omitAttribute can suppress one of
          // these four by name, and then that field does not count towards wrote. Scalar fields
          // cannot be omitted.
          if (u.m_Document_changed || ((u.Document != null) && (u.Document.Changed))) { 
            if (omitAttribute != "Document")
            {
              wrote = true;
              x.WriteStartElement("Document");
                Document.DocumentConverter.ToXml(u.Document, x);
              x.WriteEndElement();
            }
          }
          if (u.m_MemID_changed) {
            wrote = true;
            x.WriteStartElement("MemID");
              x.WriteValue(u.MemID);
            x.WriteEndElement();
          }
          if (u.m_Status_changed || ((u.Status != null) && (u.Status.Changed))) { 
            if (omitAttribute != "Status")
            {
              wrote = true;
              x.WriteStartElement("Status");
                DocumentStatus.DocumentStatusConverter.ToXml(u.Status, x);
              x.WriteEndElement();
            }
          }
          if (u.m_Text_changed) {
            wrote = true;
            x.WriteStartElement("Text");
              x.WriteValue(u.Text);
            x.WriteEndElement();
          }
          if (u.m_CreationDate_changed) {
            wrote = true;
            x.WriteStartElement("CreationDate");
              // Dates are written with Helper.DateTimeToStr, and FromXml reads them back with
              // Helper.ParseDateTime.
              x.WriteValue(Helper.DateTimeToStr(u.CreationDate));
            x.WriteEndElement();
          }
          if (u.m_CreationUser_changed || ((u.CreationUser != null) && (u.CreationUser.Changed))) { 
            if (omitAttribute != "CreationUser")
            {
              wrote = true;
              x.WriteStartElement("CreationUser");
                User.UserConverter.ToXml(u.CreationUser, x);
              x.WriteEndElement();
            }
          }
          if (u.m_LastModified_changed) {
            wrote = true;
            x.WriteStartElement("LastModified");
              x.WriteValue(Helper.DateTimeToStr(u.LastModified));
            x.WriteEndElement();
          }
          if (u.m_LastModUser_changed || ((u.LastModUser != null) && (u.LastModUser.Changed))) { 
            if (omitAttribute != "LastModUser")
            {
              wrote = true;
              x.WriteStartElement("LastModUser");
                User.UserConverter.ToXml(u.LastModUser, x);
              x.WriteEndElement();
            }
          }
        x.WriteEndElement();
        return wrote;
      }
    
      /// <summary>
      /// Builds a new object from either a full element or a reference element; any other element
      /// name throws. A full element must contain all eight field elements, because a missing one
      /// makes the indexer return null and the member access then throws. The returned object has
      /// all flags false.
      /// </summary>
      public static SimpleEvaluation FromXml(XmlNode x) {
        if (x == null) { return null; }
        if (x.Name.Equals("SimpleEvaluation"))
        {
          return new SimpleEvaluation()
          {
            ID = Int32.Parse(x["ID"].InnerText),
            m_Document = Document.DocumentConverter.FromXml(x["Document"].FirstChild), m_Document_changed = false,
            m_MemID = Int32.Parse(x["MemID"].InnerText), m_MemID_changed = false,
            m_Status = DocumentStatus.DocumentStatusConverter.FromXml(x["Status"].FirstChild), m_Status_changed = false,
            m_Text = x["Text"].InnerText, m_Text_changed = false,
            m_CreationDate = Helper.ParseDateTime(x["CreationDate"].InnerText), m_CreationDate_changed = false,
            m_CreationUser = User.UserConverter.FromXml(x["CreationUser"].FirstChild), m_CreationUser_changed = false,
            m_LastModified = Helper.ParseDateTime(x["LastModified"].InnerText), m_LastModified_changed = false,
            m_LastModUser = User.UserConverter.FromXml(x["LastModUser"].FirstChild), m_LastModUser_changed = false,
            isReference = false
          };
        }
        if (x.Name.Equals("SimpleEvaluationReference"))
        {
          return new SimpleEvaluation() { ID = Int32.Parse(x["ID"].InnerText), isReference = true };
        }
        throw new System.Exception("XML Error");
      }

      /// <summary>
      /// Refills an existing instance in place so that callers holding it see the server's values.
      /// Nested objects are refilled through their own converters, which receive the current
      /// values. A null node returns null without touching u, and a null u falls back to creating a
      /// new object.
      /// </summary>
      public static SimpleEvaluation FromXml(SimpleEvaluation u, XmlNode x) {
        if (x == null) { return null; }
        if (u == null) { return FromXml(x); }
        if (x.Name.Equals("SimpleEvaluation"))
        {
          u.ID = Int32.Parse(x["ID"].InnerText);
          u.m_Document = Document.DocumentConverter.FromXml(u.m_Document, x["Document"].FirstChild); 
          u.m_Document_changed = false;
          u.m_MemID = Int32.Parse(x["MemID"].InnerText); 
          u.m_MemID_changed = false;
          u.m_Status = DocumentStatus.DocumentStatusConverter.FromXml(u.m_Status, x["Status"].FirstChild); 
          u.m_Status_changed = false;
          u.m_Text = x["Text"].InnerText; 
          u.m_Text_changed = false;
          u.m_CreationDate = Helper.ParseDateTime(x["CreationDate"].InnerText); 
          u.m_CreationDate_changed = false;
          u.m_CreationUser = User.UserConverter.FromXml(u.m_CreationUser, x["CreationUser"].FirstChild); 
          u.m_CreationUser_changed = false;
          u.m_LastModified = Helper.ParseDateTime(x["LastModified"].InnerText); 
          u.m_LastModified_changed = false;
          u.m_LastModUser = User.UserConverter.FromXml(u.m_LastModUser, x["LastModUser"].FirstChild); 
          u.m_LastModUser_changed = false;
          u.isReference = false;
          return u;
        }
        // A reference element updates only ID and isReference, leaving the other fields and flags
        // as they were.
        if (x.Name.Equals("SimpleEvaluationReference"))
        {
          u.ID = Int32.Parse(x["ID"].InnerText);
          u.isReference = true;
          return u;
        }
        // Unlike the one-argument overload, this exception uses the node's inner text as its
        // message.
        throw new System.Exception(x.InnerText);
      }
      
    }

    #region SimpleEvaluationQuery
    /// <summary>
    /// Chooses which related objects the server is asked to include. Set these flags before calling
    /// Execute, because WriteFollow reads them while the request is being written.
    /// </summary>
    public class SimpleEvaluationQuery
    {
      public bool SimpleEvaluation_Document = false;
      public bool SimpleEvaluation_Status = false;
      public bool SimpleEvaluation_CreationUser = false;
      public bool User_Company = false;
      public bool User_Networks = false;
      public bool Network_User = false;
      public bool SimpleEvaluation_LastModUser = false;
      /// <summary>
      /// Requests one record by ID. The follow elements are written inside the reference element,
      /// ahead of the ID element. The first child of the reply's root is converted, and that child
      /// may be a full element or a reference.
      /// </summary>
      public SimpleEvaluation Execute(int ID)
      {
        TextWriter sw = new StringWriter();
        XmlTextWriter xmlWriter = new XmlTextWriter(sw);
        xmlWriter.WriteStartDocument();
        xmlWriter.WriteStartElement("Get");

        xmlWriter.WriteStartElement("SimpleEvaluationReference");
        WriteFollow(xmlWriter);

        xmlWriter.WriteStartElement("ID");
        xmlWriter.WriteValue(ID);
        xmlWriter.WriteEndElement();

        xmlWriter.WriteEndElement();

        xmlWriter.WriteEndElement();

        MessageCompResponse Response =  SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
        
        XmlDocument xmlDoc = new XmlDocument();
        xmlDoc.XmlResolver = null;
        xmlDoc.LoadXml(Response.ReturnStr);

        return SimpleEvaluation.SimpleEvaluationConverter.FromXml(xmlDoc.DocumentElement.FirstChild);
      }

      /// <summary>
      /// Requests all records, sending only the follow flags, and converts every child node of the
      /// reply's root. A single node with an unexpected name makes the whole call throw.
      /// </summary>
      public List<SimpleEvaluation> Execute()
      {
        TextWriter sw = new StringWriter();
        XmlTextWriter xmlWriter = new XmlTextWriter(sw);
        xmlWriter.WriteStartDocument();
        xmlWriter.WriteStartElement("Get");

        xmlWriter.WriteStartElement("SimpleEvaluation");
        WriteFollow(xmlWriter);

        xmlWriter.WriteEndElement();

        xmlWriter.WriteEndElement();

        MessageCompResponse Response =  SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
        
        XmlDocument xmlDoc = new XmlDocument();
        xmlDoc.XmlResolver = null;
        xmlDoc.LoadXml(Response.ReturnStr);

        List<SimpleEvaluation> ret = new List<SimpleEvaluation>();
        foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
        {
          ret.Add(SimpleEvaluation.SimpleEvaluationConverter.FromXml(node));
        }
        return ret;
      }

      /// <summary>
      /// Writes one empty element for each flag that is true, named exactly as the flag and in a
      /// fixed order; with every flag false, nothing is written.
      /// </summary>
      public void WriteFollow(XmlTextWriter xmlWriter)
      {
        if (SimpleEvaluation_Document)
        {
          xmlWriter.WriteStartElement("SimpleEvaluation_Document");
          xmlWriter.WriteEndElement();
        }
        if (SimpleEvaluation_Status)
        {
          xmlWriter.WriteStartElement("SimpleEvaluation_Status");
          xmlWriter.WriteEndElement();
        }
        if (SimpleEvaluation_CreationUser)
        {
          xmlWriter.WriteStartElement("SimpleEvaluation_CreationUser");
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
        if (SimpleEvaluation_LastModUser)
        {
          xmlWriter.WriteStartElement("SimpleEvaluation_LastModUser");
          xmlWriter.WriteEndElement();
        }
      }
    }
    #endregion
    #endregion

  }

}
