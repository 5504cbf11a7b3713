/*
 * Maps SearchHistoryItem objects to and from XML and retrieves them by ID or as a full set. The
 * converter emits the ID always, then Text, Condition and Created only when their flags are
 * raised, or a bare reference element for reference items. Reading accepts either form.
 * SearchHistoryItemQuery wraps a request in a Get element, runs it through ExecuteProcess and
 * converts the reply's children.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using VelneZa;

namespace BusinessLogic
{
    public partial class SearchHistoryItem
    {
        /// <summary>
        /// Nesting inside SearchHistoryItem gives this converter access to the protected fields,
        /// flags and the protected ID setter.
        /// </summary>
        public class SearchHistoryItemConverter
        {
            public static bool ToReferenceXml(SearchHistoryItem u, XmlWriter x)
            {
                // Null input produces no output and a true result.
                if (u == null) return true;
                x.WriteStartElement("SearchHistoryItemReference");

                /* 0 Id */
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();

                x.WriteEndElement();
                return true;
            }

            public static bool ToXml(SearchHistoryItem u, XmlWriter x, string omitAttribute=null)
            {
                if (u == null) return true;
                // For reference items the change flags are ignored and the result is always true.
                if (u.isReference) return ToReferenceXml(u, x);

                bool somethingHasChanged = false;
                x.WriteStartElement("SearchHistoryItem");

                /* 0 Id */
                x.WriteStartElement("ID");
                // Written before any field so that even an empty change set identifies the entry.
                x.WriteValue(u.ID);
                x.WriteEndElement();

                /* text */
                if(u.m_Text_changed == true) {
                    somethingHasChanged = true;
                    x.WriteStartElement("Text");
                    // XmlTextWriter escapes characters such as < and & in the string, so free
                    // search text stays well-formed.
                    x.WriteValue(u.Text);
                    x.WriteEndElement();
                }

                /* condition */
                if(u.m_Condition_changed == true) {
                    somethingHasChanged = true;
                    x.WriteStartElement("Condition");
                    x.WriteValue(u.Condition);
                    x.WriteEndElement();
                }

                /* created */
                if(u.m_Created_changed == true) {
                    somethingHasChanged = true;
                    x.WriteStartElement("Created");
                    // The date must round-trip through Helper.DateTimeToStr and
                    // Helper.ParseDateTime.
                    x.WriteValue(Helper.DateTimeToStr(u.Created));
                    x.WriteEndElement();
                }

                x.WriteEndElement();
                // Example: only Condition set yields
                // <SearchHistoryItem><ID>n</ID><Condition>…</Condition></SearchHistoryItem> and
                // true; no flags yields just the ID element and false.
                return somethingHasChanged;
            }

            public static SearchHistoryItem FromXml(XmlNode x)
            {
                if (x == null) return null;

                // A full element needs ID, Text, Condition and Created children; if one is absent
                // the indexer returns null and reading InnerText throws a NullReferenceException.
                if (x.Name.Equals("SearchHistoryItem"))
                {
                    /* read normal item */
                    return new SearchHistoryItem
                    {
                        ID = int.Parse(x["ID"].InnerText),
                        m_Text = x["Text"].InnerText,
                        m_Text_changed = false,
                        m_Condition = x["Condition"].InnerText,
                        m_Condition_changed = false,
                        m_Created = Helper.ParseDateTime(x["Created"].InnerText),
                        m_Created_changed = false,
                        isReference = false
                    };
                }
                else if (x.Name.Equals("SearchHistoryItemReference"))
                {
                    /* read item as reference */
                    return new SearchHistoryItem
                    {
                        ID = int.Parse(x["ID"].InnerText),
                        isReference = true
                    };
                }
                // Reached for any node whose name matches neither form.
                throw new Exception("XML Error");
            }

            public static SearchHistoryItem FromXml(SearchHistoryItem u, XmlNode x)
            {
                if (x == null) return null;
                // A null node gives null and leaves u unchanged; without a target instance a new
                // one is built.
                if (u == null) {
                    return FromXml(x);
                }

                if (x.Name.Equals("SearchHistoryItem"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.m_Text = x["Text"].InnerText;
                    u.m_Text_changed = false;
                    u.m_Condition = x["Condition"].InnerText;
                    u.m_Condition_changed = false;
                    u.m_Created = Helper.ParseDateTime(x["Created"].InnerText);
                    u.m_Created_changed = false;
                    u.isReference = false;

                    return u;
                }
                else if (x.Name.Equals("SearchHistoryItemReference"))
                {
                    // Only ID and isReference change; Text, Condition, Created and their flags
                    // keep whatever u held before.
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;

                    return u;
                }
                // The message here is the node's inner text rather than a fixed string.
                throw new Exception(x.InnerText);
            }
        }

        public class SearchHistoryItemQuery
        {
            /* constructor */
            public SearchHistoryItemQuery()
            {
     
            }

            /* public methods */
            public SearchHistoryItem Execute(int ID)
            {
                // Requests one entry with
                // <Get><SearchHistoryItemReference><ID>n</ID></SearchHistoryItemReference></Get>.
                System.IO.TextWriter r = new System.IO.StringWriter();
                var xmlWriter = new XmlTextWriter(r);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("SearchHistoryItemReference");
                WriteFollow(xmlWriter);
                
                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT,r.ToString());

                /* and create new object from return xml */
                System.Xml.XmlDocument xRet = new System.Xml.XmlDocument();
                xRet.LoadXml(response.ReturnStr);

                // The reply root's first child is converted; if the root has no children,
                // FirstChild is null and the result is null.
                return SearchHistoryItemConverter.FromXml(xRet.DocumentElement.FirstChild);
            }

            public List<SearchHistoryItem> Execute()
            {
                System.IO.TextWriter r = new System.IO.StringWriter();
                var xmlWriter = new XmlTextWriter(r);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("SearchHistoryItem");
                WriteFollow(xmlWriter);
                
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT,r.ToString());

                /* and create new object from return xml */
                System.Xml.XmlDocument xRet = new System.Xml.XmlDocument();
                xRet.LoadXml(response.ReturnStr);

                List<SearchHistoryItem> result = new List<SearchHistoryItem>();

                // Each child of the reply root becomes one entry in order; a child with an
                // unexpected name throws from FromXml and aborts the whole list.
                foreach (XmlNode xml in xRet.DocumentElement.ChildNodes)
                {
                    result.Add(SearchHistoryItemConverter.FromXml(xml));
                }

                return result;
            }

            /* internals */
            public void WriteFollow(XmlTextWriter xmlWriter)
            {
            }
        }
    }
}
