/*
 * Serialises SearchHistorySession objects to XML and back, and loads one by ID or all of them.
 * SearchHistorySessionConverter writes the ID plus only the fields whose flags are raised,
 * encoding the two booleans as "1" or "0", or a reference element with only the ID. It reads
 * either form, clearing the flags. SearchHistorySessionQuery wraps a Get request, sends it through
 * ExecuteProcess and converts the children of the reply root into sessions.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using VelneZa;

namespace BusinessLogic
{
    public partial class SearchHistorySession
    {
        /// <summary>
        /// As a nested type of SearchHistorySession it can set the protected ID and touch the
        /// backing fields and flags directly, bypassing the setters that would raise flags.
        /// </summary>
        public class SearchHistorySessionConverter
        {
            public static bool ToReferenceXml(SearchHistorySession u, XmlWriter x)
            {
                // Nothing is written for a null session, yet the result is true.
                if (u == null) return true;
                x.WriteStartElement("SearchHistorySessionReference");

                /* 0 Id */
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();

                x.WriteEndElement();
                return true;
            }

            public static bool ToXml(SearchHistorySession u, XmlWriter x, string omitAttribute=null)
            {
                if (u == null) return true;
                // Reference sessions bypass the flag checks and report true.
                if (u.isReference) return ToReferenceXml(u, x);

                bool somethingHasChanged = false;
                x.WriteStartElement("SearchHistorySession");

                /* 0 Id */
                x.WriteStartElement("ID");
                // Always present, even when every field below is skipped.
                x.WriteValue(u.ID);
                x.WriteEndElement();

                /* name */
                if(u.m_Name_changed == true) {
                    somethingHasChanged = true;
                    x.WriteStartElement("Name");
                    x.WriteValue(u.Name);
                    x.WriteEndElement();
                }

                /* istemporary */
                if(u.m_IsTemporary_changed == true) {
                    somethingHasChanged = true;
                    x.WriteStartElement("IsTemporary");
                    // Example: IsTemporary set to true writes <IsTemporary>1</IsTemporary>; false
                    // writes 0.
                    if(u.IsTemporary == true) {
                        x.WriteValue("1");
                    } else {
                        x.WriteValue("0");
                    }
                    x.WriteEndElement();
                }

                /* created */
                if(u.m_Created_changed == true) {
                    somethingHasChanged = true;
                    x.WriteStartElement("Created");
                    // Helper.DateTimeToStr here and Helper.ParseDateTime on reading must use the
                    // same format.
                    x.WriteValue(Helper.DateTimeToStr(u.Created));
                    x.WriteEndElement();
                }

                /* isactive */
                if(u.m_IsActive_changed == true) {
                    somethingHasChanged = true;
                    x.WriteStartElement("IsActive");
                    // IsActive false with its flag raised still emits <IsActive>0</IsActive>; the
                    // flag, not the value, decides whether the element appears.
                    if(u.IsActive == true) {
                        x.WriteValue("1");
                    } else {
                        x.WriteValue("0");
                    }
                    x.WriteEndElement();
                }

                x.WriteEndElement();
                // Example: Name and IsActive set gives ID, Name and IsActive children and true;
                // with no flags only ID is written and the result is false, which makes UpdateItem
                // send nothing.
                return somethingHasChanged;
            }

            public static SearchHistorySession FromXml(XmlNode x)
            {
                if (x == null) return null;

                // A full element requires ID, Name, IsTemporary, Created and IsActive children; a
                // missing one makes the indexer return null and InnerText throw a
                // NullReferenceException.
                if (x.Name.Equals("SearchHistorySession"))
                {
                    /* read normal item */
                    return new SearchHistorySession
                    {
                        ID = int.Parse(x["ID"].InnerText),
                        m_Name = x["Name"].InnerText,
                        m_Name_changed = false,
                        m_IsTemporary = Helper.ParseBool(x["IsTemporary"].InnerText),
                        m_IsTemporary_changed = false,
                        m_Created = Helper.ParseDateTime(x["Created"].InnerText),
                        m_Created_changed = false,
                        m_IsActive = Helper.ParseBool(x["IsActive"].InnerText),
                        m_IsActive_changed = false,
                        isReference = false
                    };
                }
                else if (x.Name.Equals("SearchHistorySessionReference"))
                {
                    /* read item as reference */
                    return new SearchHistorySession
                    {
                        ID = int.Parse(x["ID"].InnerText),
                        isReference = true
                    };
                }
                // Node names other than the two known forms are rejected.
                throw new Exception("XML Error");
            }

            public static SearchHistorySession FromXml(SearchHistorySession u, XmlNode x)
            {
                // Null node returns null without modifying u; a null u delegates to the
                // one-argument overload.
                if (x == null) return null;
                if (u == null) {
                    return FromXml(x);
                }

                if (x.Name.Equals("SearchHistorySession"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.m_Name = x["Name"].InnerText;
                    u.m_Name_changed = false;
                    u.m_IsTemporary = Helper.ParseBool(x["IsTemporary"].InnerText);
                    u.m_IsTemporary_changed = false;
                    u.m_Created = Helper.ParseDateTime(x["Created"].InnerText);
                    u.m_Created_changed = false;
                    u.m_IsActive = Helper.ParseBool(x["IsActive"].InnerText);
                    u.m_IsActive_changed = false;
                    u.isReference = false;

                    return u;
                }
                else if (x.Name.Equals("SearchHistorySessionReference"))
                {
                    // The reference form sets only ID and isReference; the existing field values
                    // and flags remain as they were.
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;

                    return u;
                }
                // Here the exception carries the node's inner text as its message.
                throw new Exception(x.InnerText);
            }
        }

        public class SearchHistorySessionQuery
        {
            /* constructor */
            public SearchHistorySessionQuery()
            {
     
            }

            /* public methods */
            public SearchHistorySession Execute(int ID)
            {
                // Builds
                // <Get><SearchHistorySessionReference><ID>n</ID></SearchHistorySessionReference></Get>
                // for a single lookup.
                System.IO.TextWriter r = new System.IO.StringWriter();
                var xmlWriter = new XmlTextWriter(r);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("SearchHistorySessionReference");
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

                // Only the reply root's first child is used; no children means a null FirstChild
                // and a null return.
                return SearchHistorySessionConverter.FromXml(xRet.DocumentElement.FirstChild);
            }

            public List<SearchHistorySession> Execute()
            {
                System.IO.TextWriter r = new System.IO.StringWriter();
                var xmlWriter = new XmlTextWriter(r);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("SearchHistorySession");
                WriteFollow(xmlWriter);
                
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT,r.ToString());

                /* and create new object from return xml */
                System.Xml.XmlDocument xRet = new System.Xml.XmlDocument();
                xRet.LoadXml(response.ReturnStr);

                List<SearchHistorySession> result = new List<SearchHistorySession>();

                // Each child of the reply root is converted in order; one unrecognised child
                // throws and no list is returned.
                foreach (XmlNode xml in xRet.DocumentElement.ChildNodes)
                {
                    result.Add(SearchHistorySessionConverter.FromXml(xml));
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
