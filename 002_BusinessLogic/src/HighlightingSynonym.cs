/*
 * Holds one highlighting synonym entry with a change flag per field, and moves it to and from a
 * message service as XML. Each property setter raises its field's flag. The nested converter
 * writes only flagged fields in ToXml, and FromXml clears every flag, so a change is sent once and
 * then dropped after the reply is loaded. CreateItem, UpdateItem and DeleteItem wrap the converter
 * output in a Create, Update or Delete element and send it through ExecuteProcess; create and
 * update then load the reply back into the same instance. The nested query builds Get requests,
 * either for one ID or for all entries.
 */
namespace BusinessLogic
{
    public class HighlightingSynonym
    {
        /// <summary>
        /// Each value field is paired with a flag that the setters raise and FromXml lowers. ToXml
        /// reads these flags directly to choose which elements to write, so a value loaded from the
        /// service and never reassigned is not sent again.
        /// </summary>
        protected HighlightingSynonymGroup m_Group; protected bool m_Group_changed;
        protected string m_Expression; protected bool m_Expression_changed;
        protected bool m_IsRegex; protected bool m_IsRegex_changed;
        protected bool m_IsPositive; protected bool m_IsPositive_changed;
        protected bool m_IsVisible; protected bool m_IsVisible_changed;
        protected int m_Priority; protected bool m_Priority_changed;
        protected bool m_CaseSensitive; protected bool m_CaseSensitive_changed;
        protected bool m_MarkWholeWord; protected bool m_MarkWholeWord_changed;

        /// <summary>
        /// In this class it is assigned only by FromXml and GetReference, so a new instance keeps 0
        /// until a reply is loaded into it.
        /// </summary>
        public int ID { get; protected set; }

        /// <summary>
        /// When true, ToXml writes only a HighlightingSynonymReference element holding the ID and
        /// ignores every other field and flag.
        /// </summary>
        public bool isReference { get; set; }

        public HighlightingSynonymGroup Group
        {
            get { return m_Group; }
            // The flag is raised on every assignment, even when the value is unchanged. Writing
            // Priority = 5 over an existing 5 still makes Changed true and puts Priority into the
            // next update.
            set { m_Group = value; m_Group_changed = true; }
        }

        /// <summary>
        /// Links a group without raising the flag when changed is false. The group's FromXml passes
        /// false here, so the back-link it sets on each loaded synonym is not sent back to the
        /// service.
        /// </summary>
        public void SetGroup(HighlightingSynonymGroup value, bool changed = true)
        {
            m_Group = value;
            m_Group_changed = changed;
        }

        public string Expression
        {
            get { return m_Expression; }
            set { m_Expression = value; m_Expression_changed = true; }
        }

        public bool IsRegex
        {
            get { return m_IsRegex; }
            set { m_IsRegex = value; m_IsRegex_changed = true; }
        }

        public bool IsPositive
        {
            get { return m_IsPositive; }
            set { m_IsPositive = value; m_IsPositive_changed = true; }
        }

        public bool IsVisible
        {
            get { return m_IsVisible; }
            set { m_IsVisible = value; m_IsVisible_changed = true; }
        }

        public int Priority
        {
            get { return m_Priority; }
            set { m_Priority = value; m_Priority_changed = true; }
        }

        public bool CaseSensitive
        {
            get { return m_CaseSensitive; }
            set { m_CaseSensitive = value; m_CaseSensitive_changed = true; }
        }

        public bool MarkWholeWord
        {
            get { return m_MarkWholeWord; }
            set { m_MarkWholeWord = value; m_MarkWholeWord_changed = true; }
        }

        public HighlightingSynonym()
        {
        }

        /// <summary>
        /// True when any of the eight flags is set. It reads only the Group flag, not
        /// Group.Changed, so an edit inside the linked group does not count here even though ToXml
        /// will still write that group.
        /// </summary>
        public virtual bool Changed
        {
            get
            {
                return m_Group_changed ||
                    m_Expression_changed ||
                    m_IsRegex_changed ||
                    m_IsPositive_changed ||
                    m_IsVisible_changed ||
                    m_Priority_changed ||
                    m_CaseSensitive_changed ||
                    m_MarkWholeWord_changed;
            }
        }

        /// <summary>
        /// Returns a new instance that carries only the ID, with isReference set. Serializing it
        /// yields a reference element rather than the full record.
        /// </summary>
        public virtual HighlightingSynonym GetReference()
        {
            return new HighlightingSynonym() { ID = this.ID, isReference = true };
        }

