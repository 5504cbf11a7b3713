/*
 * Keeps a mail template's subject, plain text and HTML text with a changed flag per field, and
 * exchanges it with the message component as XML requests. CreateItem and UpdateItem wrap the
 * converter's output in a Create or Update root, send it through SimpleInterface, and load the
 * reply's first child back into the same object. DeleteItem sends a Delete root holding only an ID
 * reference. MailTemplateConverter writes only the fields whose flag is set and clears every flag
 * when it reads, so an object fresh from a reply reports no changes until a setter runs.
 * MailTemplateQuery builds Get requests for one template by ID or for all of them.
 */
using System;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using VelneZa;
using VelneZa.MessageCompClient;

namespace BusinessLogic
{
    public class MailTemplate
    {
        /// <summary>
        /// The converter writes these backing fields directly, which bypasses the setters so that
        /// loading does not raise the changed flags.
        /// </summary>
        protected string m_Subject;
        protected bool m_Subject_changed; 
        protected string m_Plaintext;
        protected bool m_Plaintext_changed; 
        protected string m_HtmlText;
        protected bool m_HtmlText_changed; 

		/// <summary>
		/// The setter is protected, so outside code cannot assign an ID; it comes from the
		/// converter reading a reply, or stays 0 on a new object.
		/// </summary>
		public int ID { get; protected set; }

        /// <summary>
        /// When true, ToXml writes only the ID inside a MailTemplateReference element instead of
        /// the full element.
        /// </summary>
        public bool isReference { get; set; }

        public string Subject
        { 
            get 
            {
                return m_Subject;
            }
            // Any assignment marks the field changed, even one that stores the same value again,
            // so the next ToXml will send it.
            set 	
            { 
                this.m_Subject = value;
                m_Subject_changed = true;
            } 
        }

        public string Plaintext
        { 
            get 
            {
                return m_Plaintext;
            }
            set 	
            { 
                this.m_Plaintext = value;
                m_Plaintext_changed = true;
            } 
        }

        public string HtmlText
        { 
            get 
            {
                return m_HtmlText;
            }
            set 	
            { 
                this.m_HtmlText = value;
                m_HtmlText_changed = true;
            } 
        }
        public MailTemplate()
        {
        }

        /// <summary>
        /// True once any of the three setters has run since construction or the last FromXml; only
        /// FromXml clears the flags.
        /// </summary>
        public virtual bool Changed 
        { 
            get 
            {
return m_Subject_changed || m_Plaintext_changed || m_HtmlText_changed;
            }
        }

        /// <summary>
        /// Returns a separate object that carries only the ID, for sending a pointer to this
        /// template without its fields.
        /// </summary>
        public virtual MailTemplate GetReference()
        {
            return new MailTemplate { ID = ID, isReference = true };
        }

        /// <summary>
        /// Short-circuits: returns true as soon as the list's own Changed() is true or the first
        /// item from GetItems() reports Changed.
        /// </summary>
        public static bool ListChanged(SList<MailTemplate> list)
        {
            if (list.Changed())
                return true;
            foreach (MailTemplate r in list.GetItems())
            {
                if (r.Changed)
                    return true;
            }
            return false;
        }

        public static void CreateItem(MailTemplate item)
        {
            // The request is built as text in a StringWriter; tw.ToString() below yields the whole
            // document once the root element is closed.
            TextWriter tw = new StringWriter();

            XmlTextWriter xmlWriter = new XmlTextWriter(tw);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");

            // Writes a full MailTemplate element with the ID, which is 0 for a new object, and
            // every field set since creation.
            MailTemplateConverter.ToXml(item, xmlWriter, null);

            xmlWriter.WriteEndElement();

            // The call waits for the reply, and the reply text must be XML whose root holds the
            // result as its first child.
            MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());

            XmlDocument row = new XmlDocument();
            row.LoadXml(response.ReturnStr);

            // Reading the reply into the same object is how a created template receives its ID,
            // and it resets all three changed flags.
            MailTemplateConverter.FromXml(item, row.DocumentElement.FirstChild);
        }

