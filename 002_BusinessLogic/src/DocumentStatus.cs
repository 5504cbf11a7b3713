/*
 * Keeps a client-side document status record with per-field change tracking, and moves it to and
 * from a message service as XML. Setting Text, Color, Value or Icon raises a flag. ToXml writes
 * the ID plus only the flagged fields, and FromXml fills a record from a reply and clears every
 * flag. CreateItem, UpdateItem and DeleteItem wrap the record in a Create, Update or Delete
 * element, send the text through ExecuteProcess and parse the reply. DocumentStatusQuery builds
 * Get requests for one record by ID or for all records, and records marked isReference travel as a
 * bare ID element.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;
using VelneZa;

namespace BusinessLogic
{
    public class DocumentStatus
    {
    /// <summary>
    /// Each value field is paired with a flag that its property setter raises. The flags decide
    /// which elements ToXml sends, and FromXml clears them when it loads server data.
    /// </summary>
    protected string m_Text;
    protected bool m_Text_changed;
    protected int m_Color;
    protected bool m_Color_changed;
    protected int m_Value;
    protected bool m_Value_changed;
    protected byte[] m_Icon;
    protected bool m_Icon_changed;
        /// <summary>
        /// Settable only inside this class, its nested types and subclasses, so callers get an ID
        /// from a server reply or from a copied reference.
        /// </summary>
        public int ID
        {
            get;
            protected set;
        }
        /// <summary>
        /// When true, ToXml emits only a DocumentStatusReference element with the ID and ignores
        /// every other field.
        /// </summary>
        public bool isReference { get; set; }
        public string Text { get { return m_Text; } set { m_Text = value; m_Text_changed = true; } }
        public int Color { get { return m_Color; } set { m_Color = value; m_Color_changed = true; } }
        public int Value { get { return m_Value; } set { m_Value = value; m_Value_changed = true; } }
        public byte[] Icon { get { return m_Icon; } set { m_Icon = value; m_Icon_changed = true; } }

        /// <summary>
        /// True once any setter has run since construction or the last full FromXml load; assigning
        /// the value a field already holds still counts.
        /// </summary>
        public virtual Boolean Changed
        {
            get
            {
                return m_Text_changed || m_Color_changed || m_Value_changed || m_Icon_changed;
            }
        }

        /// <summary>
        /// The copy has the same ID, no flags raised and no values, so ToXml writes it as a
        /// reference element only.
        /// </summary>
        public virtual DocumentStatus GetReference()
        {
            return new DocumentStatus() { ID = this.ID, isReference = true };
        }

        /// <summary>
        /// True if the list's own Changed() reports a change or any item has a raised flag; an
        /// unchanged list with no items gives false.
        /// </summary>
        static public Boolean ListChanged(SList<DocumentStatus> list)
        {
            if (list.Changed())
            {
                return true;
            }

            foreach (DocumentStatus item in list.GetItems())
            {
                if (item.Changed)
                {
                    return true;
                }
            }

            return false;
        }

        static public void CreateItem(DocumentStatus item)
        {
            // The request is read only after the using block, because disposing the XML writer
            // flushes its buffered text into stringWriter.
            TextWriter stringWriter = new StringWriter();
            using (XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter))
            {
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Create");
                // Whatever fields are flagged go into the Create element; a new record with no
                // setter calls sends only its ID.
                DocumentStatusConverter.ToXml(item, xmlWriter);
                xmlWriter.WriteEndElement();
            }
            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
            XmlDocument xmlResultDoc = new XmlDocument();
            xmlResultDoc.LoadXml(response.ReturnStr);

            // The reply root's first child is loaded back into this same object, which gives it
            // the server's ID and values and clears its change flags.
            DocumentStatusConverter.FromXml(item, xmlResultDoc.DocumentElement.FirstChild);
        }

        static public void UpdateItem(DocumentStatus item)
        {
            TextWriter stringWriter = new StringWriter();
            using (XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter))
            {
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Update");
                // ToXml returns false when no field is flagged; then no request is sent and the
                // object stays as it is. Example: only Color set to 3 on ID 5 sends an Update
                // element holding a DocumentStatus with ID 5 and Color 3.
                if (DocumentStatusConverter.ToXml(item, xmlWriter))
                {
                    xmlWriter.WriteEndElement();
                    MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
                    XmlDocument xmlResultDoc = new XmlDocument();
                    xmlResultDoc.LoadXml(response.ReturnStr);

                    DocumentStatusConverter.FromXml(item, xmlResultDoc.DocumentElement.FirstChild);
                }
            }
        }

        static public void DeleteItem(DocumentStatus item)
        {
            TextWriter stringWriter = new StringWriter();
            using (XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter))
            {
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Delete");
                // Only the ID is sent, whatever fields have changed.
                DocumentStatusConverter.ToReferenceXml(item, xmlWriter);
                xmlWriter.WriteEndElement();
            }
            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
            XmlDocument xmlResultDoc = new XmlDocument();
            // The reply is parsed, so malformed reply text throws XmlException, but its contents
            // are not used and the item is left unchanged.
            xmlResultDoc.LoadXml(response.ReturnStr);
            return;
        }

        public class DocumentStatusConverter
        {
            /// <summary>
            /// A null record writes nothing and still reports true.
            /// </summary>
            static public Boolean ToReferenceXml(DocumentStatus u, XmlWriter x)
            {
                if (u == null)
                    return true;

                x.WriteStartElement("DocumentStatusReference");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                x.WriteEndElement();
                return true;
            }

            /// <summary>
            /// Returns whether any field element was written; the ID element alone does not count,
            /// but the DocumentStatus element is written either way.
            /// </summary>
            static public Boolean ToXml(DocumentStatus u, XmlWriter x, string omitAttribute = null)
            {
                if (u == null)
                    return true;

                if (u.isReference)
                    return ToReferenceXml(u, x);

                Boolean exported = false;
                x.WriteStartElement("DocumentStatus");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                if (u.m_Text_changed)
                {
                    exported = true;
                    x.WriteStartElement("Text");
                    x.WriteValue(u.Text);
                    x.WriteEndElement();
                }
                if (u.m_Color_changed)
                {
                    exported = true;
                    x.WriteStartElement("Color");
                    x.WriteValue(u.Color);
                    x.WriteEndElement();
                }
                if (u.m_Value_changed)
                {
                    exported = true;
                    x.WriteStartElement("Value");
                    x.WriteValue(u.Value);
                    x.WriteEndElement();
                }
                if (u.m_Icon_changed)
                {
                    exported = true;
                    x.WriteStartElement("Icon");
                    // A flagged null icon is sent as an empty Icon element.
                    if (u.Icon!= null)
                        x.WriteValue(Convert.ToBase64String( u.Icon));
                    x.WriteEndElement();
                }
                x.WriteEndElement();
                return exported;
            }

            /// <summary>
            /// Full elements must carry ID, Text, Color, Value and Icon children; if one is
            /// missing, indexing returns null and reading InnerText throws. ID, Color and Value go
            /// through int.Parse and Icon through base64 decoding, which throw FormatException on
            /// malformed text.
            /// </summary>
            static public DocumentStatus FromXml(XmlNode x)
            {
                if (x == null)
                    return null;

                if (x.Name.Equals("DocumentStatus"))
                    return new DocumentStatus()
                    {
                        ID = int.Parse(x["ID"].InnerText),
                        m_Text = x["Text"].InnerText,
                        m_Text_changed = false,
                        m_Color = int.Parse(x["Color"].InnerText),
                        m_Color_changed = false,
                        m_Value = int.Parse(x["Value"].InnerText),
                        m_Value_changed = false,
                        m_Icon = Convert.FromBase64String(x["Icon"].InnerText),
                        m_Icon_changed = false,
                        isReference = false
                    };
                if (x.Name.Equals("DocumentStatusReference"))
                    return new DocumentStatus()
                    {
                        ID = int.Parse(x["ID"].InnerText),
                        isReference = true
                    };

                // Any other element name is rejected.
                throw (new Exception(@"XML Error"));
            }

            /// <summary>
            /// Overwrites u in place, so holders of that object see the server values. A null u
            /// falls back to creating a new record, and a null node returns null without touching
            /// u.
            /// </summary>
            static public DocumentStatus FromXml(DocumentStatus u, XmlNode x)
            {
                if (x == null)
                    return null;

                if (u == null)
                    return FromXml(x);
                if (x.Name.Equals("DocumentStatus"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.m_Text = x["Text"].InnerText;
                    u.m_Text_changed = false;
                    u.m_Color = int.Parse(x["Color"].InnerText);
                    u.m_Color_changed = false;
                    u.m_Value = int.Parse(x["Value"].InnerText);
                    u.m_Value_changed = false;
                    u.m_Icon = Convert.FromBase64String(x["Icon"].InnerText);
                    u.m_Icon_changed = false;
                    u.isReference = false;
                    return u;
                }
                // A reference element changes only the ID and the flag, leaving other fields and
                // change flags as they were.
                if (x.Name.Equals("DocumentStatusReference"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                

                // The exception message is the unexpected node's inner text.
                throw (new Exception(x.InnerText));
            }
        }
        public class DocumentStatusQuery
        {
            /// <summary>
            /// Asks for one record by wrapping its ID in a DocumentStatusReference inside Get. The
            /// reply root's first child is converted, so a root with no children yields null.
            /// </summary>
            public DocumentStatus Execute(int ID)
            {
                TextWriter stringWriter = new StringWriter();
                using (XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter))
                {
                    xmlWriter.WriteStartDocument();
                    xmlWriter.WriteStartElement("Get");
                    xmlWriter.WriteStartElement("DocumentStatusReference");
                    WriteFollow(xmlWriter);
                    xmlWriter.WriteStartElement("ID");
                    xmlWriter.WriteValue(ID);
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteEndElement();
                }
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
                XmlDocument xmlResultDoc = new XmlDocument();
                xmlResultDoc.LoadXml(response.ReturnStr);

                return DocumentStatusConverter.FromXml(xmlResultDoc.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Asks for all records with a DocumentStatus element that holds no ID. Every child of
            /// the reply root is converted in order, so a child with any other name throws and no
            /// partial list is returned.
            /// </summary>
            public List<DocumentStatus> Execute()
            {
                TextWriter stringWriter = new StringWriter();
                using (XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter))
                {
                    xmlWriter.WriteStartDocument();
                    xmlWriter.WriteStartElement("Get");
                    xmlWriter.WriteStartElement("DocumentStatus");
                    WriteFollow(xmlWriter);
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteEndElement();
                }
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
                XmlDocument xmlResultDoc = new XmlDocument();
                xmlResultDoc.LoadXml(response.ReturnStr);

                List<DocumentStatus> result = new List<DocumentStatus>();
                foreach (XmlNode xmlNode in xmlResultDoc.DocumentElement.ChildNodes)
                {
                    result.Add(DocumentStatusConverter.FromXml(xmlNode));
                }
	            return result;
            }

            /// <summary>
            /// Called after the request's inner element is opened and before any ID child, so
            /// anything written here would land inside that element; the body writes nothing.
            /// </summary>
            public void WriteFollow(XmlTextWriter xmlWriter)
            {
            }
        }
    }
}
