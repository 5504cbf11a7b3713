/*
 * Links a Task to a TaskStatus. The link is identified solely by that pair and holds no fields of
 * its own. Because nothing can change, Changed is always false, and only Create and Delete exist.
 * Both send the pair through ExecuteProcess, and Create reads the reply back into the same
 * instance. The nested converter writes both ends as references and parses TaskStatusRel or
 * TaskStatusRelReference elements. The nested query fetches one link by its pair or lists all
 * links.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;

namespace BusinessLogic.Tasks {
  public class TaskStatusRel {

    /// <summary>
    /// Task and TaskStatus together form the key. They have no change flags and are written only as
    /// references.
    /// </summary>
    public Task Task { get; set; }

    public void SetTask(Task value, bool changed = true) {
      this.Task = value;
    }

    public TaskStatus TaskStatus { get; set; }

    public void SetTaskStatus(TaskStatus value, bool changed = true) {
      this.TaskStatus = value;
    }

    public bool isReference { get; set; }

    /// <summary>
    /// There are no tracked fields, so this is always false.
    /// </summary>
    public virtual bool Changed{
      get {
        return false;
      }
    }

    /// <summary>
    /// The copy shares the same Task and TaskStatus objects.
    /// </summary>
    public virtual TaskStatusRel GetReference() {
      return new TaskStatusRel() { Task = this.Task, TaskStatus = this.TaskStatus, isReference = true };
    }
    
    /// <summary>
    /// Since every item's Changed is false, the result is whatever the list's own Changed()
    /// returns.
    /// </summary>
    public static bool ListChanged(SList<TaskStatusRel> list) {
      if (list.Changed()) return true;
      foreach (TaskStatusRel item in list.GetItems()) {
        if (item.Changed) return true;
      }
      return false;
    }

    #region Crud Functions

    /// <summary>
    /// The request holds the pair as references, and ToXml's return value is not checked. The
    /// reply's first element is read back into the same instance.
    /// </summary>
    public static void CreateItem(TaskStatusRel item) {
      TextWriter xmlBuilder = new StringWriter();
      XmlTextWriter xmlWriter = new XmlTextWriter(xmlBuilder);
      xmlWriter.WriteStartDocument();
      xmlWriter.WriteStartElement("Create");

      TaskStatusRelConverter.ToXml(item, xmlWriter);

      xmlWriter.WriteEndElement();

      VelneZa.MessageCompClient.MessageCompResponse rsp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, xmlBuilder.ToString());
      XmlDocument doc = new XmlDocument();
      doc.LoadXml(rsp.ReturnStr);
      TaskStatusRel.TaskStatusRelConverter.FromXml(item, doc.DocumentElement.FirstChild);
    }

    /// <summary>
    /// Deletes by the pair only. LoadXml throws if the reply is not well-formed; otherwise the
    /// reply is ignored.
    /// </summary>
    public static void DeleteItem(TaskStatusRel item) {
      TextWriter xmlBuilder = new StringWriter();
      XmlTextWriter xmlWriter = new XmlTextWriter(xmlBuilder);
      xmlWriter.WriteStartDocument();
      xmlWriter.WriteStartElement("Delete");

      TaskStatusRelConverter.ToReferenceXml(item, xmlWriter);

      xmlWriter.WriteEndElement();
      VelneZa.MessageCompClient.MessageCompResponse rsp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, xmlBuilder.ToString());
      XmlDocument doc = new XmlDocument();
      doc.LoadXml(rsp.ReturnStr);
    }

    #endregion

    #region Converter

    public class TaskStatusRelConverter {
      /// <summary>
      /// A null link writes nothing and returns true.
      /// </summary>
      public static bool ToReferenceXml(TaskStatusRel u, XmlWriter x) {
        if (u == null) return true;
        x.WriteStartElement("TaskStatusRelReference");
        x.WriteStartElement("Task");
        BusinessLogic.Tasks.Task.TaskConverter.ToReferenceXml(u.Task, x);
        x.WriteEndElement();
        x.WriteStartElement("TaskStatus");
        BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.ToReferenceXml(u.TaskStatus, x);
        x.WriteEndElement();
        x.WriteEndElement();
        return true;
      }

      /// <summary>
      /// Writes the same two references as ToReferenceXml, but under a TaskStatusRel element.
      /// hasAttributes is never set, so a non-null, non-reference link returns false.
      /// </summary>
      public static bool ToXml(TaskStatusRel u, XmlWriter x, String omitAttribute = null) {
        if (u == null) return true;
        if (u.isReference) return ToReferenceXml(u, x);
        bool hasAttributes = false;
        x.WriteStartElement("TaskStatusRel");
        x.WriteStartElement("Task");
        BusinessLogic.Tasks.Task.TaskConverter.ToReferenceXml(u.Task, x);
        x.WriteEndElement();
        x.WriteStartElement("TaskStatus");
        BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.ToReferenceXml(u.TaskStatus, x);
        x.WriteEndElement();

        x.WriteEndElement();
        return hasAttributes;
      }

      /// <summary>
      /// Full and reference elements both hold the Task and TaskStatus inside a child node.
      /// </summary>
      public static TaskStatusRel FromXml(XmlNode x) {
        if (x == null) return null;
        // Both shapes parse the same two children; only isReference differs.
        if (x.Name.Equals("TaskStatusRel"))
          return new TaskStatusRel() {
            Task = BusinessLogic.Tasks.Task.TaskConverter.FromXml(x["Task"].FirstChild),
            TaskStatus = BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.FromXml(x["TaskStatus"].FirstChild),

            isReference = false };
        if (x.Name.Equals("TaskStatusRelReference"))
                    return new TaskStatusRel() {
            Task = BusinessLogic.Tasks.Task.TaskConverter.FromXml(x["Task"].FirstChild),
            TaskStatus = BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.FromXml(x["TaskStatus"].FirstChild),isReference = true };
        // Any other element name throws.
        throw new Exception("XML Error");
      }

      /// <summary>
      /// Refreshes an existing instance. A null target builds a new one, and a null node returns
      /// null without changing the target.
      /// </summary>
      public static TaskStatusRel FromXml(TaskStatusRel u, XmlNode x) {
        if (x == null) return null;
        if (u == null) return FromXml(x);
        if (x.Name.Equals("TaskStatusRel")) {
          // For a full element the existing Task and TaskStatus objects are handed to their
          // converters to update in place.
          BusinessLogic.Tasks.Task.TaskConverter.FromXml(u.Task, x["Task"].FirstChild);
          BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.FromXml(u.TaskStatus, x["TaskStatus"].FirstChild);
          u.isReference = false;
          return u;
        }
        if (x.Name.Equals("TaskStatusRelReference")) {
          // For a reference element both ends are replaced with newly parsed objects.
          u.Task = BusinessLogic.Tasks.Task.TaskConverter.FromXml(x["Task"].FirstChild);
          u.TaskStatus = BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.FromXml(x["TaskStatus"].FirstChild);
          u.isReference = true;
          return u;
        } 
        throw new Exception(x.InnerText);
      }
    }

    #endregion

    #region Query

    /// <summary>
    /// WriteFollow adds nothing, so requests carry only the pair or an empty TaskStatusRel element.
    /// </summary>
    public class TaskStatusRelQuery {

      /// <summary>
      /// Looks up one link by its pair. The reply's first child is parsed, and an empty reply root
      /// gives null.
      /// </summary>
      public TaskStatusRel Execute(Task Task, TaskStatus TaskStatus) {
        TextWriter xmlBuilder = new StringWriter();
        XmlTextWriter xmlWriter = new XmlTextWriter(xmlBuilder);
        xmlWriter.WriteStartDocument();
        xmlWriter.WriteStartElement("Get");
        xmlWriter.WriteStartElement("TaskStatusRelReference");
WriteFollow(xmlWriter);
        xmlWriter.WriteStartElement("Task");
        BusinessLogic.Tasks.Task.TaskConverter.ToReferenceXml(Task, xmlWriter);
        xmlWriter.WriteEndElement();
        xmlWriter.WriteStartElement("TaskStatus");
        BusinessLogic.Tasks.TaskStatus.TaskStatusConverter.ToReferenceXml(TaskStatus, xmlWriter);
        xmlWriter.WriteEndElement();
        xmlWriter.WriteEndElement();
        xmlWriter.WriteEndElement();
        VelneZa.MessageCompClient.MessageCompResponse rsp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, xmlBuilder.ToString());
        XmlDocument doc = new XmlDocument();
        doc.LoadXml(rsp.ReturnStr);

        return BusinessLogic.Tasks.TaskStatusRel.TaskStatusRelConverter.FromXml(doc.DocumentElement.FirstChild);
      }


      /// <summary>
      /// Lists every link; each child of the reply root becomes one entry, in reply order.
      /// </summary>
      public List<TaskStatusRel> Execute() {
        TextWriter xmlBuilder = new StringWriter();
        XmlTextWriter xmlWriter = new XmlTextWriter(xmlBuilder);
        xmlWriter.WriteStartDocument();
        xmlWriter.WriteStartElement("Get");
        xmlWriter.WriteStartElement("TaskStatusRel");
WriteFollow(xmlWriter);
        xmlWriter.WriteEndElement();
        xmlWriter.WriteEndElement();
        VelneZa.MessageCompClient.MessageCompResponse rsp = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, xmlBuilder.ToString());
        XmlDocument doc = new XmlDocument();
        doc.LoadXml(rsp.ReturnStr);
        List<TaskStatusRel> list = new List<TaskStatusRel>();

        foreach (XmlNode node in doc.DocumentElement.ChildNodes) {
          list.Add(BusinessLogic.Tasks.TaskStatusRel.TaskStatusRelConverter.FromXml(node));
        }
        return list;
      }

      public void WriteFollow(XmlTextWriter xmlWriter) {
      }
    }

    #endregion


  }
}
