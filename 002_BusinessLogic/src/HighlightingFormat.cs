/*
 * Holds one format record (name, bold, underline, italic and strikeout flags, font name and size,
 * fore and back colour strings) and syncs it with a message service through XML requests. Each
 * property setter also raises a per-field changed flag. The nested converter writes the ID plus
 * only the flagged fields, and reading a reply clears every flag. CreateItem, UpdateItem and
 * DeleteItem wrap the converter output in a Create, Update or Delete element, send it with
 * ExecuteProcess and parse the reply. Create and update then load the reply's first child back
 * into the same object. The query class sends Get requests for one record by ID or for all
 * records.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using VelneZa;

namespace BusinessLogic
{
    public class HighlightingFormat
    {
        
        /// <summary>
        /// Each value field is paired with a _changed flag. Only the property setters raise a flag,
        /// and only the converter's FromXml lowers it, so a flag means the value was assigned
        /// locally since the last load from a reply.
        /// </summary>
        protected string m_Name;
        protected bool m_Name_changed;
        protected bool m_IsBold;
        protected bool m_IsBold_changed;
        protected bool m_IsUnderlined;
        protected bool m_IsUnderlined_changed;
        protected bool m_IsItalic;
        protected bool m_IsItalic_changed;
        protected bool m_IsStrikeout;
        protected bool m_IsStrikeout_changed;
        protected string m_FontName;
        protected bool m_FontName_changed;
        protected int m_FontSize;
        protected bool m_FontSize_changed;
        protected string m_ForeColor;
        protected bool m_ForeColor_changed;		
        protected string m_BackColor;
        protected bool m_BackColor_changed;		
        
        /// <summary>
        /// The setter is protected, so outside this class and its nested classes the ID only comes
        /// from parsed XML; a new object keeps 0 until CreateItem reads the reply.
        /// </summary>
        public int ID
        {
            get;
            protected set;
        }
        
        /// <summary>
        /// When true, the converter writes only the ID in a HighlightingFormatReference element and
        /// ignores every other field.
        /// </summary>
        public bool isReference
        {
            get;
            set;
        }
        
        /// <summary>
        /// Assigning flags the field as changed even when the new value equals the old one, so
        /// setting Name to its current value still makes Changed true.
        /// </summary>
        public string Name
        {
            set 
            {
                m_Name = value;
                m_Name_changed = true;
            }
        	
            get { return m_Name; }
        }	
        public bool IsBold
        {
            set 
            {
                m_IsBold = value;
                m_IsBold_changed = true;
            }
        	
            get { return m_IsBold; }
        }	
        public bool IsUnderlined
        {
            set 
            {
                m_IsUnderlined = value;
                m_IsUnderlined_changed = true;
            }
        	
            get { return m_IsUnderlined; }
        }	
        public bool IsItalic
        {
            set 
            {
                m_IsItalic = value;
                m_IsItalic_changed = true;
            }
        	
            get { return m_IsItalic; }
        }	
        public bool IsStrikeout
        {
            set 
            {
                m_IsStrikeout = value;
                m_IsStrikeout_changed = true;
            }
        	
            get { return m_IsStrikeout; }
        }	
        public string FontName
        {
            set 
            {
                m_FontName = value;
                m_FontName_changed = true;
            }
        	
            get { return m_FontName; }
        }	
        public int FontSize
        {
            set 
            {
                m_FontSize = value;
                m_FontSize_changed = true;
            }
        	
            get { return m_FontSize; }
        }	
        public string ForeColor
        {
            set 
            {
                m_ForeColor = value;
                m_ForeColor_changed = true;
            }
        	
            get { return m_ForeColor; }
        }	
        public string BackColor
        {
            set 
            {
                m_BackColor = value;
                m_BackColor_changed = true;
            }
        	
            get { return m_BackColor; }
        }

		
		/// <summary>
		/// True if any field has been assigned since creation or the last FromXml. The leading
		/// false only lets every flag line start with the same operator.
		/// </summary>
		public virtual bool Changed
		{
			get
			{			    				
				return false
					|| m_Name_changed
					|| m_IsBold_changed
					|| m_IsUnderlined_changed
					|| m_IsItalic_changed
					|| m_IsStrikeout_changed
					|| m_FontName_changed
					|| m_FontSize_changed
					|| m_ForeColor_changed
					|| m_BackColor_changed
					;	 	 	
			}
		}
		
		/// <summary>
		/// Returns a new object carrying only this ID with isReference set, so serialising it
		/// yields the short reference form instead of the full record.
		/// </summary>
		public virtual HighlightingFormat GetReference()
		{
			return (new HighlightingFormat() { ID = this.ID, isReference = true } );
		}

		/// <summary>
		/// Stops at the first element whose Changed is true; with no structural change and no dirty
		/// element, the result is false.
		/// </summary>
		public static bool ListChanged(SList<HighlightingFormat> list)
		{
			// If anything has been removed or added, I consider the list changed
			if (list.Changed()) return true;

			foreach (HighlightingFormat element in list.GetItems())
			{
				if (element.Changed) return true;
			}
			return false;
		}
		


/// <summary>
/// The converter emits only flagged fields, so a new object whose properties were never assigned is
/// sent as just its ID.
/// </summary>
public static void CreateItem(HighlightingFormat item)
{
	System.IO.TextWriter sw = new System.IO.StringWriter();
	XmlTextWriter xmlWriter = new XmlTextWriter(sw);
	
	xmlWriter.WriteStartDocument();
	xmlWriter.WriteStartElement("Create");
	
	HighlightingFormat.HighlightingFormatConverter.ToXml(item, xmlWriter);
	
	xmlWriter.WriteEndElement();
	
	// The reply string is parsed as XML; its root element's first child is taken as the stored
	// record.
	MessageCompClient.MessageCompResponse resultStr = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
    System.Xml.XmlDocument xmlResLst = new System.Xml.XmlDocument();
    // With no resolver, loading the reply does not fetch external DTDs or entities it references.
    xmlResLst.XmlResolver = null;
    xmlResLst.LoadXml(resultStr.ReturnStr);
	// Overwrites this same object with the reply: it sets the ID, reloads every field and clears
	// all changed flags. A reply missing any field element throws.
	HighlightingFormat.HighlightingFormatConverter.FromXml(item, xmlResLst.DocumentElement.FirstChild);


}


/// <summary>
/// Example: a record loaded with ID 7 whose IsBold is then set to true produces Update,
/// HighlightingFormat, ID 7 and IsBold 1; nothing else is sent.
/// </summary>
public static void UpdateItem(HighlightingFormat item)
{
	System.IO.TextWriter sw = new System.IO.StringWriter();
	XmlTextWriter xmlWriter = new XmlTextWriter(sw);
	
	xmlWriter.WriteStartDocument();
	xmlWriter.WriteStartElement("Update");
	
	// ToXml returns false when no field flag is set, or true for a null item or a reference item.
	bool modified = HighlightingFormat.HighlightingFormatConverter.ToXml(item, xmlWriter);
	
	// When nothing changed, no request is sent and the item keeps its current state and flags.
	if (modified)
	{
	xmlWriter.WriteEndElement();
	
	MessageCompClient.MessageCompResponse resultStr = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
    System.Xml.XmlDocument xmlResLst = new System.Xml.XmlDocument();
    xmlResLst.XmlResolver = null;
    xmlResLst.LoadXml(resultStr.ReturnStr);
	HighlightingFormat.HighlightingFormatConverter.FromXml(item, xmlResLst.DocumentElement.FirstChild);
	
	}
}


/// <summary>
/// Only the reference form (the ID) is sent, whatever the item's flags or isReference say.
/// </summary>
public static void DeleteItem(HighlightingFormat item)
{
	System.IO.TextWriter sw = new System.IO.StringWriter();
	XmlTextWriter xmlWriter = new XmlTextWriter(sw);
	
	xmlWriter.WriteStartDocument();
	xmlWriter.WriteStartElement("Delete");
	
	HighlightingFormat.HighlightingFormatConverter.ToReferenceXml(item, xmlWriter);
	
	xmlWriter.WriteEndElement();
	
	// The reply is parsed but not applied, so the item object is left exactly as it was.
	MessageCompClient.MessageCompResponse resultStr = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
    System.Xml.XmlDocument xmlResLst = new System.Xml.XmlDocument();
    xmlResLst.XmlResolver = null;
    xmlResLst.LoadXml(resultStr.ReturnStr);
}


        
        /// <summary>
        /// Serialises records to XML for requests and rebuilds them from reply nodes, reading the
        /// protected fields directly so that setters do not raise flags.
        /// </summary>
        public class HighlightingFormatConverter
	    {   
	        
	        /// <summary>
	        /// Writes HighlightingFormatReference with a single ID child. A null item writes
	        /// nothing and still returns true.
	        /// </summary>
	        public static bool ToReferenceXml(HighlightingFormat u, XmlWriter x)
	        {
	            if (u == null ) return true;	
	            
	            x.WriteStartElement("HighlightingFormatReference");		
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
		        x.WriteEndElement();
            
                x.WriteEndElement();
                return true;
            }
	        
	        /// <summary>
	        /// Returns whether any field element was written. The ID alone does not count, so an
	        /// untouched record returns false while still writing its ID.
	        /// </summary>
	        public static bool ToXml(HighlightingFormat u, XmlWriter x, string omitAttribute = null)
	        {
	            if (u == null ) return true;	
	            
	            // Reference objects go through ToReferenceXml, which always returns true, so
	            // UpdateItem sends them even with no field changes.
	            if (u.isReference) 
	            {
	                return ToReferenceXml(u, x);
	            }
	            
	            bool changed = false;	
	            x.WriteStartElement("HighlightingFormat");		
                
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
		        x.WriteEndElement();
                
                
                // Each block below is written only when its flag is set, in a fixed order: Name,
                // style flags, FontName, FontSize, ForeColor, BackColor.
                if (u.m_Name_changed)
                {            
                    changed = true;
                    x.WriteStartElement("Name");
                    
                    x.WriteValue(u.Name);
		        
		            x.WriteEndElement();
                }
                
                if (u.m_IsBold_changed)
                {            
                    changed = true;
                    x.WriteStartElement("IsBold");
                    
                    // Booleans are written as the strings 1 and 0 and read back through
                    // Helper.ParseBool.
                    if (u.IsBold) x.WriteValue("1");
                    else x.WriteValue("0");
		        
		            x.WriteEndElement();
                }
                
                if (u.m_IsUnderlined_changed)
                {            
                    changed = true;
                    x.WriteStartElement("IsUnderlined");
                    
                    if (u.IsUnderlined) x.WriteValue("1");
                    else x.WriteValue("0");
		        
		            x.WriteEndElement();
                }
                
                if (u.m_IsItalic_changed)
                {            
                    changed = true;
                    x.WriteStartElement("IsItalic");
                    
                    if (u.IsItalic) x.WriteValue("1");
                    else x.WriteValue("0");
		        
		            x.WriteEndElement();
                }
                
                if (u.m_IsStrikeout_changed)
                {            
                    changed = true;
                    x.WriteStartElement("IsStrikeout");
                    
                    if (u.IsStrikeout) x.WriteValue("1");
                    else x.WriteValue("0");
		        
		            x.WriteEndElement();
                }
                
                if (u.m_FontName_changed)
                {            
                    changed = true;
                    x.WriteStartElement("FontName");
                    
                    x.WriteValue(u.FontName);
		        
		            x.WriteEndElement();
                }
                
                if (u.m_FontSize_changed)
                {            
                    changed = true;
                    x.WriteStartElement("FontSize");
                    
                    x.WriteValue(u.FontSize);
		        
		            x.WriteEndElement();
                }
                
                if (u.m_ForeColor_changed)
                {            
                    changed = true;
                    x.WriteStartElement("ForeColor");
                    
                    x.WriteValue(u.ForeColor);
		        
		            x.WriteEndElement();
                }	
                			
                if (u.m_BackColor_changed)
                {            
                    changed = true;
                    x.WriteStartElement("BackColor");
                    
                    x.WriteValue(u.BackColor);
		        
		            x.WriteEndElement();
                }	
                			
                // Closes the HighlightingFormat element. The flags are not cleared here, only by
                // FromXml on a reply.
                x.WriteEndElement();
                return changed;
            }
            
            
	        /// <summary>
	        /// Builds a fresh object from a node. A full node must contain every field element: a
	        /// missing one makes the indexer return null and the InnerText access throw, and a
	        /// non-numeric ID or FontSize makes int.Parse throw.
	        /// </summary>
	        public static HighlightingFormat FromXml(XmlNode x) 
	        {
	            // A null node, such as the FirstChild of an empty root, gives null and not an
	            // exception.
	            if (x == null ) return null;	
	            
	            if (x.Name.Equals("HighlightingFormat"))
	            {
	                // Fields are assigned directly and every flag is set to false, so the new
	                // object reports Changed as false.
	                return new HighlightingFormat() 
	                { 
	                    ID = int.Parse(x["ID"].InnerText),
	                    m_Name = x["Name"].InnerText,
	                    m_Name_changed = false,
	                    m_IsBold = Helper.ParseBool(x["IsBold"].InnerText),
	                    m_IsBold_changed = false,
	                    m_IsUnderlined = Helper.ParseBool(x["IsUnderlined"].InnerText),
	                    m_IsUnderlined_changed = false,
	                    m_IsItalic = Helper.ParseBool(x["IsItalic"].InnerText),
	                    m_IsItalic_changed = false,
	                    m_IsStrikeout = Helper.ParseBool(x["IsStrikeout"].InnerText),
	                    m_IsStrikeout_changed = false,
	                    m_FontName = x["FontName"].InnerText,
	                    m_FontName_changed = false,
	                    m_FontSize = int.Parse(x["FontSize"].InnerText),
	                    m_FontSize_changed = false,
	                    m_ForeColor = x["ForeColor"].InnerText,
	                    m_ForeColor_changed = false,
	                    m_BackColor = x["BackColor"].InnerText,
	                    m_BackColor_changed = false,
	                    isReference = false
	                };
	            }
	            else if (x.Name.Equals("HighlightingFormatReference"))
	            {
	                // Reference nodes fill only the ID; the name, colours and font stay null, the
	                // style flags false and FontSize 0.
	                return new HighlightingFormat() 
	                { 
	                    ID = int.Parse(x["ID"].InnerText),
	                    isReference = true
	                };
	            }
	            
	            // Any other element name is rejected with a fixed message.
	            throw new Exception("XML Error");
	        }
	        
	        /// <summary>
	        /// Loads a node into an existing object in place and returns that same object; with no
	        /// object it falls back to building a new one.
	        /// </summary>
	        public static HighlightingFormat FromXml(HighlightingFormat u, XmlNode x) 
	        {
	            // A null node leaves the object untouched and returns null, not the object.
	            if (x == null ) return null;
	            
	            if (u == null) return FromXml(x);

	            if (x.Name.Equals("HighlightingFormat"))
	            {
	                // Every field is overwritten and every flag cleared, so local edits not yet
	                // sent are lost.
	                u.ID = int.Parse(x["ID"].InnerText);
	                    u.m_Name = x["Name"].InnerText;
	                    u.m_Name_changed = false;
	                    u.m_IsBold = Helper.ParseBool(x["IsBold"].InnerText);
	                    u.m_IsBold_changed = false;
	                    u.m_IsUnderlined = Helper.ParseBool(x["IsUnderlined"].InnerText);
	                    u.m_IsUnderlined_changed = false;
	                    u.m_IsItalic = Helper.ParseBool(x["IsItalic"].InnerText);
	                    u.m_IsItalic_changed = false;
	                    u.m_IsStrikeout = Helper.ParseBool(x["IsStrikeout"].InnerText);
	                    u.m_IsStrikeout_changed = false;
	                    u.m_FontName = x["FontName"].InnerText;
	                    u.m_FontName_changed = false;
	                    u.m_FontSize = int.Parse(x["FontSize"].InnerText);
	                    u.m_FontSize_changed = false;
	                    u.m_ForeColor = x["ForeColor"].InnerText;
	                    u.m_ForeColor_changed = false;
	                    u.m_BackColor = x["BackColor"].InnerText;
	                    u.m_BackColor_changed = false;
	                    u.isReference = false;
	                return u;
	            }
	            else if (x.Name.Equals("HighlightingFormatReference"))
	            {
	                // A reference node changes only the ID and isReference; the other fields and
	                // their flags keep their current values.
	                u.ID = int.Parse(x["ID"].InnerText);
	                u.isReference = true;	                
	                return u;
	            }
	            
	            // Unlike the one-argument overload, the exception message is the node's own text,
	            // which carries any error text the reply put in place of a record.
	            throw new Exception(x.InnerText);
	        }
	    }
	    
	    /// <summary>
	    /// Builds Get requests and parses the replies into records.
	    /// </summary>
	    public class HighlightingFormatQuery
	    {
	        /// <summary>
	        /// Sends Get, HighlightingFormatReference, ID and returns the parsed first child of the
	        /// reply root, or null if the root has no children.
	        /// </summary>
	        public HighlightingFormat Execute(int ID)
            {
                System.IO.TextWriter sw = new System.IO.StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(sw);
	
	            xmlWriter.WriteStartDocument();
	            xmlWriter.WriteStartElement("Get");
	            
	            xmlWriter.WriteStartElement("HighlightingFormatReference");
	            
	            // Follow elements, if any, are written before the ID inside the reference element.
	            WriteFollow(xmlWriter);	            
	            
                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();

	            xmlWriter.WriteEndElement();
	            
	            xmlWriter.WriteEndElement();
	
	            MessageCompClient.MessageCompResponse resultStr = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
                System.Xml.XmlDocument xmlResLst = new System.Xml.XmlDocument();
                xmlResLst.XmlResolver = null;

                xmlResLst.LoadXml(resultStr.ReturnStr);
                
                return HighlightingFormat.HighlightingFormatConverter.FromXml(xmlResLst.DocumentElement.FirstChild);
            }
	        
	        
	        /// <summary>
	        /// Sends Get with an empty HighlightingFormat element and turns each child of the reply
	        /// root into a record. An empty root gives an empty list, and any child with an
	        /// unexpected name throws.
	        /// </summary>
	        public List<HighlightingFormat> Execute()
            {
                System.IO.TextWriter sw = new System.IO.StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(sw);	            

	            xmlWriter.WriteStartDocument();
	            xmlWriter.WriteStartElement("Get");
	            xmlWriter.WriteStartElement("HighlightingFormat");

	            WriteFollow(xmlWriter);	            

	            xmlWriter.WriteEndElement();
	            
	            xmlWriter.WriteEndElement();
	
	            MessageCompClient.MessageCompResponse resultStr = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
                System.Xml.XmlDocument xmlResLst = new System.Xml.XmlDocument();
                xmlResLst.XmlResolver = null;
                xmlResLst.LoadXml(resultStr.ReturnStr);

                List<HighlightingFormat> rlist = new List<HighlightingFormat>();
                
                foreach (XmlNode item in xmlResLst.DocumentElement.ChildNodes)
                {
                    rlist.Add(HighlightingFormat.HighlightingFormatConverter.FromXml(item));
                }               

                return rlist;
            }

            /// <summary>
            /// Writes nothing here, so requests for this type carry no follow elements.
            /// </summary>
            public void WriteFollow(XmlTextWriter xmlWriter)
            {

            }
	    }
	}
}
