/*
 * Holds a synonym group with its linked schema and format and its list of synonyms, using the same
 * change-flag scheme and service exchanges as a single synonym. Its Changed also counts the
 * synonym list, so editing one synonym marks the whole group as changed. The converter writes the
 * list as removed references, changed current items and added items, and writes each synonym
 * without its group. On loading, it rebuilds the list from the reply and points every synonym back
 * at this group without raising that synonym's flag.
 */
namespace BusinessLogic
{
    public class HighlightingSynonymGroup
    {
        /// <summary>
        /// Value fields with their change flags. Synonyms has no flag here, because its changes are
        /// tracked by the list and its items.
        /// </summary>
        protected string m_Name; protected bool m_Name_changed;
        protected HighlightingSchema m_Schema; protected bool m_Schema_changed;
        protected HighlightingFormat m_Format; protected bool m_Format_changed;

        /// <summary>
        /// In this class it is assigned only by FromXml and GetReference.
        /// </summary>
        public int ID { get; protected set; }

        public bool isReference { get; set; }

        public string Name
        {
            get { return m_Name; }
            set { m_Name = value; m_Name_changed = true; }
        }

        public HighlightingSchema Schema
        {
            get { return m_Schema; }
            set { m_Schema = value; m_Schema_changed = true; }
        }

        public void SetSchema(HighlightingSchema value, bool changed = true)
        {
            m_Schema = value;
            m_Schema_changed = changed;
        }

        /// <summary>
        /// Replaced by a new list whenever a loaded reply contains a Synonyms element; a list a
        /// caller already holds then no longer belongs to this group.
        /// </summary>
        public SList<HighlightingSynonym> Synonyms { get; protected set; }

        public HighlightingFormat Format
        {
            get { return m_Format; }
            set { m_Format = value; m_Format_changed = true; }
        }

        /// <summary>
        /// With changed false, the format is linked without marking the group for update.
        /// </summary>
        public void SetFormat(HighlightingFormat value, bool changed = true)
        {
            m_Format = value;
            m_Format_changed = changed;
        }

        public HighlightingSynonymGroup()
        {
            // Starts with an empty list, so Changed and ToXml can read Synonyms without a null
            // check.
            Synonyms = new SList<HighlightingSynonym>();
        }

        /// <summary>
        /// Combines three flags with the list check, so a list-level change or any changed synonym
        /// makes the group changed. Edits inside the Schema or Format objects do not count here,
        /// though ToXml still writes them.
        /// </summary>
        public virtual bool Changed
        {
            get
            {
                return m_Name_changed ||
                    m_Schema_changed ||
                    HighlightingSynonym.ListChanged(Synonyms) ||
                    m_Format_changed;
            }
        }

        /// <summary>
        /// Returns a new instance that carries only the ID with isReference set. Its list is empty,
        /// and it serializes as a reference element.
        /// </summary>
        public virtual HighlightingSynonymGroup GetReference()
        {
            return new HighlightingSynonymGroup() { ID = this.ID, isReference = true };
        }

        /// <summary>
        /// True when the list's own Changed is true or any item from GetItems is changed; it stops
        /// at the first hit.
        /// </summary>
        public static bool ListChanged(SList<HighlightingSynonymGroup> list)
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
        /// Sends the flagged state, including the synonym list sections, under Create. It then
        /// loads the reply's first child back into item, which rebuilds its synonym list and clears
        /// the flags.
        /// </summary>
        public static void CreateItem(HighlightingSynonymGroup item)
        {
            System.IO.TextWriter stringWriter = new System.IO.StringWriter();
            System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");
            HighlightingSynonymGroupConverter.ToXml(item, xmlWriter);
            xmlWriter.WriteEndElement();

            VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT,stringWriter.ToString());

            var xmlDocument = new System.Xml.XmlDocument();
            xmlDocument.XmlResolver = null;
            xmlDocument.LoadXml(response.ReturnStr);