        public static void UpdateItem(MailTemplate item)
        {
            TextWriter tw = new StringWriter();

            XmlTextWriter xmlWriter = new XmlTextWriter(tw);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");

            // ToXml returns false when no field flag is set; then nothing is sent and the item is
            // left as it is. A reference or null item makes ToXml return true, so the request
            // still goes out.
            if (MailTemplateConverter.ToXml(item, xmlWriter, null))
            {

                xmlWriter.WriteEndElement();

                MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());

                XmlDocument row = new XmlDocument();
                row.LoadXml(response.ReturnStr);

                MailTemplateConverter.FromXml(item, row.DocumentElement.FirstChild);
            }
        }

        public static void DeleteItem(MailTemplate item)
        {
            TextWriter tw = new StringWriter();

            XmlTextWriter xmlWriter = new XmlTextWriter(tw);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");

            // Only the ID is sent for a delete, whatever fields or flags the item carries; the
            // reply is still loaded as XML, so it must be well-formed.
            MailTemplateConverter.ToReferenceXml(item, xmlWriter);

            xmlWriter.WriteEndElement();

            MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
            XmlDocument row = new XmlDocument();
            row.LoadXml(response.ReturnStr);

        }


        public class MailTemplateConverter
        {
            public static bool ToReferenceXml(MailTemplate u, XmlWriter x)
            {

                // A null template writes nothing and still returns true.
                if (u == null)
                {
                    return true;
                }
                x.WriteStartElement("MailTemplateReference");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();

                x.WriteEndElement();

                return true;
            }

            /// <summary>
            /// Example: a loaded template with ID 5 whose Subject was then set writes
            /// &lt;MailTemplate&gt;&lt;ID&gt;5&lt;/ID&gt;&lt;Subject&gt;…&lt;/Subject&gt;&lt;/MailTemplate&gt;
            /// and returns true; with no setter called it writes only the ID and returns false.
            /// </summary>
            public static bool ToXml(MailTemplate u, XmlWriter x, string omitAttribute = null)
            {
                if (u == null)
                {
                    return true;
                }

                if (u.isReference)
                    return ToReferenceXml(u, x);

                bool anyChanged = false;

                x.WriteStartElement("MailTemplate");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                if (u.m_Subject_changed)
                {
                    anyChanged = true;
                    x.WriteStartElement("Subject");
                    x.WriteValue(u.Subject);
                    x.WriteEndElement();
                }

                if (u.m_Plaintext_changed)
                {
                    anyChanged = true;
                    x.WriteStartElement("Plaintext");
                    x.WriteValue(u.Plaintext);
                    x.WriteEndElement();
                }

                if (u.m_HtmlText_changed)
                {
                    anyChanged = true;
                    x.WriteStartElement("HtmlText");
                    x.WriteValue(u.HtmlText);
                    x.WriteEndElement();
                }




                x.WriteEndElement();
                return anyChanged;
            }

            /// <summary>
            /// Builds a new object from either element form, and any other element name throws. A
            /// full element needs all four child elements, because the XmlNode indexer returns null
            /// for a missing child and InnerText is then read from null; a non-numeric ID makes
            /// int.Parse throw.
            /// </summary>
            public static MailTemplate FromXml(XmlNode x)
            {
                if (x == null)
                {
                    return null;
                }

                if (x.Name.Equals("MailTemplate"))
                {


                    return new MailTemplate
                    {
    					ID = int.Parse(x["ID"].InnerText),
						m_Subject = x["Subject"].InnerText,
						m_Subject_changed = false,
						m_Plaintext = x["Plaintext"].InnerText,
						m_Plaintext_changed = false,
						m_HtmlText = x["HtmlText"].InnerText,
						m_HtmlText_changed = false,
						isReference = false


                    };
                }
                else
                if (x.Name.Equals("MailTemplateReference"))
                {
                    // A reference carries only its ID; the text fields stay null and the flags
                    // false.
                    return new MailTemplate { ID = int.Parse(x["ID"].InnerText), isReference = true };
                }

                throw new Exception("XML Error");
            }

            /// <summary>
            /// Overwrites an existing object in place and returns it. A null target falls back to
            /// creating a new object, and a null node returns null without touching u.
            /// </summary>
            public static MailTemplate FromXml(MailTemplate u, XmlNode x)
            {
                if (x == null)
                {
                    return null;
                }

                if (u == null)
                {
                    return FromXml(x);
                }

                if (x.Name.Equals("MailTemplate"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.m_Subject = x["Subject"].InnerText;
                    u.m_Subject_changed = false;
                    u.m_Plaintext = x["Plaintext"].InnerText;
                    u.m_Plaintext_changed = false;
                    u.m_HtmlText = x["HtmlText"].InnerText;
                    u.m_HtmlText_changed = false;
                    u.isReference = false;
                    return u;
                }
                else
                if (x.Name.Equals("MailTemplateReference"))
                {
                    // Only ID and the reference mark change here; the text fields and their flags
                    // keep their earlier values.
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }

                // Unlike the one-argument overload, this exception's message is the node's text.
                throw new Exception(x.InnerText);
            }
        }

        public class MailTemplateQuery
        {
            /// <summary>
            /// Sends
            /// &lt;Get&gt;&lt;MailTemplateReference&gt;&lt;ID&gt;n&lt;/ID&gt;&lt;/MailTemplateReference&gt;&lt;/Get&gt;
            /// and returns null when the reply root has no child, since FromXml(null) returns null.
            /// </summary>
            public MailTemplate Execute(int ID)
            {
                TextWriter tw = new StringWriter();

                XmlTextWriter xmlWriter = new XmlTextWriter(tw);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");

                xmlWriter.WriteStartElement("MailTemplateReference");

                WriteFollow(xmlWriter);

                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();


                xmlWriter.WriteEndElement();

                MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                XmlDocument row = new XmlDocument();
                row.LoadXml(response.ReturnStr);

                return MailTemplateConverter.FromXml(row.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Asks for all templates with an empty MailTemplate element and turns each child of
            /// the reply root into a template; a reply root with no children gives an empty list.
            /// </summary>
            public List<MailTemplate> Execute()
            {
                TextWriter tw = new StringWriter();

                XmlTextWriter xmlWriter = new XmlTextWriter(tw);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");

                xmlWriter.WriteStartElement("MailTemplate");

                WriteFollow(xmlWriter);


                xmlWriter.WriteEndElement();


                xmlWriter.WriteEndElement();

                MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                XmlDocument row = new XmlDocument();
                row.LoadXml(response.ReturnStr);

                List<MailTemplate> arr = new List<MailTemplate>();

                foreach (XmlNode node in row.DocumentElement.ChildNodes)
                {
                    arr.Add(MailTemplateConverter.FromXml(node));
                }

                return arr;

            }

            public void WriteFollow(XmlTextWriter xmlWriter)
            {

            }
        }

    }
}