        /// <summary>
        /// Reports a change when the list's own Changed is true or when any item from GetItems is
        /// changed. It stops at the first hit.
        /// </summary>
        public static bool ListChanged(SList<HighlightingSynonym> list)
        {
            if (list.Changed())
                return true;
            foreach (var item in list.GetItems())
            {
                if (item.Changed)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Writes the flagged state under a Create element and sends it. It then loads the first
        /// child of the reply's document element back into item, which sets the ID and values from
        /// the reply and clears every flag.
        /// </summary>
        public static void CreateItem(HighlightingSynonym item)
        {
            System.IO.TextWriter stringWriter = new System.IO.StringWriter();
            System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");
            HighlightingSynonymConverter.ToXml(item, xmlWriter);
            xmlWriter.WriteEndElement();

            VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT,stringWriter.ToString());

            var xmlDocument = new System.Xml.XmlDocument();
            // With no resolver, LoadXml does not fetch external DTDs or entities that the reply
            // refers to.
            xmlDocument.XmlResolver = null;
            xmlDocument.LoadXml(response.ReturnStr);

            HighlightingSynonymConverter.FromXml(item, xmlDocument.DocumentElement.FirstChild);
        }

        /// <summary>
        /// Sends nothing when ToXml reports no flagged field. For example, an instance whose only
        /// raised flag is Priority sends an Update holding its ID and Priority; the reply then
        /// overwrites every field and clears the flags.
        /// </summary>
        public static void UpdateItem(HighlightingSynonym item)
        {
            System.IO.TextWriter stringWriter = new System.IO.StringWriter();
            System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");
            if (HighlightingSynonymConverter.ToXml(item, xmlWriter))
            {
                xmlWriter.WriteEndElement();

                VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT,stringWriter.ToString());
                var xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.XmlResolver = null;
                xmlDocument.LoadXml(response.ReturnStr);

                HighlightingSynonymConverter.FromXml(item, xmlDocument.DocumentElement.FirstChild);
            }
        }

        /// <summary>
        /// Sends only the ID, as a reference element. The reply is parsed, so malformed XML still
        /// throws, but nothing from it is copied back into item.
        /// </summary>
        public static void DeleteItem(HighlightingSynonym item)
        {
            System.IO.TextWriter stringWriter = new System.IO.StringWriter();
            System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");
            HighlightingSynonymConverter.ToReferenceXml(item, xmlWriter);
            xmlWriter.WriteEndElement();

            VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT,stringWriter.ToString());
            var xmlDocument = new System.Xml.XmlDocument();
            xmlDocument.XmlResolver = null;
            xmlDocument.LoadXml(response.ReturnStr);
        }

        public class HighlightingSynonymConverter
        {
            /// <summary>
            /// A null instance writes nothing and still returns true.
            /// </summary>
            public static bool ToReferenceXml(HighlightingSynonym u, System.Xml.XmlWriter x)
            {
                if (u == null)
                    return true;

                x.WriteStartElement("HighlightingSynonymReference");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                x.WriteEndElement();
                return true;
            }

