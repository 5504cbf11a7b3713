/*
 * Holds one search history entry (text, condition, creation time) and records, per field, whether
 * it was set since the last load. Each setter raises a flag and Changed combines them. CreateItem,
 * UpdateItem and DeleteItem build an XML command with SearchHistoryItemConverter and pass it to
 * ExecuteProcess on the object from SimpleInterface.GetMessageCompObject. For create and update,
 * the returned node is then loaded back into the same instance, which clears the flags.
 */
using System;
using System.Xml;

using VelneZa;

namespace BusinessLogic
{
    public partial class SearchHistoryItem
    {
        /* attributes */
        protected string m_Text;
        /// <summary>
        /// Each _changed flag is raised by its property setter and cleared only by the converter's
        /// FromXml; ToXml writes a field only while its flag is true.
        /// </summary>
        protected bool m_Text_changed;
        protected string m_Condition;
        protected bool m_Condition_changed;
        protected DateTime m_Created;
        protected bool m_Created_changed;
        /// <summary>
        /// The setter is protected, so only this class and its nested converter can assign it; a
        /// fresh instance keeps 0 until loaded from XML.
        /// </summary>
        public int ID
        {
            get;
            protected set;
        }
        /// <summary>
        /// When true, the converter writes only the ID inside a SearchHistoryItemReference element,
        /// and no field values.
        /// </summary>
        public bool isReference
        {
            get;
            set;
        }
        public string Text
        {
            get
            {
                return m_Text;
            }
            set
            {
                m_Text = value;
                m_Text_changed = true;
            }
        }
        public string Condition
        {
            get
            {
                return m_Condition;
            }
            set
            {
                m_Condition = value;
                m_Condition_changed = true;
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

        /* allg. Methods */
        public virtual bool Changed
        {
            get
            {
                return m_Text_changed || m_Condition_changed || m_Created_changed;
            }
        }
        public virtual SearchHistoryItem GetReference()
        {
            // Returns a new instance with just ID and isReference set, so serialising it emits the
            // reference form and no field data.
            return new SearchHistoryItem() { ID = (ID), isReference= true };
        }
        public static bool ListChanged(SList<SearchHistoryItem> list)
        {
            // True if the list itself reports a change or any item has a raised flag; the loop
            // stops at the first hit, and an unchanged empty list gives false.
            if (list.Changed()) return true;
            foreach (SearchHistoryItem item in list.GetItems())
            {
                if (item.Changed) return true;
            }
            return false;
        }
        public static void CreateItem(SearchHistoryItem item)
        {
            System.IO.TextWriter r = new System.IO.StringWriter();
            var xmlWriter = new XmlTextWriter(r);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");
            // The return value is ignored here, so the Create element is sent even when no field
            // flag is set.
            SearchHistoryItemConverter.ToXml(item, xmlWriter, null);
            xmlWriter.WriteEndElement();
            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT,r.ToString());

            /* and create new object from return xml */
            System.Xml.XmlDocument xRet = new System.Xml.XmlDocument();
            xRet.LoadXml(response.ReturnStr);

            // Overwrites this same instance from the first child of the response root and resets
            // every flag, so Changed is false afterwards.
            SearchHistoryItemConverter.FromXml(item, xRet.DocumentElement.FirstChild);
        }
        public static void UpdateItem(SearchHistoryItem item)
        {
            System.IO.TextWriter r = new System.IO.StringWriter();
            var xmlWriter = new XmlTextWriter(r);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");
            // ToXml returns false when the item is not a reference and no flag is raised; in that
            // case nothing is sent and the item is left as it was.
            if (SearchHistoryItemConverter.ToXml(item, xmlWriter, null))
            {
                xmlWriter.WriteEndElement();
                MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT,r.ToString());

                /* and create new object from return xml */
                System.Xml.XmlDocument xRet = new System.Xml.XmlDocument();
                xRet.LoadXml(response.ReturnStr);

                SearchHistoryItemConverter.FromXml(item, xRet.DocumentElement.FirstChild);
            }
        }
        public static void DeleteItem(SearchHistoryItem item)
        {
            System.IO.TextWriter r = new System.IO.StringWriter();
            var xmlWriter = new XmlTextWriter(r);

            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");
            // A delete writes only the reference form with the ID, whatever flags are set.
            SearchHistoryItemConverter.ToReferenceXml(item, xmlWriter);
            xmlWriter.WriteEndElement();
            MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT,r.ToString());

            System.Xml.XmlDocument xRet = new System.Xml.XmlDocument();
            xRet.LoadXml(response.ReturnStr);
        }
    }
}
