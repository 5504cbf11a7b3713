/*
 * Keeps an item keyed by a Task and a Document, with its own status data, and moves it to and from
 * a remote message service as XML. Each editable field has a companion _changed flag. The public
 * setters raise the flag, the converter writes only flagged fields, and reading a server reply
 * clears the flags, so a round trip sends just the edits. The static CRUD methods and the nested
 * query class each build a request under a root element and send it through ExecuteProcess. They
 * then pass the reply's first child, or each child, to TaskItemConverter. Task and Document are
 * always sent as references.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;

namespace BusinessLogic.Tasks {
  public class TaskItem {

    /// <summary>
    /// Each backing field pairs with a _changed flag. Only the setters, SetStatus and the converter
    /// touch these flags, and TaskItemConverter.ToXml reads them to choose which elements to emit.
    /// </summary>
    protected string m_StatusComment;
    protected bool m_StatusComment_changed;
    protected int m_Priority;
    protected bool m_Priority_changed;
    protected DateTime m_Deadline;
    protected bool m_Deadline_changed;
    /// <summary>
    /// Deadlineset is tracked and sent apart from Deadline. Assigning Deadline alone leaves this
    /// flag and its _changed flag untouched.
    /// </summary>
    protected bool m_Deadlineset;
    protected bool m_Deadlineset_changed;
    protected TaskStatus m_Status;
    protected bool m_Status_changed;

    /// <summary>
    /// Task and Document have no change flags and are never sent as values. Every request writes
    /// them through their converters' ToReferenceXml as the item's key.
    /// </summary>
    public Task Task { get; set; }

    public void SetTask(Task value, bool changed = true) {
      this.Task = value;
    }

    public Document Document { get; set; }

    public void SetDocument(Document value, bool changed = true) {
      this.Document = value;
    }

    /// <summary>
    /// When true, TaskItemConverter.ToXml writes only the TaskItemReference key element and ignores
    /// all change flags. FromXml sets this from the element name it reads.
    /// </summary>
    public bool isReference { get; set; }

    public string StatusComment {
      get { return m_StatusComment; }
      set {
        m_StatusComment = value;
        m_StatusComment_changed = true;
      }
    }

    public int Priority {
      get { return m_Priority; }
      set {
        m_Priority = value;
        m_Priority_changed = true;
      }
    }

    public DateTime Deadline {
      get { return m_Deadline; }
      set {
        m_Deadline = value;
        m_Deadline_changed = true;
      }
    }

    public bool Deadlineset {
      get { return m_Deadlineset; }
      set {
        m_Deadlineset = value;
        m_Deadlineset_changed = true;
      }
    }

    public TaskStatus Status {
      get { return m_Status; }
      set {
        m_Status = value;
        m_Status_changed = true;
      }
    }

    /// <summary>
    /// Unlike the Status setter, this lets the caller choose the flag. SetStatus(s, false) stores s
    /// and clears any earlier pending change, so the next update sends Status only if s itself
    /// reports Changed.
    /// </summary>
    public void SetStatus(TaskStatus value, bool changed = true) {
      m_Status = value;
      m_Status_changed = changed;
    }

    /// <summary>
    /// True if any of the five own flags is set. Edits inside the referenced TaskStatus object are
    /// not counted here, although ToXml does send Status when that object reports Changed.
    /// </summary>
    public virtual bool Changed{
      get {
        return m_StatusComment_changed || m_Priority_changed || m_Deadline_changed || m_Deadlineset_changed || m_Status_changed;
      }
    }

    /// <summary>
    /// The copy shares the same Task and Document objects and has every flag false, so serialising
    /// it yields only the key element.
    /// </summary>
    public virtual TaskItem GetReference() {
      return new TaskItem() { Task = this.Task, Document = this.Document, isReference = true };
    }
    
    /// <summary>
    /// Stops at the first hit. Returns true when the list's own Changed() is true or any item's
    /// Changed is true, and false for an unchanged empty list.
    /// </summary>
    public static bool ListChanged(SList<TaskItem> list) {
      if (list.Changed()) return true;
      foreach (TaskItem item in list.GetItems()) {
        if (item.Changed) return true;
      }
      return false;
    }

    #region Crud Functions

    /// <summary>
    /// Sends the key plus only the flagged fields, then reads the reply's first element back into
    /// the same instance, which overwrites its fields and clears every flag. If the reply root has
    /// no child, FromXml receives null and the item stays as it was.
    /// </summary>
    public static void CreateItem(TaskItem item) {
      TextWriter xmlBuilder = new StringWriter();
      XmlTextWriter xmlWriter = new XmlTextWriter(xmlBuilder);
      xmlWriter.WriteStartDocument();
      xmlWriter.WriteStartElement("Create");

      TaskItemConverter.ToXml(item, xmlWriter);

      xmlWriter.WriteEndElement();

      // ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, ...) is the same call for every operation; the root element (Create,
      // Update, Delete, Get) selects the action.
      VelneZa.MessageCompClient.MessageCompResponse rsp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, xmlBuilder.ToString());
      XmlDocument doc = new XmlDocument();
      doc.LoadXml(rsp.ReturnStr);
      TaskItem.TaskItemConverter.FromXml(item, doc.DocumentElement.FirstChild);
    }

    /// <summary>
    /// A request goes out only when ToXml returns true. For a normal item that means some field or
    /// the Status changed; with nothing changed no call is made and the item keeps its state. A
    /// reference item always returns true, so it is sent as a bare key element.
    /// </summary>
    public static void UpdateItem(TaskItem item) {
      TextWriter xmlBuilder = new StringWriter();
      XmlTextWriter xmlWriter = new XmlTextWriter(xmlBuilder);
      xmlWriter.WriteStartDocument();
      xmlWriter.WriteStartElement("Update");

      if (TaskItem.TaskItemConverter.ToXml(item, xmlWriter)) {
        xmlWriter.WriteEndElement();
        VelneZa.MessageCompClient.MessageCompResponse rsp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, xmlBuilder.ToString());
        XmlDocument doc = new XmlDocument();
        doc.LoadXml(rsp.ReturnStr);
        TaskItem.TaskItemConverter.FromXml(item, doc.DocumentElement.FirstChild);
      }
    }

    /// <summary>
    /// Identifies the item by its Task and Document key only; field values and flags are not sent.
    /// </summary>
    public static void DeleteItem(TaskItem item) {
      TextWriter xmlBuilder = new StringWriter();
      XmlTextWriter xmlWriter = new XmlTextWriter(xmlBuilder);
      xmlWriter.WriteStartDocument();
      xmlWriter.WriteStartElement("Delete");

      TaskItemConverter.ToReferenceXml(item, xmlWriter);

      xmlWriter.WriteEndElement();
      VelneZa.MessageCompClient.MessageCompResponse rsp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, xmlBuilder.ToString());
      XmlDocument doc = new XmlDocument();
      // The reply is not read back into the item. LoadXml still throws an XmlException if the
      // reply is not well-formed XML.
      doc.LoadXml(rsp.ReturnStr);
    }

    #endregion

    #region Converter

    /// <summary>
    /// Element names decide the shape: TaskItem for a full item and TaskItemReference for a key
    /// only. Reading uses the same names to pick which branch to parse.
    /// </summary>
    public class TaskItemConverter {
      /// <summary>
      /// A null item writes nothing and still returns true.
      /// </summary>
      public static bool ToReferenceXml(TaskItem u, XmlWriter x) {
        if (u == null) return true;
        x.WriteStartElement("TaskItemReference");
        x.WriteStartElement("Task");
        BusinessLogic.Tasks.Task.TaskConverter.ToReferenceXml(u.Task, x);
        x.WriteEndElement();
        x.WriteStartElement("Document");
        BusinessLogic.Document.DocumentConverter.ToReferenceXml(u.Document, x);
        x.WriteEndElement();
        x.WriteEndElement();
        return true;
      }

      /// <summary>
      /// Returns whether any field element was written, which UpdateItem uses to skip empty
      /// updates. Example: after only Priority = 3, the output is TaskItem with Task, Document and
      /// Priority, and the result is true. With no flags set, only the key is written and the
      /// result is false. omitAttribute only affects Status.
      /// </summary>
      public static bool ToXml(TaskItem u, XmlWriter x, String omitAttribute = null) {
        if (u == null) return true;
        if (u.isReference) return ToReferenceXml(u, x);
        bool hasAttributes = false;
        x.WriteStartElement("TaskItem");
        x.WriteStartElement("Task");
        BusinessLogic.Tasks.Task.TaskConverter.ToReferenceXml(u.Task, x);
        x.WriteEndElement();
        x.WriteStartElement("Document");
        BusinessLogic.Document.DocumentConverter.ToReferenceXml(u.Document, x);
        x.WriteEndElement();


        if (u.m_StatusComment_changed) {
          hasAttributes = true;
          x.WriteStartElement("StatusComment");
          x.WriteValue(u.StatusComment);
          x.WriteEndElement();
        }
        if (u.m_Priority_changed) {
          hasAttributes = true;
          x.WriteStartElement("Priority");
          x.WriteValue(u.Priority);
          x.WriteEndElement();
        }
        if (u.m_Deadline_changed) {
          hasAttributes = true;
          x.WriteStartElement("Deadline");
          x.WriteValue(Helper.DateTimeToStr(u.Deadline));
          x.WriteEndElement();
        }
        if (u.m_Deadlineset_changed) {
          hasAttributes = true;
          x.WriteStartElement("Deadlineset");
          // Encoded as the text 1 or 0.
          if (u.Deadlineset) {
            x.WriteValue("1");
          } else {
            x.WriteValue("0");
          }
          x.WriteEndElement();
        }
        // Status is sent if it was reassigned or if the TaskStatus object itself reports Changed.
        // Its converter writes a reference when that object isReference, and otherwise its ID and
        // its own changed fields.
        if (u.m_Status_changed || (u.Status != null && u.Status.Changed)) {
          if (omitAttribute != "Status") {
            hasAttributes = true;
            x.WriteStartElement("Status");
            BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.ToXml(u.Status, x);
            x.WriteEndElement();
          }
        }

        x.WriteEndElement();
        return hasAttributes;
      }

      /// <summary>
      /// Full and reference elements both hold the Task and Document inside a child node. Every field element must be present: a
      /// missing one throws a NullReferenceException and a bad number a FormatException.
      /// </summary>
      public static TaskItem FromXml(XmlNode x) {
        // A null node, as when a reply root has no children, yields null rather than an error.
        if (x == null) return null;
        if (x.Name.Equals("TaskItem"))
          return new TaskItem() {
            Task = BusinessLogic.Tasks.Task.TaskConverter.FromXml(x["Task"].FirstChild),
            Document = BusinessLogic.Document.DocumentConverter.FromXml(x["Document"].FirstChild),
            m_StatusComment = x["StatusComment"].InnerText,
            m_StatusComment_changed = false,

            m_Priority = Int32.Parse(x["Priority"].InnerText),
            m_Priority_changed = false,

            m_Deadline = Helper.ParseDateTime(x["Deadline"].InnerText),
            m_Deadline_changed = false,

            m_Deadlineset = Helper.ParseBool(x["Deadlineset"].InnerText),
            m_Deadlineset_changed = false,

            m_Status = BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.FromXml(x["Status"].FirstChild),
            m_Status_changed = false,

            isReference = false };
        // A reference element fills only the key. All field values stay at their defaults and the
        // flags stay false.
        if (x.Name.Equals("TaskItemReference"))
                    return new TaskItem() {
            Task = BusinessLogic.Tasks.Task.TaskConverter.FromXml(x["Task"].FirstChild),
            Document = BusinessLogic.Document.DocumentConverter.FromXml(x["Document"].FirstChild),isReference = true };
        throw new Exception("XML Error");
      }

      /// <summary>
      /// Refreshes an existing instance in place and returns it. A null target falls back to
      /// building a new one, and a null node returns null without touching the target.
      /// </summary>
      public static TaskItem FromXml(TaskItem u, XmlNode x) {
        if (x == null) return null;
        if (u == null) return FromXml(x);
        if (x.Name.Equals("TaskItem")) {
          // For a full element the existing Task, Document and Status objects are passed to their
          // converters to be updated rather than replaced, and every own flag is cleared.
          BusinessLogic.Tasks.Task.TaskConverter.FromXml(u.Task, x["Task"].FirstChild);
          BusinessLogic.Document.DocumentConverter.FromXml(u.Document, x["Document"].FirstChild);
          u.m_StatusComment = x["StatusComment"].InnerText;
          u.m_StatusComment_changed = false;
          u.m_Priority = Int32.Parse(x["Priority"].InnerText);
          u.m_Priority_changed = false;
          u.m_Deadline = Helper.ParseDateTime(x["Deadline"].InnerText);
          u.m_Deadline_changed = false;
          u.m_Deadlineset = Helper.ParseBool(x["Deadlineset"].InnerText);
          u.m_Deadlineset_changed = false;
          u.m_Status = BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.FromXml(u.m_Status, x["Status"].FirstChild);
          u.m_Status_changed = false;
          u.isReference = false;
          return u;
        }
        if (x.Name.Equals("TaskItemReference")) {
          // For a reference element the key objects are replaced with freshly parsed ones, and the
          // other fields keep their previous values.
          u.Task = BusinessLogic.Tasks.Task.TaskConverter.FromXml(x["Task"].FirstChild);
          u.Document = BusinessLogic.Document.DocumentConverter.FromXml(x["Document"].FirstChild);
          u.isReference = true;
          return u;
        } 
        // Unlike the one-argument overload, this exception's message is the node's inner text.
        throw new Exception(x.InnerText);
      }
    }

    #endregion

    #region Query

    /// <summary>
    /// Each Execute builds a Get request. The public TaskItem_Status flag is read while the request
    /// is built, so set it before calling Execute.
    /// </summary>
    public class TaskItemQuery {

      /// <summary>
      /// Looks up one item by its key. The reply's first child is parsed, so an empty reply root
      /// gives null, and a child with any other name throws.
      /// </summary>
      public TaskItem Execute(Task Task, Document Document) {
        TextWriter xmlBuilder = new StringWriter();
        XmlTextWriter xmlWriter = new XmlTextWriter(xmlBuilder);
        xmlWriter.WriteStartDocument();
        xmlWriter.WriteStartElement("Get");
        xmlWriter.WriteStartElement("TaskItemReference");
// Any follow-up marker goes inside TaskItemReference, ahead of the key elements.
WriteFollow(xmlWriter);
        xmlWriter.WriteStartElement("Task");
        BusinessLogic.Tasks.Task.TaskConverter.ToReferenceXml(Task, xmlWriter);
        xmlWriter.WriteEndElement();
        xmlWriter.WriteStartElement("Document");
        BusinessLogic.Document.DocumentConverter.ToReferenceXml(Document, xmlWriter);
        xmlWriter.WriteEndElement();
        xmlWriter.WriteEndElement();
        xmlWriter.WriteEndElement();
        VelneZa.MessageCompClient.MessageCompResponse rsp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, xmlBuilder.ToString());
        XmlDocument doc = new XmlDocument();
        doc.LoadXml(rsp.ReturnStr);

        return BusinessLogic.Tasks.TaskItem.TaskItemConverter.FromXml(doc.DocumentElement.FirstChild);
      }


      /// <summary>
      /// Requests all items with an empty TaskItem element. Each child of the reply root becomes
      /// one entry in reply order, and an empty root gives an empty list.
      /// </summary>
      public List<TaskItem> Execute() {
        TextWriter xmlBuilder = new StringWriter();
        XmlTextWriter xmlWriter = new XmlTextWriter(xmlBuilder);
        xmlWriter.WriteStartDocument();
        xmlWriter.WriteStartElement("Get");
        xmlWriter.WriteStartElement("TaskItem");
WriteFollow(xmlWriter);
        xmlWriter.WriteEndElement();
        xmlWriter.WriteEndElement();
        VelneZa.MessageCompClient.MessageCompResponse rsp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, xmlBuilder.ToString());
        XmlDocument doc = new XmlDocument();
        doc.LoadXml(rsp.ReturnStr);
        List<TaskItem> list = new List<TaskItem>();

        foreach (XmlNode node in doc.DocumentElement.ChildNodes) {
          list.Add(BusinessLogic.Tasks.TaskItem.TaskItemConverter.FromXml(node));
        }
        return list;
      }

      /// <summary>
      /// When true, WriteFollow adds an empty TaskItem_Status element to the request.
      /// </summary>
      public bool TaskItem_Status = false;

      public void WriteFollow(XmlTextWriter xmlWriter) {
        if(TaskItem_Status) {
          xmlWriter.WriteStartElement("TaskItem_Status");
          xmlWriter.WriteEndElement();
        }
      }
    }

    #endregion


  }
}
