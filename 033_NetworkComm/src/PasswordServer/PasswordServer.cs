/*
 * Reads row-and-field data from an XML document in either of two layouts, picked once from the
 * root element. Tables are named child elements of the root, and rows are the children of a table.
 * Callers select a table with SetTable or TrySetTable, step through rows with Next, then read
 * fields of the current row with GetValStr. The two subclasses differ only in where a field lives:
 * in a child element's text or in an attribute of the row.
 */
using System;
using System.Xml;

namespace PasswordServer
{
    public abstract class XmlTableReader
    {
        protected XmlDocument m_Document;

        protected XmlNode m_rootNode;

        protected XmlNode m_tableNode;

        protected XmlNode m_rowNode;

        public static XmlTableReader GetXmlTableReader(String xml)
        {
            XmlDocument document = new XmlDocument();
            document.LoadXml(xml);

            XmlNode docElement = document.DocumentElement;
           
            // If the root has a SipVersion attribute, whatever its value, the element-based reader
            // is chosen; without it, the attribute-based reader is chosen.
            if (docElement.Attributes["SipVersion"] != null)
            {
                return new PasswordServer.XmlTableReaderNew(document, docElement);
            }
            else
            {
                return new PasswordServer.XmlTableReaderOld(document, docElement);
            }
            
        }

        public abstract string GetValStr(string name);

        public virtual void SetTable(string tableName)
        {
            m_tableNode = m_rootNode[tableName];
            if (m_tableNode == null)
            {
                throw new Exception("Table " + tableName + " not found in xml");
            }
            // Resetting the row cursor makes the next call to Next start at the table's first row.
            m_rowNode = null;
        }


        public virtual bool TrySetTable(string tableName)
        {
            m_tableNode = m_rootNode[tableName];
            m_rowNode = null;

            return m_tableNode != null;
        }

        /// <summary>
        /// The first call after a table is selected moves to the table's first child, and each
        /// later call moves to the next sibling; false means no rows remain.
        /// </summary>
        public bool Next()
        {
            if (m_rowNode == null)
            {
                m_rowNode = m_tableNode.FirstChild;
            }
            else
            {
                m_rowNode = m_rowNode.NextSibling;
            }
            
            return m_rowNode != null;
        }
    }

    public class XmlTableReaderNew : XmlTableReader
    {
        public XmlTableReaderNew(XmlDocument doc, XmlNode root)
        {
            m_Document = doc;
            m_rootNode = root;
        }

        public override string GetValStr(string name)
        {

            XmlElement field = m_rowNode[name];

            if (field == null)
            {
                throw new Exception("String " + name + " not found in xml");
            }
        
            return field.InnerText;
        }
    }

    public class XmlTableReaderOld : XmlTableReader
    {
        public XmlTableReaderOld(XmlDocument doc, XmlNode root)
        {
            m_Document = doc;
            m_rootNode = root;
        }

        public override string GetValStr(string name)
        {

            XmlAttribute attr = m_rowNode.Attributes[name];

            if (attr == null)
            {
                throw new Exception("String " + name + " not found in xml");
            }
            
            return attr.Value;
        }
    }
}
