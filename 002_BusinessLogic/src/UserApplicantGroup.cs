/*
 * Holds a named group record with an ID and tracks whether its name has been edited since it was
 * last loaded. The Name setter raises the only change flag. The nested converter writes the name
 * into XML only when that flag is set, and clears it when it fills the object from a server reply.
 * Create, update and delete build an XML request, send it through the message component's
 * ExecuteProcess call and parse its ReturnStr, while the nested query fetches one group by ID or
 * all groups. A group whose isReference is true is serialized as a reference element carrying just
 * the ID.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;
using VelneZa.MessageCompClient;
using VelneZa;

namespace BusinessLogic
{
  public class UserApplicantGroup
  {
    #region Properties 

    /// <summary>
    /// Set by GetReference and by the nested converter from a reply's ID element; a new object
    /// holds 0 until CreateItem loads the server's reply into it.
    /// </summary>
    public int ID { get; protected set; }
    public bool isReference { get; set; }
    
    protected string m_Name;
    /// <summary>
    /// Setting Name always raises m_Name_changed, even to the same value, so the next UpdateItem
    /// sends it.
    /// </summary>
    public string Name {
      get { return m_Name; } 
      set { m_Name = value; m_Name_changed = true;} 
    }
    
    #endregion Properties

    #region Change tracking
    protected bool m_Name_changed;
    #endregion Change tracking


    #region Constructors
    public UserApplicantGroup() 
    { 
    }
    #endregion
    
    #region Overrides
    /// <summary>
    /// Name is the only tracked field, so this simply mirrors its flag.
    /// </summary>
    public virtual bool Changed
    { 
      get 
      {
        return m_Name_changed;
      } 
    }
    #endregion
    
    #region References
    /// <summary>
    /// The copy holds only the ID with isReference set, so ToXml on it writes a
    /// UserApplicantGroupReference element.
    /// </summary>
    public virtual UserApplicantGroup GetReference()
    {
      return new UserApplicantGroup() { ID = ID, isReference = true };
    }
    #endregion
    
    #region Static List functions
    /// <summary>
    /// Returns true on the list's own change or on the first changed item; an empty, unchanged list
    /// gives false.
    /// </summary>
    public static bool ListChanged(SList<UserApplicantGroup> list)
    {
      if (list.Changed()) { return true; }

      foreach (UserApplicantGroup item in list.GetItems()) {
        if (item.Changed) { return true; }
      }

      return false;
    }
    #endregion
    
    #region Data Access
        
    /// <summary>
    /// Sends a Create request and loads the reply's first root child into the same instance. This
    /// gives the instance the server's values and clears m_Name_changed.
    /// </summary>
    public static void CreateItem(UserApplicantGroup item)
    {
      System.IO.TextWriter sw = new System.IO.StringWriter();
      XmlTextWriter xmlWriter = new XmlTextWriter(sw);
      xmlWriter.WriteStartDocument();
      xmlWriter.WriteStartElement("Create");

      UserApplicantGroupConverter.ToXml(item, xmlWriter);

      xmlWriter.WriteEndElement();
      
      MessageCompResponse Response =  SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
          
      XmlDocument xmlDoc = new XmlDocument();
      xmlDoc.XmlResolver = null;
      xmlDoc.LoadXml(Response.ReturnStr);

      UserApplicantGroupConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
    }
    
    /// <summary>
    /// If Name has not changed, ToXml returns false and no request is sent; otherwise the reply is
    /// loaded back into the item.
    /// </summary>
    public static void UpdateItem(UserApplicantGroup item) 
    {
      System.IO.TextWriter sw = new System.IO.StringWriter();
      XmlTextWriter xmlWriter = new XmlTextWriter(sw);
      xmlWriter.WriteStartDocument();
      xmlWriter.WriteStartElement("Update");

      if (UserApplicantGroupConverter.ToXml(item, xmlWriter))
      {
        xmlWriter.WriteEndElement();

        MessageCompResponse Response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());

        XmlDocument xmlDoc = new XmlDocument();
        xmlDoc.XmlResolver = null;
        xmlDoc.LoadXml(Response.ReturnStr);

        UserApplicantGroupConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
      }
    }

    /// <summary>
    /// Only the ID is sent, inside a reference element; the item itself is not modified.
    /// </summary>
    public static void DeleteItem(UserApplicantGroup item) 
    {
      System.IO.TextWriter sw = new System.IO.StringWriter();
      XmlTextWriter xmlWriter = new XmlTextWriter(sw);
      xmlWriter.WriteStartDocument();
      xmlWriter.WriteStartElement("Delete");

      UserApplicantGroupConverter.ToReferenceXml(item, xmlWriter);

      xmlWriter.WriteEndElement();      

      MessageCompResponse Response =  SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
          
      XmlDocument xmlDoc = new XmlDocument();
      xmlDoc.XmlResolver = null;
      xmlDoc.LoadXml(Response.ReturnStr);
    }

    public class UserApplicantGroupConverter 
    {
      /// <summary>Writes reference Xml and returns true</summary>
      public static bool ToReferenceXml(UserApplicantGroup u, XmlWriter x) {
        if (u == null) { return true; }
        x.WriteStartElement("UserApplicantGroupReference");
          x.WriteStartElement("ID");
            x.WriteValue(u.ID);
          x.WriteEndElement();
        x.WriteEndElement();
        return true;
      }
      
      /// <summary>Writes Xml and returns true if item was changed</summary>
      public static bool ToXml(UserApplicantGroup u, XmlWriter x, string omitAttribute = null) {
        // A null item writes nothing and returns true. For a loaded group whose Name was set to
        // "A", the output is <UserApplicantGroup><ID>3</ID><Name>A</Name></UserApplicantGroup> and
        // the method returns true; without that edit only the ID is written and it returns false.
        // omitAttribute has no effect here.
        if (u == null) { return true; }
        if (u.isReference) { return ToReferenceXml(u, x); }
      
        bool wrote = false;
        x.WriteStartElement("UserApplicantGroup");
          x.WriteStartElement("ID");
            x.WriteValue(u.ID);
          x.WriteEndElement();
          if (u.m_Name_changed) {
            wrote = true;
            x.WriteStartElement("Name");
              x.WriteValue(u.Name);
            x.WriteEndElement();
          }
        x.WriteEndElement();
        return wrote;
      }
    
      /// <summary>
      /// A full element must include Name, or the indexer returns null and the access throws. Any
      /// name other than the two element kinds throws with the message "XML Error".
      /// </summary>
      public static UserApplicantGroup FromXml(XmlNode x) {
        if (x == null) { return null; }
        if (x.Name.Equals("UserApplicantGroup"))
        {
          return new UserApplicantGroup()
          {
            ID = Int32.Parse(x["ID"].InnerText),
            m_Name = x["Name"].InnerText, m_Name_changed = false,
            isReference = false
          };
        }
        if (x.Name.Equals("UserApplicantGroupReference"))
        {
          return new UserApplicantGroup() { ID = Int32.Parse(x["ID"].InnerText), isReference = true };
        }
        throw new System.Exception("XML Error");
      }

      /// <summary>
      /// Refills u in place. A null node returns null, and a null u falls back to the one-argument
      /// overload. A reference element changes only ID and isReference, and an unknown element
      /// throws with the node's inner text as its message.
      /// </summary>
      public static UserApplicantGroup FromXml(UserApplicantGroup u, XmlNode x) {
        if (x == null) { return null; }
        if (u == null) { return FromXml(x); }
        if (x.Name.Equals("UserApplicantGroup"))
        {
          u.ID = Int32.Parse(x["ID"].InnerText);
          u.m_Name = x["Name"].InnerText; 
          u.m_Name_changed = false;
          u.isReference = false;
          return u;
        }
        if (x.Name.Equals("UserApplicantGroupReference"))
        {
          u.ID = Int32.Parse(x["ID"].InnerText);
          u.isReference = true;
          return u;
        }
        throw new System.Exception(x.InnerText);
      }
      
    }

    #region UserApplicantGroupQuery
    public class UserApplicantGroupQuery
    {
      /// <summary>
      /// The reference element carries only the ID, because WriteFollow adds nothing for this type.
      /// The first child of the reply's root is converted.
      /// </summary>
      public UserApplicantGroup Execute(int ID)
      {
        System.IO.TextWriter sw = new System.IO.StringWriter();
        XmlTextWriter xmlWriter = new XmlTextWriter(sw);
        xmlWriter.WriteStartDocument();
        xmlWriter.WriteStartElement("Get");

        xmlWriter.WriteStartElement("UserApplicantGroupReference");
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

        return UserApplicantGroup.UserApplicantGroupConverter.FromXml(xmlDoc.DocumentElement.FirstChild);
      }

      /// <summary>
      /// Converts each child of the reply's root into a group; a single unexpected node name makes
      /// the whole call throw.
      /// </summary>
      public List<UserApplicantGroup> Execute()
      {
        System.IO.TextWriter sw = new System.IO.StringWriter();
        XmlTextWriter xmlWriter = new XmlTextWriter(sw);
        xmlWriter.WriteStartDocument();
        xmlWriter.WriteStartElement("Get");

        xmlWriter.WriteStartElement("UserApplicantGroup");
        WriteFollow(xmlWriter);

        xmlWriter.WriteEndElement();

        xmlWriter.WriteEndElement();

        MessageCompResponse Response =  SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
        
        XmlDocument xmlDoc = new XmlDocument();
        xmlDoc.XmlResolver = null;
        xmlDoc.LoadXml(Response.ReturnStr);

        List<UserApplicantGroup> ret = new List<UserApplicantGroup>();
        foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
        {
          ret.Add(UserApplicantGroup.UserApplicantGroupConverter.FromXml(node));
        }
        return ret;
      }

      /// <summary>
      /// No related objects can be requested for this type, so nothing is written.
      /// </summary>
      public void WriteFollow(XmlTextWriter xmlWriter)
      {
      }
    }
    #endregion
    #endregion

  }

}
