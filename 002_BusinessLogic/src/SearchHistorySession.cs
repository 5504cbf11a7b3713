/*
 * Holds one search history session (name, temporary and active markers, creation time) and tracks
 * which fields were set since it was last loaded. Property setters raise per-field flags and
 * Changed reports whether any is up. CreateItem, UpdateItem and DeleteItem serialise the item
 * through SearchHistorySessionConverter into a Create, Update or Delete element and hand the text
 * to ExecuteProcess. Create and update then refill the same instance from the reply, which resets
 * the flags.
 */
using System;
using System.Xml;

using VelneZa;

namespace BusinessLogic
{
    public partial class SearchHistorySession
    {
        /* attributes */
        protected string m_Name;
        /// <summary>
        /// Dirty flags pair with each backing field; they start false, go true in the setter and
        /// return to false only when FromXml reloads the object.
        /// </summary>
        protected bool m_Name_changed;
        protected bool m_IsTemporary;
        protected bool m_IsTemporary_changed;
        protected DateTime m_Created;
        protected bool m_Created_changed;
        protected bool m_IsActive;
        protected bool m_IsActive_changed;
        public int ID
        {
            get;
            protected set;
        }
        /// <summary>
        /// Marks an instance that stands only for an ID; the converter then serialises it as
        /// SearchHistorySessionReference regardless of its flags.
        /// </summary>
        public bool isReference
        {
            get;
            set;
        }
        public string Name
        {
            get
            {
                return m_Name;
            }
            set
            {
                m_Name = value;
                m_Name_changed = true;
            }
        }
        public bool IsTemporary
        {
            get
            {
                return m_IsTemporary;
            }
            set
            {
                m_IsTemporary = value;
                m_IsTemporary_changed = true;
            }
        }
        public DateTime Created
        {
            get
            {
                return m_Created;
            }
            set
            {
                m_Created = value;
                m_Created_changed = true;
            }
        }
        public bool IsActive
        {
            get
            {
                return m_IsActive;
            }
            set
            {
                m_IsActive = value;
                m_IsActive_changed = true;
            }
        }

        /* allg. Methods */
        public virtual bool Changed
        {
            get
            {
                // The flag tracks assignment, not value: setting IsActive to the value it already
                // holds still raises m_IsActive_changed, so Changed becomes true.
                return m_Name_changed || m_IsTemporary_changed || m_Created_changed || m_IsActive_changed;
            }
        }
        public virtual SearchHistorySession GetReference()
        {
            // Only ID and isReference are copied; the other fields stay at their defaults, which
            // is harmless because the reference form never writes them.
            return new SearchHistorySession() { ID = (ID), isReference= true };
        }
        public static bool ListChanged(SList<SearchHistorySession> list)
        {
            // The list's own Changed result is checked first, then each item in order, returning
            // true on the first changed one.
            if (list.Changed()) return true;
            foreach (SearchHistorySession item in list.GetItems())
            {
                if (item.Changed) return true;
            }
            return false;
        }
        public static void CreateItem(SearchHistorySession item)
        {
            System.IO.TextWriter r = new System.IO.StringWriter();
            var xmlWriter = new XmlTextWriter(r);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");
            // The bool from ToXml is not checked, so creation proceeds even with no raised flag.
            SearchHistorySessionConverter.ToXml(item, xmlWriter, null);
            xmlWriter.WriteEndElement();
            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT,r.ToString());

            /* and create new object from return xml */
            System.Xml.XmlDocument xRet = new System.Xml.XmlDocument();
            xRet.LoadXml(response.ReturnStr);

            // The reply's first child replaces this instance's values in place, and all four flags
            // are set back to false.
            SearchHistorySessionConverter.FromXml(item, xRet.DocumentElement.FirstChild);
        }
        public static void UpdateItem(SearchHistorySession item)
        {
            System.IO.TextWriter r = new System.IO.StringWriter();
            var xmlWriter = new XmlTextWriter(r);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");
            // Example: only Name set gives an element with ID and Name and a true result, so the
            // request is sent; with nothing set it returns false and the call does nothing.
            if (SearchHistorySessionConverter.ToXml(item, xmlWriter, null))
            {
                xmlWriter.WriteEndElement();
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT,r.ToString());

                /* and create new object from return xml */
                System.Xml.XmlDocument xRet = new System.Xml.XmlDocument();
                xRet.LoadXml(response.ReturnStr);

                // After a successful update the server's values overwrite the local ones.
                SearchHistorySessionConverter.FromXml(item, xRet.DocumentElement.FirstChild);
            }
        }
        public static void DeleteItem(SearchHistorySession item)
        {
            System.IO.TextWriter r = new System.IO.StringWriter();
            var xmlWriter = new XmlTextWriter(r);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");
            // Delete carries just the ID via the reference form.
            SearchHistorySessionConverter.ToReferenceXml(item, xmlWriter);
            xmlWriter.WriteEndElement();
            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT,r.ToString());

            System.Xml.XmlDocument xRet = new System.Xml.XmlDocument();
            // LoadXml throws an XmlException if ReturnStr is not well-formed XML, so a malformed
            // reply surfaces as an exception here.
            xRet.LoadXml(response.ReturnStr);
        }
    }
}
