/*
 * Pairs one Process with one Task and exchanges that pair with the message server as XML,
 * following the request, reply and converter pattern of Process. Create, update and delete each
 * write the relation with both ends as references, then parse the reply without storing anything
 * from it. The query reads every relation the server returns into a list.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;
using VelneZa;

namespace BusinessLogic.Tasks
{
    public class ProcessTaskRelation
    {
        /// <summary>
        /// Both ends have private setters and are filled only by the nested converter when reading
        /// XML. A relation built with the public constructor has both ends null.
        /// </summary>
        public Process Process { get; private set; }
        public Task Task { get; private set; }

        public ProcessTaskRelation() {}

        /// <summary>
        /// Create, update and delete send identical bodies apart from the name of the wrapping
        /// element.
        /// </summary>
        public static void CreateItem(ProcessTaskRelation item)
        {
            TextWriter stringWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");
            ProcessTaskRelationConverter.ToXml(item, xmlWriter);
            xmlWriter.WriteEndElement();

            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            // A reply that is not well-formed makes LoadXml throw, but nothing from the reply is
            // stored in item.
            doc.LoadXml(response.ReturnStr);
        }

        public static void UpdateItem(ProcessTaskRelation item)
        {
            TextWriter stringWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");
            ProcessTaskRelationConverter.ToXml(item, xmlWriter);
            xmlWriter.WriteEndElement();

            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());

            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.LoadXml(response.ReturnStr);
        }

        public static void DeleteItem(ProcessTaskRelation item)
        {
            TextWriter stringWriter = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");
            ProcessTaskRelationConverter.ToXml(item, xmlWriter);
            xmlWriter.WriteEndElement();
            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.LoadXml(response.ReturnStr);
        }

        public class ProcessTaskRelationConverter
        {
            /// <summary>
            /// A null relation writes nothing. Process and Task are written as references inside
            /// their field elements.
            /// </summary>
            public static void ToXml(ProcessTaskRelation u, XmlWriter x)
            {
                if (u == null)
                {
                    return;
                }
                x.WriteStartElement("ProcessTaskRelation");
                // A null Process makes ToReferenceXml write nothing, leaving an empty Process
                // element. Read back, FirstChild is null and ProcessConverter.FromXml returns
                // null, so the null survives the round trip.
                x.WriteStartElement("Process"); Process.ProcessConverter.ToReferenceXml(u.Process, x); x.WriteEndElement();
                x.WriteStartElement("Task"); Task.TaskConverter.ToReferenceXml(u.Task, x); x.WriteEndElement();
                x.WriteEndElement();
            }
						
            public static ProcessTaskRelation FromXml(XmlNode x)
            {
                if (x == null)
                {
                    return null;
                }
                if (x.Name.Equals("ProcessTaskRelation"))
                {
                    ProcessTaskRelation u = new ProcessTaskRelation();
                    // Each field element must hold its end as first child. A missing Process or
                    // Task element makes the indexer return null, and reading FirstChild then
                    // throws.
                    u.Process = Process.ProcessConverter.FromXml(x["Process"].FirstChild);
                    u.Task = Task.TaskConverter.FromXml(x["Task"].FirstChild);
                    return u;
                }
                else if (x.Name.Equals("ProcessTaskRelationReference"))
                {
                    // A reference node is read exactly like the full form.
                    return new ProcessTaskRelation { Process = Process.ProcessConverter.FromXml(x["Process"].FirstChild), Task = Task.TaskConverter.FromXml(x["Task"].FirstChild) };
                }
                throw new System.Exception("XML Error");
            }

            /// <summary>
            /// Fills an existing relation. x must not be null because its Name is read first, and a
            /// node with any other name leaves u unchanged without throwing.
            /// </summary>
            public static void FromXml(ProcessTaskRelation u, XmlNode x)
            {
                if (x.Name.Equals("ProcessTaskRelation"))
                {
                    u.Process = Process.ProcessConverter.FromXml(x["Process"].FirstChild);
                    u.Task = Task.TaskConverter.FromXml(x["Task"].FirstChild);
                }
                if (x.Name.Equals("ProcessTaskRelationReference"))
                {
                    u.Process = Process.ProcessConverter.FromXml(x["Process"].FirstChild);
                    u.Task = Task.TaskConverter.FromXml(x["Task"].FirstChild);
                }
            }
        }

        /// <summary>
        /// Requests every relation with a bare ProcessTaskRelation element and no filters.
        /// </summary>
        public class ProcessTaskRelationQuery
        {
            public List<ProcessTaskRelation> Execute()
            {
                TextWriter stringWriter = new StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("ProcessTaskRelation");
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();


                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
                List<ProcessTaskRelation> list = new List<ProcessTaskRelation>();

                // Each child of the reply root becomes one entry. An unrecognised element name
                // makes FromXml throw, so no list is returned at all.
                foreach (XmlNode node in doc.DocumentElement.ChildNodes)
                {
                    list.Add(ProcessTaskRelationConverter.FromXml(node));
                }

                return list;
            }
        }
    }
}