            HighlightingSynonymGroupConverter.FromXml(item, xmlDocument.DocumentElement.FirstChild);
        }

        public static void UpdateItem(HighlightingSynonymGroup item)
        {
            System.IO.TextWriter stringWriter = new System.IO.StringWriter();
            System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");
            // A group whose only edit is inside one synonym still qualifies, because that synonym
            // is written under Items and sets the result. The closing Update tag and the request
            // happen only inside this branch.
            if (HighlightingSynonymGroupConverter.ToXml(item, xmlWriter))
            {
                xmlWriter.WriteEndElement();

                VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT,stringWriter.ToString());
                var xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.XmlResolver = null;
                xmlDocument.LoadXml(response.ReturnStr);

                HighlightingSynonymGroupConverter.FromXml(item, xmlDocument.DocumentElement.FirstChild);
            }
        }

        /// <summary>
        /// Sends only the ID as a reference element. The reply is parsed but not copied into item.
        /// </summary>
        public static void DeleteItem(HighlightingSynonymGroup item)
        {
            System.IO.TextWriter stringWriter = new System.IO.StringWriter();
            System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");
            HighlightingSynonymGroupConverter.ToReferenceXml(item, xmlWriter);
            xmlWriter.WriteEndElement();

            VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT,stringWriter.ToString());
            var xmlDocument = new System.Xml.XmlDocument();
            xmlDocument.XmlResolver = null;
            xmlDocument.LoadXml(response.ReturnStr);
        }

        public class HighlightingSynonymGroupConverter
        {
            public static bool ToReferenceXml(HighlightingSynonymGroup u, System.Xml.XmlWriter x)
            {
                if (u == null)
                    return true;

                x.WriteStartElement("HighlightingSynonymGroupReference");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                x.WriteEndElement();
                return true;
            }

            /// <summary>
            /// Returns whether anything beyond ID was written: a flagged field, a changed schema or
            /// format, or any synonym in the removed, changed or added sections. A null group
            /// writes nothing and returns true.
            /// </summary>
            public static bool ToXml(HighlightingSynonymGroup u, System.Xml.XmlWriter x, string omitAttribute = null)
            {
                if (u == null)
                    return true;
                if (u.isReference)
                    return ToReferenceXml(u, x);

                bool attributesFound = false;

                x.WriteStartElement("HighlightingSynonymGroup");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();

                if (u.m_Name_changed)
                {
                    attributesFound = true;
                    x.WriteStartElement("Name");
                    x.WriteValue(u.Name);
                    x.WriteEndElement();
                }

                // The schema is written when its link was reassigned or when the schema reports
                // its own change, unless the caller asked to omit Schema.
                if (u.m_Schema_changed || (u.Schema != null && u.Schema.Changed))
                {
                    if (omitAttribute != "Schema")
                    {
                        attributesFound = true;
                        x.WriteStartElement("Schema");
                        HighlightingSchema.HighlightingSchemaConverter.ToXml(u.Schema, x);
                        x.WriteEndElement();
                    }
                }

                // The Synonyms element is always written; it stays empty when the list has no
                // removed, current or added items.
                x.WriteStartElement("Synonyms");
                // Removed synonyms go out as ID-only references, and each one counts as a change.
                var toBeRemovedItems = u.Synonyms.GetRemovedItems();
                if (toBeRemovedItems.Count > 0)
                {
                    x.WriteStartElement("Removed");
                    foreach (var item in toBeRemovedItems)
                    {
                        attributesFound = true;
                        HighlightingSynonym.HighlightingSynonymConverter.ToReferenceXml(item, x);
                    }
                    x.WriteEndElement();
                }
                var changedItems = u.Synonyms.GetItems();
                if (changedItems.Count > 0)
                {
                    x.WriteStartElement("Items");
                    foreach (var item in changedItems)
                    {
                        // Unchanged synonyms are skipped, but the Items element is still written
                        // whenever GetItems is non-empty. For example, two items with one edited
                        // gives an Items element holding one synonym.
                        if (item.Changed)
                        {
                            attributesFound = true;
                            // Omitting Group keeps the synonym from writing this group back inside
                            // its own list.
                            HighlightingSynonym.HighlightingSynonymConverter.ToXml(item, x, "Group");
                        }
                    }
                    x.WriteEndElement();
                }
                var toBeAddedItems = u.Synonyms.GetAddedItems();
                if (toBeAddedItems.Count > 0)
                {
                    x.WriteStartElement("Added");
                    foreach (var item in toBeAddedItems)
                    {
                        attributesFound = true;
                        // Added synonyms are written whole, according to their own flags, and each
                        // one counts as a change even with no flag raised.
                        HighlightingSynonym.HighlightingSynonymConverter.ToXml(item, x, "Group");
                    }
                    x.WriteEndElement();
                }
                x.WriteEndElement();

                // Same rule as Schema: the format is written when the link was reassigned or when
                // the format reports a change, unless the caller asked to omit Format.
                if (u.m_Format_changed || (u.Format != null && u.Format.Changed))
                {
                    if (omitAttribute != "Format")
                    {
                        attributesFound = true;
                        x.WriteStartElement("Format");
                        HighlightingFormat.HighlightingFormatConverter.ToXml(u.Format, x);
                        x.WriteEndElement();
                    }
                }

                x.WriteEndElement();

                return attributesFound;
            }

            /// <summary>
            /// Builds a fresh group from a reply element. ID, Name, Schema and Format must be
            /// present or a null access throws, while Synonyms is optional. Without Synonyms, the
            /// new group keeps the empty list from its constructor.
            /// </summary>
            public static HighlightingSynonymGroup FromXml(System.Xml.XmlNode x)
            {
                if (x == null)
                    return null;

                if (x.Name.Equals("HighlightingSynonymGroup"))
                {
                    HighlightingSynonymGroup t = new HighlightingSynonymGroup();
                    t.ID = int.Parse(x["ID"].InnerText);
                    t.m_Name = x["Name"].InnerText;
                    t.m_Name_changed = false;
                    // An empty Schema element gives a null first child, which the schema converter
                    // turns into null.
                    t.m_Schema = HighlightingSchema.HighlightingSchemaConverter.FromXml(x["Schema"].FirstChild);
                    t.m_Schema_changed = false;
                    if (x["Synonyms"] != null)
                    {
                        System.Collections.Generic.List<HighlightingSynonym> sl = new System.Collections.Generic.List<HighlightingSynonym>();
                        foreach (System.Xml.XmlNode n in x["Synonyms"].ChildNodes)
                        {
                            var item = HighlightingSynonym.HighlightingSynonymConverter.FromXml(n);
                            // Sets the back-link with changed false, so a freshly loaded synonym
                            // does not report a change.
                            item.SetGroup(t, false);
                            sl.Add(item);
                        }
                        // The list is built only after every synonym is parsed, so a failing child
                        // throws before t has a list from this reply.
                        t.Synonyms = new SList<HighlightingSynonym>(sl);
                    }
                    t.m_Format = HighlightingFormat.HighlightingFormatConverter.FromXml(x["Format"].FirstChild);
                    t.m_Format_changed = false;
                    t.isReference = false;
                    return t;
                }
                // A reference element carries only an ID; the synonym list stays empty.
                if (x.Name.Equals("HighlightingSynonymGroupReference"))
                    return new HighlightingSynonymGroup() { ID = int.Parse(x["ID"].InnerText), isReference = true };

                throw new System.Exception("XML Error");
            }

            /// <summary>
            /// Updates the group in place, and the schema and format objects as well. Synonyms are
            /// not merged: each one is a new instance, so synonym objects from the old list are
            /// neither updated nor kept. A null node returns null and leaves u untouched.
            /// </summary>
            public static HighlightingSynonymGroup FromXml(HighlightingSynonymGroup u, System.Xml.XmlNode x)
            {
                if (x == null)
                    return null;
                if (u == null)
                    return FromXml(x);

                if (x.Name.Equals("HighlightingSynonymGroup"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.m_Name = x["Name"].InnerText;
                    u.m_Name_changed = false;
                    u.m_Schema = HighlightingSchema.HighlightingSchemaConverter.FromXml(u.m_Schema, x["Schema"].FirstChild);
                    u.m_Schema_changed = false;
                    // When the reply has no Synonyms element, the current list and its pending
                    // changes are kept.
                    if (x["Synonyms"] != null)
                    {
                        System.Collections.Generic.List<HighlightingSynonym> sl = new System.Collections.Generic.List<HighlightingSynonym>();
                        foreach (System.Xml.XmlNode n in x["Synonyms"].ChildNodes)
                        {
                            var item = HighlightingSynonym.HighlightingSynonymConverter.FromXml(n);
                            item.SetGroup(u, false);
                            sl.Add(item);
                        }
                        u.Synonyms = new SList<HighlightingSynonym>(sl);
                    }
                    u.m_Format = HighlightingFormat.HighlightingFormatConverter.FromXml(u.m_Format, x["Format"].FirstChild);
                    u.m_Format_changed = false;
                    u.isReference = false;
                    return u;
                }
                if (x.Name.Equals("HighlightingSynonymGroupReference"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                // Uses the node's text as the exception message, unlike the one-argument overload.
                throw new System.Exception(x.InnerText);
            }
        }

        /// <summary>
        /// Each public flag asks the service to follow one named relation. These are the same five
        /// names as in the synonym query, and WriteFollow emits them in the order of its own
        /// checks.
        /// </summary>
        public class HighlightingSynonymGroupQuery
        {
            public bool HighlightingSynonymGroup_Schema;
            public bool HighlightingSchema_SynonymGroups;
            public bool HighlightingSynonymGroup_Synonyms;
            public bool HighlightingSynonym_Group;
            public bool HighlightingSynonymGroup_Format;

            /// <summary>
            /// Requests one group by ID, placing the markers inside the reference element before
            /// ID. It parses the reply's first child, so a reply with no child returns null and an
            /// unknown element name throws.
            /// </summary>
            public HighlightingSynonymGroup Execute(int ID)
            {
                System.IO.TextWriter stringWriter = new System.IO.StringWriter();
                System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stringWriter);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("HighlightingSynonymGroupReference");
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

                return BusinessLogic.HighlightingSynonymGroup.HighlightingSynonymGroupConverter.FromXml(xmlDocument.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Requests every group and returns one object per child of the reply's document
            /// element. Any child that is neither a group nor a group reference element throws.
            /// </summary>
            public System.Collections.Generic.List<HighlightingSynonymGroup> Execute()
            {
                System.IO.TextWriter stringWriter = new System.IO.StringWriter();
                System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(stringWriter);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("HighlightingSynonymGroup");
                WriteFollow(xmlWriter);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();


                VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT,stringWriter.ToString());

                var xmlDocument = new System.Xml.XmlDocument();
                xmlDocument.XmlResolver = null;
                xmlDocument.LoadXml(response.ReturnStr);

                System.Collections.Generic.List<HighlightingSynonymGroup> list = new System.Collections.Generic.List<HighlightingSynonymGroup>();

                foreach (System.Xml.XmlNode node in xmlDocument.DocumentElement.ChildNodes)
                {
                    list.Add(BusinessLogic.HighlightingSynonymGroup.HighlightingSynonymGroupConverter.FromXml(node));
                }
                return list;
            }

            /// <summary>
            /// Writes one empty marker element per true flag, named after that flag; with no flag
            /// set it writes nothing.
            /// </summary>
            public void WriteFollow(System.Xml.XmlTextWriter xmlWriter)
            {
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
                if (HighlightingSynonym_Group)
                {
                    xmlWriter.WriteStartElement("HighlightingSynonym_Group");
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
