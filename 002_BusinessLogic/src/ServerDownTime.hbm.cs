/*
 * Converts ServerDownTime to and from XML elements and fetches instances by ID or all at once.
 * ServerDownTimeConverter writes either a full element carrying the ID plus only the fields whose
 * change flag is raised, or a reference element with just the ID, and reads both forms back with
 * flags cleared. ServerDownTimeQuery builds a Get request, passes it to ExecuteProcess and turns
 * the children of the response root into objects through the converter.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using VelneZa;

namespace BusinessLogic
{
    public partial class ServerDownTime
    {
        /// <summary>
        /// Being nested in ServerDownTime, this class may read and write the protected backing
        /// fields, flags and ID setter directly.
        /// </summary>
        public class ServerDownTimeConverter
        {
            public static bool ToReferenceXml(ServerDownTime u, XmlWriter x)
            {
                // A null item writes nothing and still reports true.
                if (u == null) return true;
                x.WriteStartElement("ServerDownTimeReference");

                /* 0 Id */
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();

                x.WriteEndElement();
                return true;
            }

            public static bool ToXml(ServerDownTime u, XmlWriter x, string omitAttribute=null)
            {
                if (u == null) return true;
                // Reference items skip the change check and always return true from
                // ToReferenceXml.
                if (u.isReference) return ToReferenceXml(u, x);

                bool somethingHasChanged = false;
                x.WriteStartElement("ServerDownTime");

                /* 0 Id */
                x.WriteStartElement("ID");
                // The ID is written unconditionally so the receiver can identify the record even
                // when no field follows.
                x.WriteValue(u.ID);
                x.WriteEndElement();

                /* start */
                if(u.m_Start_changed == true) {
                    somethingHasChanged = true;
                    x.WriteStartElement("Start");
                    // Dates go out through Helper.DateTimeToStr and come back through
                    // Helper.ParseDateTime, so both must agree on the text format.
                    x.WriteValue(Helper.DateTimeToStr(u.Start));
                    x.WriteEndElement();
                }

                /* end */
                if(u.m_End_changed == true) {
                    somethingHasChanged = true;
                    x.WriteStartElement("End");
                    x.WriteValue(Helper.DateTimeToStr(u.End));
                    x.WriteEndElement();
                }

                /* information */
                if(u.m_Information_changed == true) {
                    somethingHasChanged = true;
                    x.WriteStartElement("Information");
                    x.WriteValue(u.Information);
                    x.WriteEndElement();
                }

                /* isupdate */
                if(u.m_IsUpdate_changed == true) {
                    somethingHasChanged = true;
                    x.WriteStartElement("IsUpdate");
                    // Booleans are sent as "1" or "0"; for example IsUpdate true with its flag
                    // raised yields <IsUpdate>1</IsUpdate>.
                    if(u.IsUpdate == true) {
                        x.WriteValue("1");
                    } else {
                        x.WriteValue("0");
                    }
                    x.WriteEndElement();
                }

                x.WriteEndElement();
                // Example: only Information set gives
                // <ServerDownTime><ID>n</ID><Information>…</Information></ServerDownTime> and
                // true; with nothing set the ID element is still written but the result is false.
                return somethingHasChanged;
            }

            public static ServerDownTime FromXml(XmlNode x)
            {
                if (x == null) return null;

                // The element name selects the form. A full element must contain ID, Start, End,
                // Information and IsUpdate children, because a missing one makes the indexer
                // return null and InnerText throw a NullReferenceException.
                if (x.Name.Equals("ServerDownTime"))
                {
                    /* read normal item */
                    return new ServerDownTime
                    {
                        ID = int.Parse(x["ID"].InnerText),
                        m_Start = Helper.ParseDateTime(x["Start"].InnerText),
                        m_Start_changed = false,
                        m_End = Helper.ParseDateTime(x["End"].InnerText),
                        m_End_changed = false,
                        m_Information = x["Information"].InnerText,
                        m_Information_changed = false,
                        m_IsUpdate = Helper.ParseBool(x["IsUpdate"].InnerText),
                        m_IsUpdate_changed = false,
                        isReference = false
                    };
                }
                else if (x.Name.Equals("ServerDownTimeReference"))
                {
                    /* read item as reference */
                    return new ServerDownTime
                    {
                        ID = int.Parse(x["ID"].InnerText),
                        isReference = true
                    };
                }
                // Any other node name ends here, including comment nodes among the response
                // children.
                throw new Exception("XML Error");
            }

            public static ServerDownTime FromXml(ServerDownTime u, XmlNode x)
            {
                // A null node returns null without touching u; a null u falls back to building a
                // new instance.
                if (x == null) return null;
                if (u == null) {
                    return FromXml(x);
                }

                if (x.Name.Equals("ServerDownTime"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.m_Start = Helper.ParseDateTime(x["Start"].InnerText);
                    u.m_Start_changed = false;
                    u.m_End = Helper.ParseDateTime(x["End"].InnerText);
                    u.m_End_changed = false;
                    u.m_Information = x["Information"].InnerText;
                    u.m_Information_changed = false;
                    u.m_IsUpdate = Helper.ParseBool(x["IsUpdate"].InnerText);
                    u.m_IsUpdate_changed = false;
                    u.isReference = false;

                    return u;
                }
                else if (x.Name.Equals("ServerDownTimeReference"))
                {
                    // The reference form updates only ID and isReference; the other fields and
                    // their flags keep their previous values.
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;

                    return u;
                }
                // Unlike the one-argument overload, the exception message is the node's inner
                // text.
                throw new Exception(x.InnerText);
            }
        }

        public class ServerDownTimeQuery
        {
            /* constructor */
            public ServerDownTimeQuery()
            {
     
            }

            /* public methods */
            public ServerDownTime Execute(int ID)
            {
                // Sends <Get><ServerDownTimeReference><ID>n</ID></ServerDownTimeReference></Get>;
                // int.Parse on the reply's ID throws FormatException if the text is not an
                // integer.
                System.IO.TextWriter r = new System.IO.StringWriter();
                var xmlWriter = new XmlTextWriter(r);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("ServerDownTimeReference");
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

                // Only the first child of the reply root is read; an empty root makes FirstChild
                // null, and FromXml then returns null.
                return ServerDownTimeConverter.FromXml(xRet.DocumentElement.FirstChild);
            }

            public List<ServerDownTime> Execute()
            {
                System.IO.TextWriter r = new System.IO.StringWriter();
                var xmlWriter = new XmlTextWriter(r);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("ServerDownTime");
                WriteFollow(xmlWriter);
                
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT,r.ToString());

                /* and create new object from return xml */
                System.Xml.XmlDocument xRet = new System.Xml.XmlDocument();
                xRet.LoadXml(response.ReturnStr);

                // One object per child of the reply root, in document order; an empty root yields
                // an empty list.
                List<ServerDownTime> result = new List<ServerDownTime>();

                foreach (XmlNode xml in xRet.DocumentElement.ChildNodes)
                {
                    result.Add(ServerDownTimeConverter.FromXml(xml));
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
