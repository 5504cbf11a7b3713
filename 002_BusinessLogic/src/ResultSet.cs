/*
 * Holds a named result set with an ID and a changed flag on its name, and exchanges it with the
 * message component as XML. CreateItem and UpdateItem send the converter's output under a Create
 * or Update root and read the reply's first child back into the same object, which sets its ID and
 * clears the flag. DeleteItem sends only an ID reference. ResultSetConverter writes the name only
 * when it was set and parses either a full or a reference element, and ResultSetQuery asks for one
 * result set by ID or for all of them.
 */
using System;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using VelneZa;
using VelneZa.MessageCompClient;

namespace BusinessLogic
{
    public class ResultSet
    {
        /// <summary>
        /// m_Name is assigned directly when reading XML, so the flag beside it stays false.
        /// </summary>
        protected string m_Name;
        protected bool m_Name_changed; 

		/// <summary>
		/// There is no public setter, so the ID is 0 on a new object until a reply is read into it.
		/// </summary>
		public int ID { get; protected set; }

        public bool isReference { get; set; }

        public string Name
        { 
            get 
            {
                return m_Name;
            }
            // Assignment raises the flag every time; only the converter's FromXml clears it.
            set 	
            { 
                this.m_Name = value;
                m_Name_changed = true;
            } 
        }
        public ResultSet()
        {
        }

        /// <summary>
        /// Only the name is tracked, so this is true exactly when Name has been assigned since
        /// construction or the last read.
        /// </summary>
        public virtual bool Changed 
        { 
            get 
            {
return m_Name_changed;
            }
        }

        public virtual ResultSet GetReference()
        {
            return new ResultSet { ID = ID, isReference = true };
        }

        /// <summary>
        /// Returns true at the first sign of change, checking the list's own Changed() before any
        /// item.
        /// </summary>
        public static bool ListChanged(SList<ResultSet> list)
        {
            if (list.Changed())
                return true;
            foreach (ResultSet r in list.GetItems())
            {
                if (r.Changed)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// A new result set is sent with ID 0 and, if it was set, its Name; reading the reply into
        /// the item gives it the ID from the reply.
        /// </summary>
        public static void CreateItem(ResultSet item)
        {
            TextWriter tw = new StringWriter();

            XmlTextWriter xmlWriter = new XmlTextWriter(tw);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");

            ResultSetConverter.ToXml(item, xmlWriter, null);

            xmlWriter.WriteEndElement();

            MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());

            XmlDocument row = new XmlDocument();
            row.LoadXml(response.ReturnStr);

            ResultSetConverter.FromXml(item, row.DocumentElement.FirstChild);
        }

        public static void UpdateItem(ResultSet item)
        {
            TextWriter tw = new StringWriter();

            XmlTextWriter xmlWriter = new XmlTextWriter(tw);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");

            // Example: a loaded result set whose Name was never set makes ToXml write
            // <ResultSet><ID>n</ID></ResultSet> and return false, so no request is sent.
            if (ResultSetConverter.ToXml(item, xmlWriter, null))
            {

                xmlWriter.WriteEndElement();

                MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());

                XmlDocument row = new XmlDocument();
                row.LoadXml(response.ReturnStr);

                ResultSetConverter.FromXml(item, row.DocumentElement.FirstChild);
            }
        }

        public static void DeleteItem(ResultSet item)
        {
            TextWriter tw = new StringWriter();

            XmlTextWriter xmlWriter = new XmlTextWriter(tw);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");

            // The delete request carries only <ResultSetReference><ID>n</ID></ResultSetReference>;
            // the reply must still be well-formed XML for LoadXml.
            ResultSetConverter.ToReferenceXml(item, xmlWriter);

            xmlWriter.WriteEndElement();

            MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
            XmlDocument row = new XmlDocument();
            row.LoadXml(response.ReturnStr);

        }