            /// <summary>
            /// Returns whether any field other than ID was written; for a reference it delegates
            /// and returns true. omitAttribute names a field to skip. The group converter passes
            /// Group so that a synonym inside its group's list does not write that group again,
            /// which would call back into the group's own ToXml.
            /// </summary>
            public static bool ToXml(HighlightingSynonym u, System.Xml.XmlWriter x, string omitAttribute = null)
            {
                if (u == null)
                    return true;
                if (u.isReference)
                    return ToReferenceXml(u, x);

                // The ID element is always written but does not count, so an instance with no
                // raised flags yields an element holding only its ID and a false result.
                bool attributesFound = false;

                x.WriteStartElement("HighlightingSynonym");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();

                // The group is written when the link was reassigned or when the linked group
                // reports its own change. It is then handed to the group converter, whose flags
                // decide what goes inside.
                if (u.m_Group_changed || (u.Group != null && u.Group.Changed))
                {
                    if (omitAttribute != "Group")
                    {
                        attributesFound = true;
                        x.WriteStartElement("Group");
                        HighlightingSynonymGroup.HighlightingSynonymGroupConverter.ToXml(u.Group, x);
                        x.WriteEndElement();
                    }
                }

                if (u.m_Expression_changed)
                {
                    attributesFound = true;
                    x.WriteStartElement("Expression");
                    x.WriteValue(u.Expression);
                    x.WriteEndElement();
                }

                if (u.m_IsRegex_changed)
                {
                    attributesFound = true;
                    x.WriteStartElement("IsRegex");
                    // Booleans are sent as the strings 1 and 0.
                    if (u.IsRegex)
                        x.WriteValue("1");
                    else
                        x.WriteValue("0");
                    x.WriteEndElement();
                }

                if (u.m_IsPositive_changed)
                {
                    attributesFound = true;
                    x.WriteStartElement("IsPositive");
                    if (u.IsPositive)
                        x.WriteValue("1");
                    else
                        x.WriteValue("0");
                    x.WriteEndElement();
                }

                if (u.m_IsVisible_changed)
                {
                    attributesFound = true;
                    x.WriteStartElement("IsVisible");
                    if (u.IsVisible)
                        x.WriteValue("1");
                    else
                        x.WriteValue("0");
                    x.WriteEndElement();
                }

                if (u.m_Priority_changed)
                {
                    attributesFound = true;
                    x.WriteStartElement("Priority");
                    x.WriteValue(u.Priority);
                    x.WriteEndElement();
                }

                if (u.m_CaseSensitive_changed)
                {
                    attributesFound = true;
                    x.WriteStartElement("CaseSensitive");
                    if (u.CaseSensitive)
                        x.WriteValue("1");
                    else
                        x.WriteValue("0");
                    x.WriteEndElement();
                }

                if (u.m_MarkWholeWord_changed)
                {
                    attributesFound = true;
                    x.WriteStartElement("MarkWholeWord");
                    if (u.MarkWholeWord)
                        x.WriteValue("1");
                    else
                        x.WriteValue("0");
                    x.WriteEndElement();
                }

                x.WriteEndElement();

                return attributesFound;
            }

            /// <summary>
            /// Builds a fresh instance from a reply element. Every child read here must be present,
            /// because the XmlNode indexer yields null for a missing child and the next member
            /// access throws. An empty Group element hands null to the group converter, which
            /// returns null.
            /// </summary>
            public static HighlightingSynonym FromXml(System.Xml.XmlNode x)
            {
                if (x == null)
                    return null;

                if (x.Name.Equals("HighlightingSynonym"))
                    return new HighlightingSynonym()
                    {
                        ID = int.Parse(x["ID"].InnerText),
                        m_Group = HighlightingSynonymGroup.HighlightingSynonymGroupConverter.FromXml(x["Group"].FirstChild),
                        m_Group_changed = false,
                        m_Expression = x["Expression"].InnerText,
                        m_Expression_changed = false,
                        m_IsRegex = Helper.ParseBool(x["IsRegex"].InnerText),
                        m_IsRegex_changed = false,
                        m_IsPositive = Helper.ParseBool(x["IsPositive"].InnerText),
                        m_IsPositive_changed = false,
                        m_IsVisible = Helper.ParseBool(x["IsVisible"].InnerText),
                        m_IsVisible_changed = false,
                        m_Priority = int.Parse(x["Priority"].InnerText),
                        m_Priority_changed = false,
                        m_CaseSensitive = Helper.ParseBool(x["CaseSensitive"].InnerText),
                        m_CaseSensitive_changed = false,
                        m_MarkWholeWord = Helper.ParseBool(x["MarkWholeWord"].InnerText),
                        m_MarkWholeWord_changed = false,
                        isReference = false
                    };

                // A reference element carries only an ID; all other fields stay at their defaults.
                if (x.Name.Equals("HighlightingSynonymReference"))
                    return new HighlightingSynonym() { ID = int.Parse(x["ID"].InnerText), isReference = true };

                throw new System.Exception("XML Error");
            }

