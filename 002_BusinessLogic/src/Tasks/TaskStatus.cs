/*
 * Keeps a task status record keyed by an integer ID and exchanges it with the remote message
 * service as XML. Six fields each carry a _changed flag that their setters raise. The converter
 * writes only flagged fields, and parsing a reply clears the flags. There are no create, update or
 * delete methods here; the nested query class reads statuses. TaskItem writes a status through
 * this converter as changed fields, and TaskStatusRel writes it as a reference.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;

namespace BusinessLogic.Tasks {
  public class TaskStatus {

    /// <summary>
    /// Icon bytes travel as base64 text.
    /// </summary>
    protected byte[] m_Icon;
    protected bool m_Icon_changed;
    protected string m_Text;
    protected bool m_Text_changed;
    protected bool m_IsFinish;
    protected bool m_IsFinish_changed;
    protected int m_Type;
    protected bool m_Type_changed;
    protected string m_Color;
    protected bool m_Color_changed;
    protected int m_SortValue;
    protected bool m_SortValue_changed;

    /// <summary>
    /// Outside code cannot assign ID. Here it is set by the nested converter when parsing and by
    /// GetReference when copying, so a TaskStatus built with new starts at ID 0.
    /// </summary>
    public int ID { get; protected set; }

    public bool isReference { get; set; }

    public byte[] Icon {
      get { return m_Icon; }
      set {
        m_Icon = value;
        m_Icon_changed = true;
      }
    }

    public string Text {
      get { return m_Text; }
      set {
        m_Text = value;
        m_Text_changed = true;
      }
    }

    public bool IsFinish {
      get { return m_IsFinish; }
      set {
        m_IsFinish = value;
        m_IsFinish_changed = true;
      }
    }

    public int Type {
      get { return m_Type; }
      set {
        m_Type = value;
        m_Type_changed = true;
      }
    }

    public string Color {
      get { return m_Color; }
      set {
        m_Color = value;
        m_Color_changed = true;
      }
    }

    public int SortValue {
      get { return m_SortValue; }
      set {
        m_SortValue = value;
        m_SortValue_changed = true;
      }
    }

    /// <summary>
    /// True when any of the six flags is set; ID and isReference are not tracked.
    /// </summary>
    public virtual bool Changed{
      get {
        return m_Icon_changed || m_Text_changed || m_IsFinish_changed || m_Type_changed || m_Color_changed || m_SortValue_changed;
      }
    }

    /// <summary>
    /// The copy carries only the ID, so serialising it writes just TaskStatusReference.
    /// </summary>
    public virtual TaskStatus GetReference() {
      return new TaskStatus() { ID = this.ID, isReference = true };
    }
    
    /// <summary>
    /// Returns true at the first change found, either from the list's own Changed() or from an
    /// item.
    /// </summary>
    public static bool ListChanged(SList<TaskStatus> list) {
      if (list.Changed()) return true;
      foreach (TaskStatus item in list.GetItems()) {
        if (item.Changed) return true;
      }
      return false;
    }

    public class TaskStatusConverter {
      /// <summary>
      /// A null status writes nothing and returns true.
      /// </summary>
      public static bool ToReferenceXml(TaskStatus u, XmlWriter x) {
        if (u == null) return true;
        x.WriteStartElement("TaskStatusReference");
        x.WriteStartElement("ID");
        x.WriteValue(u.ID);
        x.WriteEndElement();
        x.WriteEndElement();
        return true;
      }

      /// <summary>
      /// ID is always written, followed only by flagged fields, and the return value says whether
      /// any field followed. Example: after Text = "x" and SortValue = 5, the output holds ID, Text
      /// and SortValue, and the result is true.
      /// </summary>
      public static bool ToXml(TaskStatus u, XmlWriter x, String omitAttribute = null) {
        if (u == null) return true;
        if (u.isReference) return ToReferenceXml(u, x);
        bool hasAttributes = false;
        x.WriteStartElement("TaskStatus");
        x.WriteStartElement("ID");
        x.WriteValue(u.ID);
        x.WriteEndElement();

        if (u.m_Icon_changed) {
          hasAttributes = true;
          x.WriteStartElement("Icon");
          // A null Icon still emits an empty Icon element. Reading that back through FromXml gives
          // an empty array, not null, since decoding an empty base64 string yields zero bytes.
          if (u.Icon != null) {
            x.WriteValue(Convert.ToBase64String(u.Icon));
          }
          x.WriteEndElement();
        }
        if (u.m_Text_changed) {
          hasAttributes = true;
          x.WriteStartElement("Text");
          x.WriteValue(u.Text);
          x.WriteEndElement();
        }
        if (u.m_IsFinish_changed) {
          hasAttributes = true;
          x.WriteStartElement("IsFinish");
          // Encoded as the text 1 or 0.
          if (u.IsFinish) {
            x.WriteValue("1");
          } else {
            x.WriteValue("0");
          }
          x.WriteEndElement();
        }
        if (u.m_Type_changed) {
          hasAttributes = true;
          x.WriteStartElement("Type");
          x.WriteValue(u.Type);
          x.WriteEndElement();
        }
        if (u.m_Color_changed) {
          hasAttributes = true;
          x.WriteStartElement("Color");
          x.WriteValue(u.Color);
          x.WriteEndElement();
        }
        if (u.m_SortValue_changed) {
          hasAttributes = true;
          x.WriteStartElement("SortValue");
          x.WriteValue(u.SortValue);
          x.WriteEndElement();
        }

        x.WriteEndElement();
        return hasAttributes;
      }

      /// <summary>
      /// A full element must contain ID and all six field elements. A missing one throws
      /// NullReferenceException, a non-numeric ID, Type or SortValue throws FormatException, and
      /// bad base64 in Icon also throws FormatException.
      /// </summary>
      public static TaskStatus FromXml(XmlNode x) {
        if (x == null) return null;
        if (x.Name.Equals("TaskStatus"))
          return new TaskStatus() {ID = Int32.Parse(x["ID"].InnerText), m_Icon = Convert.FromBase64String(x["Icon"].InnerText),
          m_Icon_changed = false, m_Text = x["Text"].InnerText,
          m_Text_changed = false, m_IsFinish = Helper.ParseBool(x["IsFinish"].InnerText),
          m_IsFinish_changed = false, m_Type = Int32.Parse(x["Type"].InnerText),
          m_Type_changed = false, m_Color = x["Color"].InnerText,
          m_Color_changed = false, m_SortValue = Int32.Parse(x["SortValue"].InnerText),
          m_SortValue_changed = false, isReference = false };
        // A reference element yields a status with only ID set and isReference true.
        if (x.Name.Equals("TaskStatusReference"))
                  return new TaskStatus() {ID = Int32.Parse(x["ID"].InnerText),isReference = true };
        throw new Exception("XML Error");
      }

      /// <summary>
      /// Updates the given instance in place, including its ID, and clears all flags. A null target
      /// builds a new one, and a null node returns null without touching the target. TaskItem's
      /// in-place FromXml relies on this to refresh its existing Status.
      /// </summary>
      public static TaskStatus FromXml(TaskStatus u, XmlNode x) {
        if (x == null) return null;
        if (u == null) return FromXml(x);
        if (x.Name.Equals("TaskStatus")) {
          u.ID = Int32.Parse(x["ID"].InnerText);
          u.m_Icon = Convert.FromBase64String(x["Icon"].InnerText);
          u.m_Icon_changed = false;
          u.m_Text = x["Text"].InnerText;
          u.m_Text_changed = false;
          u.m_IsFinish = Helper.ParseBool(x["IsFinish"].InnerText);
          u.m_IsFinish_changed = false;
          u.m_Type = Int32.Parse(x["Type"].InnerText);
          u.m_Type_changed = false;
          u.m_Color = x["Color"].InnerText;
          u.m_Color_changed = false;
          u.m_SortValue = Int32.Parse(x["SortValue"].InnerText);
          u.m_SortValue_changed = false;
          u.isReference = false;
          return u;
        }
        if (x.Name.Equals("TaskStatusReference")) {
          u.ID = Int32.Parse(x["ID"].InnerText);
          u.isReference = true;
          return u;
        } 
        // The message of this exception is the node's inner text.
        throw new Exception(x.InnerText);
      }
    }

    #region Query

    /// <summary>
    /// WriteFollow adds nothing, so requests carry only the ID or an empty TaskStatus element.
    /// </summary>
    public class TaskStatusQuery {

      /// <summary>
      /// Parses the reply's first child; an empty reply root gives null.
      /// </summary>
      public TaskStatus Execute(int ID) {
        TextWriter xmlBuilder = new StringWriter();
        XmlTextWriter xmlWriter = new XmlTextWriter(xmlBuilder);
        xmlWriter.WriteStartDocument();
        xmlWriter.WriteStartElement("Get");
        xmlWriter.WriteStartElement("TaskStatusReference");
WriteFollow(xmlWriter);
        xmlWriter.WriteStartElement("ID");
        xmlWriter.WriteValue(ID);
        xmlWriter.WriteEndElement();
        xmlWriter.WriteEndElement();
        xmlWriter.WriteEndElement();
        VelneZa.MessageCompClient.MessageCompResponse rsp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, xmlBuilder.ToString());
        XmlDocument doc = new XmlDocument();
        doc.LoadXml(rsp.ReturnStr);

        return BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.FromXml(doc.DocumentElement.FirstChild);
      }


      /// <summary>
      /// Each child of the reply root becomes one entry, and an empty root yields an empty list.
      /// </summary>
      public List<TaskStatus> Execute() {
        TextWriter xmlBuilder = new StringWriter();
        XmlTextWriter xmlWriter = new XmlTextWriter(xmlBuilder);
        xmlWriter.WriteStartDocument();
        xmlWriter.WriteStartElement("Get");
        xmlWriter.WriteStartElement("TaskStatus");
WriteFollow(xmlWriter);
        xmlWriter.WriteEndElement();
        xmlWriter.WriteEndElement();
        VelneZa.MessageCompClient.MessageCompResponse rsp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, xmlBuilder.ToString());
        XmlDocument doc = new XmlDocument();
        doc.LoadXml(rsp.ReturnStr);
        List<TaskStatus> list = new List<TaskStatus>();

        foreach (XmlNode node in doc.DocumentElement.ChildNodes) {
          list.Add(BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.FromXml(node));
        }
        return list;
      }

      public void WriteFollow(XmlTextWriter xmlWriter) {
      }
    }

    #endregion


  }
}