        public class ResultSetConverter
        {
            public static bool ToReferenceXml(ResultSet u, XmlWriter x)
            {

                if (u == null)
                {
                    return true;
                }
                x.WriteStartElement("ResultSetReference");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();

                x.WriteEndElement();

                return true;
            }

            /// <summary>
            /// References and null return true without looking at the flag, so UpdateItem sends
            /// them whatever their state.
            /// </summary>
            public static bool ToXml(ResultSet u, XmlWriter x, string omitAttribute = null)
            {
                if (u == null)
                {
                    return true;
                }

                if (u.isReference)
                    return ToReferenceXml(u, x);

                bool anyChanged = false;

                x.WriteStartElement("ResultSet");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                if (u.m_Name_changed)
                {
                    anyChanged = true;
                    x.WriteStartElement("Name");
                    x.WriteValue(u.Name);
                    x.WriteEndElement();
                }




                x.WriteEndElement();
                return anyChanged;
            }

            /// <summary>
            /// Any element name other than the two forms throws. A full element that lacks Name
            /// fails when InnerText is read from the missing child.
            /// </summary>
            public static ResultSet FromXml(XmlNode x)
            {
                if (x == null)
                {
                    return null;
                }

                if (x.Name.Equals("ResultSet"))
                {


                    return new ResultSet
                    {
    					ID = int.Parse(x["ID"].InnerText),
						m_Name = x["Name"].InnerText,
						m_Name_changed = false,
						isReference = false


                    };
                }
                else
                if (x.Name.Equals("ResultSetReference"))
                {
                    // A reference leaves Name null and its flag false.
                    return new ResultSet { ID = int.Parse(x["ID"].InnerText), isReference = true };
                }

                throw new Exception("XML Error");
            }

            /// <summary>
            /// Keeps the same instance, so callers holding it see the loaded values; the reference
            /// branch changes only the ID and the reference mark.
            /// </summary>
            public static ResultSet FromXml(ResultSet u, XmlNode x)
            {
                if (x == null)
                {
                    return null;
                }

                if (u == null)
                {
                    return FromXml(x);
                }

                if (x.Name.Equals("ResultSet"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.m_Name = x["Name"].InnerText;
                    u.m_Name_changed = false;
                    u.isReference = false;
                    return u;
                }
                else
                if (x.Name.Equals("ResultSetReference"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }

                throw new Exception(x.InnerText);
            }
        }

        public class ResultSetQuery
        {
            /// <summary>
            /// Builds the request with a ResultSetReference element holding the ID, then parses the
            /// first child of the reply root; an empty root gives null.
            /// </summary>
            public ResultSet Execute(int ID)
            {
                TextWriter tw = new StringWriter();

                XmlTextWriter xmlWriter = new XmlTextWriter(tw);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");

                xmlWriter.WriteStartElement("ResultSetReference");

                WriteFollow(xmlWriter);

                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();


                xmlWriter.WriteEndElement();

                MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                XmlDocument row = new XmlDocument();
                row.LoadXml(response.ReturnStr);

                return ResultSetConverter.FromXml(row.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Asks for all result sets. Each reply child becomes one object, and any child with an
            /// unexpected name throws from FromXml.
            /// </summary>
            public List<ResultSet> Execute()
            {
                TextWriter tw = new StringWriter();

                XmlTextWriter xmlWriter = new XmlTextWriter(tw);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");

                xmlWriter.WriteStartElement("ResultSet");

                WriteFollow(xmlWriter);


                xmlWriter.WriteEndElement();


                xmlWriter.WriteEndElement();

                MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                XmlDocument row = new XmlDocument();
                row.LoadXml(response.ReturnStr);

                List<ResultSet> arr = new List<ResultSet>();

                foreach (XmlNode node in row.DocumentElement.ChildNodes)
                {
                    arr.Add(ResultSetConverter.FromXml(node));
                }

                return arr;

            }

            public void WriteFollow(XmlTextWriter xmlWriter)
	        {

	        }
        }

    }
}