            /// <summary>
            /// Loads a reply into an existing instance so callers keep their object. A null
            /// instance falls back to building a new one; a null node returns null and leaves the
            /// instance untouched.
            /// </summary>
            public static HighlightingSynonym FromXml(HighlightingSynonym u, System.Xml.XmlNode x)
            {
                if (x == null)
                    return null;
                if (u == null)
                    return FromXml(x);

                if (x.Name.Equals("HighlightingSynonym"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    // Passes the current group object so the group converter updates it in place
                    // rather than replacing it.
                    u.m_Group = HighlightingSynonymGroup.HighlightingSynonymGroupConverter.FromXml(u.m_Group, x["Group"].FirstChild);
                    u.m_Group_changed = false;
                    u.m_Expression = x["Expression"].InnerText;
                    u.m_Expression_changed = false;
                    u.m_IsRegex = Helper.ParseBool(x["IsRegex"].InnerText);
                    u.m_IsRegex_changed = false;
                    u.m_IsPositive = Helper.ParseBool(x["IsPositive"].InnerText);
                    u.m_IsPositive_changed = false;
                    u.m_IsVisible = Helper.ParseBool(x["IsVisible"].InnerText);
                    u.m_IsVisible_changed = false;
                    u.m_Priority = int.Parse(x["Priority"].InnerText);
                    u.m_Priority_changed = false;
                    u.m_CaseSensitive = Helper.ParseBool(x["CaseSensitive"].InnerText);
                    u.m_CaseSensitive_changed = false;
                    u.m_MarkWholeWord = Helper.ParseBool(x["MarkWholeWord"].InnerText);
                    u.m_MarkWholeWord_changed = false;
                    u.isReference = false;
                    return u;
                }
                if (x.Name.Equals("HighlightingSynonymReference"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    // For a reference, only the ID and the reference mark change; the other fields
                    // and their flags keep their previous values.
                    u.isReference = true;
                    return u;
                }
                // Unlike the one-argument overload, this uses the node's text as the exception
                // message.
                throw new System.Exception(x.InnerText);
            }
        }

        /// <summary>
        /// Each public flag asks the service to follow one named relation. WriteFollow turns the
        /// flags that are set into marker elements inside the request.
        /// </summary>
        public class HighlightingSynonymQuery
        {
            public bool HighlightingSynonym_Group;
            public bool HighlightingSynonymGroup_Schema;
            public bool HighlightingSchema_SynonymGroups;
            public bool HighlightingSynonymGroup_Synonyms;
            public bool HighlightingSynonymGroup_Format;

            /// <summary>
            /// Requests one entry by ID, placing the follow markers inside the reference element
            /// before ID. The reply's first child is parsed with the one-argument FromXml, so an
            /// unknown element name throws, and a reply with no child returns null.
            /// </summary>
            public HighlightingSynonym Execute(int ID)
            {
                System.IO.TextWriter stringWriter = new System.IO.StringWriter();
                System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stringWriter);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("HighlightingSynonymReference");
                WriteFollow(xmlWriter);
                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();


                VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT,stringWriter.ToString());

                var xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.XmlResolver = null;
                xmlDocument.LoadXml(response.ReturnStr);

                return BusinessLogic.HighlightingSynonym.HighlightingSynonymConverter.FromXml(xmlDocument.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Requests every entry; the markers sit inside an otherwise empty HighlightingSynonym
            /// element.
            /// </summary>
            public System.Collections.Generic.List<HighlightingSynonym> Execute()
            {
                System.IO.TextWriter stringWriter = new System.IO.StringWriter();
                System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stringWriter);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("HighlightingSynonym");
                WriteFollow(xmlWriter);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();


                VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT,stringWriter.ToString());

                var xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.XmlResolver = null;
                xmlDocument.LoadXml(response.ReturnStr);

                System.Collections.Generic.List<HighlightingSynonym> list = new System.Collections.Generic.List<HighlightingSynonym>();

                // Each child node must be a HighlightingSynonym or HighlightingSynonymReference
                // element, or FromXml throws. A reply with no children yields an empty list.
                foreach (System.Xml.XmlNode node in xmlDocument.DocumentElement.ChildNodes)
                {
                    list.Add(BusinessLogic.HighlightingSynonym.HighlightingSynonymConverter.FromXml(node));
                }
                return list;
            }

            /// <summary>
            /// Writes one empty element per true flag, named after that flag, in the order of the
            /// checks below; with no flag set it writes nothing.
            /// </summary>
            public void WriteFollow(System.Xml.XmlTextWriter xmlWriter)
            {
                if (HighlightingSynonym_Group)
                {
                    xmlWriter.WriteStartElement("HighlightingSynonym_Group");
                    xmlWriter.WriteEndElement();
                }
                if (HighlightingSynonymGroup_Schema)
                {
                    xmlWriter.WriteStartElement("HighlightingSynonymGroup_Schema");
                    xmlWriter.WriteEndElement();
                }
                if (HighlightingSchema_SynonymGroups)
                {
                    xmlWriter.WriteStartElement("HighlightingSchema_SynonymGroups");
                    xmlWriter.WriteEndElement();
                }
                if (HighlightingSynonymGroup_Synonyms)
                {
                    xmlWriter.WriteStartElement("HighlightingSynonymGroup_Synonyms");
                    xmlWriter.WriteEndElement();
                }
                if (HighlightingSynonymGroup_Format)
                {
                    xmlWriter.WriteStartElement("HighlightingSynonymGroup_Format");
                    xmlWriter.WriteEndElement();
                }
            }
        }
    }
}
