/*
 * Holds a named schema that owns a tracked list of synonym groups and syncs it with a message
 * service using the same XML request pattern as the format records. Changed tracks the name flag
 * and also the group list's own state and each group's Changed. The converter writes the schema
 * ID, the name if it changed, and a SynonymGroups element with Removed, Items and Added sections
 * built from the list. Reading a reply rebuilds the list from the reply nodes and calls SetSchema
 * on each parsed group with the schema. The query class adds optional follow elements to its Get
 * requests, driven by public boolean fields.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using VelneZa;

namespace BusinessLogic
{
    public class HighlightingSchema
    {
        
        /// <summary>
        /// The flag is raised only by the Name setter and cleared only by FromXml; the group list
        /// keeps its own change state.
        /// </summary>
        protected string m_Name;
        protected bool m_Name_changed;		
        
        public int ID
        {
            get;
            protected set;
        }
        
        public bool isReference
        {
            get;
            set;
        }
        
        public string Name
        {
            set 
            {
                m_Name = value;
                m_Name_changed = true;
            }
        	
            get { return m_Name; }
        }	

        /// <summary>
        /// The constructor creates an empty list. FromXml replaces the whole list object when the
        /// reply has a SynonymGroups element, so references held to the old list stop tracking the
        /// schema.
        /// </summary>
        public SList<HighlightingSynonymGroup> SynonymGroups { get; protected set; }
        
        public HighlightingSchema()
        {
            SynonymGroups = new SList<HighlightingSynonymGroup>();
        }

		
		/// <summary>
		/// True if the name was assigned or if HighlightingSynonymGroup.ListChanged reports the
		/// group list, so editing one group inside the list marks the schema as changed.
		/// </summary>
		public virtual bool Changed
		{
			get
			{			    				
				return false
					|| m_Name_changed
					|| HighlightingSynonymGroup.ListChanged(SynonymGroups)
					;	 	 	
			}
		}
		
		/// <summary>
		/// Returns a new schema with only this ID and isReference set; its group list is a fresh
		/// empty list.
		/// </summary>
		public virtual HighlightingSchema GetReference()
		{
			return (new HighlightingSchema() { ID = this.ID, isReference = true } );
		}

		/// <summary>
		/// Stops at the first schema whose Changed is true, which includes changes inside its
		/// synonym groups.
		/// </summary>
		public static bool ListChanged(SList<HighlightingSchema> list)
		{
			// If anything has been removed or added, I consider the list changed
			if (list.Changed()) return true;

			foreach (HighlightingSchema element in list.GetItems())
			{
				if (element.Changed) return true;
			}
			return false;
		}
		


/// <summary>
/// Sends Create with the schema ID, the name only if it was assigned, and the group sections; then
/// it reloads this same object from the reply's first child.
/// </summary>
public static void CreateItem(HighlightingSchema item)
{
	System.IO.TextWriter sw = new System.IO.StringWriter();
	XmlTextWriter xmlWriter = new XmlTextWriter(sw);
	
	xmlWriter.WriteStartDocument();
	xmlWriter.WriteStartElement("Create");
	
	HighlightingSchema.HighlightingSchemaConverter.ToXml(item, xmlWriter);
	
	xmlWriter.WriteEndElement();
	
	MessageCompClient.MessageCompResponse resultStr = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
    System.Xml.XmlDocument xmlResLst = new System.Xml.XmlDocument();
    xmlResLst.XmlResolver = null;
    xmlResLst.LoadXml(resultStr.ReturnStr);
	// Reloading clears the name flag and replaces SynonymGroups with a list built from the reply,
	// if the reply includes one.
	HighlightingSchema.HighlightingSchemaConverter.FromXml(item, xmlResLst.DocumentElement.FirstChild);


}


/// <summary>
/// Follows the same pattern as create, but sends only when ToXml reports a change.
/// </summary>
public static void UpdateItem(HighlightingSchema item)
{
	System.IO.TextWriter sw = new System.IO.StringWriter();
	XmlTextWriter xmlWriter = new XmlTextWriter(sw);
	
	xmlWriter.WriteStartDocument();
	xmlWriter.WriteStartElement("Update");
	
	// A change in a group alone is enough to return true, even when the name is untouched.
	bool modified = HighlightingSchema.HighlightingSchemaConverter.ToXml(item, xmlWriter);
	
	if (modified)
	{
	xmlWriter.WriteEndElement();
	
	MessageCompClient.MessageCompResponse resultStr = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
    System.Xml.XmlDocument xmlResLst = new System.Xml.XmlDocument();
    xmlResLst.XmlResolver = null;
    xmlResLst.LoadXml(resultStr.ReturnStr);
	HighlightingSchema.HighlightingSchemaConverter.FromXml(item, xmlResLst.DocumentElement.FirstChild);
	
	}
}


/// <summary>
/// Sends only the schema ID; the groups are not listed, and the reply is parsed but not applied.
/// </summary>
public static void DeleteItem(HighlightingSchema item)
{
	System.IO.TextWriter sw = new System.IO.StringWriter();
	XmlTextWriter xmlWriter = new XmlTextWriter(sw);
	
	xmlWriter.WriteStartDocument();
	xmlWriter.WriteStartElement("Delete");
	
	HighlightingSchema.HighlightingSchemaConverter.ToReferenceXml(item, xmlWriter);
	
	xmlWriter.WriteEndElement();
	
	MessageCompClient.MessageCompResponse resultStr = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
    System.Xml.XmlDocument xmlResLst = new System.Xml.XmlDocument();
    xmlResLst.XmlResolver = null;
    xmlResLst.LoadXml(resultStr.ReturnStr);
}


        
        /// <summary>
        /// Serialises schemas with their group changes and rebuilds them from reply nodes.
        /// </summary>
        public class HighlightingSchemaConverter
	    {   
	        
	        public static bool ToReferenceXml(HighlightingSchema u, XmlWriter x)
	        {
	            if (u == null ) return true;	
	            
	            x.WriteStartElement("HighlightingSchemaReference");		
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
		        x.WriteEndElement();
            
                x.WriteEndElement();
                return true;
            }
	        
	        /// <summary>
	        /// Group sections follow the name. Example: one removed group, two unchanged existing
	        /// groups and none added gives Removed with one reference and an empty Items element,
	        /// and returns true.
	        /// </summary>
	        public static bool ToXml(HighlightingSchema u, XmlWriter x, string omitAttribute = null)
	        {
	            if (u == null ) return true;	
	            
	            if (u.isReference) 
	            {
	                return ToReferenceXml(u, x);
	            }
	            
	            bool changed = false;	
	            x.WriteStartElement("HighlightingSchema");		
                
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
		        x.WriteEndElement();
                
                
                if (u.m_Name_changed)
                {            
                    changed = true;
                    x.WriteStartElement("Name");
                    
                    x.WriteValue(u.Name);
		        
		            x.WriteEndElement();
                }			

                
                // The SynonymGroups element is always written for a full schema, even when every
                // section inside it is left out.
                x.WriteStartElement("SynonymGroups");
                // Removed groups are sent only as references, since identifying them needs no more
                // than the ID.
                List<HighlightingSynonymGroup> removedList = u.SynonymGroups.GetRemovedItems();
                if (removedList.Count > 0)
                {
                    x.WriteStartElement("Removed");
                    foreach (HighlightingSynonymGroup item in removedList)
                    {
                        changed = true;
                        HighlightingSynonymGroup.HighlightingSynonymGroupConverter.ToReferenceXml(item , x);
                    }
                    x.WriteEndElement();
                }
                
                // Only groups whose Changed is true are written, passing Schema as the third
                // argument; if none changed, the Items element stays empty.
                List<HighlightingSynonymGroup> itemList = u.SynonymGroups.GetItems();
                if (itemList.Count > 0)
                {
                    x.WriteStartElement("Items");
                    foreach (HighlightingSynonymGroup item in itemList)
                    {
                        if (item.Changed)
                        {
                            changed = true;
                            HighlightingSynonymGroup.HighlightingSynonymGroupConverter.ToXml(item, x, "Schema");
                        }
                    }
                    x.WriteEndElement();
                }

                // Every added group is written in full and counts as a change whether or not its
                // own fields were assigned.
                List<HighlightingSynonymGroup> addedList = u.SynonymGroups.GetAddedItems();
                if (addedList.Count > 0)
                {
                    x.WriteStartElement("Added");
                    foreach (HighlightingSynonymGroup item in addedList)
                    {
                        changed = true;
                        HighlightingSynonymGroup.HighlightingSynonymGroupConverter.ToXml(item, x, "Schema");
                    }
                    x.WriteEndElement();
                }
                // The first end closes SynonymGroups, the second closes HighlightingSchema.
                x.WriteEndElement();

                x.WriteEndElement();
                return changed;
            }
            
            
	        /// <summary>
	        /// A full node needs ID and Name. SynonymGroups is optional, and without it the new
	        /// schema keeps the empty list from the constructor.
	        /// </summary>
	        public static HighlightingSchema FromXml(XmlNode x) 
	        {
	            if (x == null ) return null;	
	            
	            if (x.Name.Equals("HighlightingSchema"))
	            {
	                HighlightingSchema rval = new HighlightingSchema() 
	                { 
	                    ID = int.Parse(x["ID"].InnerText),
	                    m_Name = x["Name"].InnerText,
	                    m_Name_changed = false
	                };	
	                
	                // Each child of SynonymGroups is parsed by the group converter, so children
	                // with another element name make it throw.
	                if (x["SynonymGroups"] != null)
	{
	    List<HighlightingSynonymGroup> subItemList = new List<HighlightingSynonymGroup>();
	    foreach (XmlNode item in x["SynonymGroups"].ChildNodes)
	    {
	        HighlightingSynonymGroup subItem = HighlightingSynonymGroup.HighlightingSynonymGroupConverter.FromXml(item);
	        // Each parsed group gets SetSchema called with the new schema and false before the
	        // list is built.
	        subItem.SetSchema(rval, false);
	        subItemList.Add(subItem);
	    }
	    // Building the list from already loaded groups gives the schema a fresh group list.
	    rval.SynonymGroups = new SList<HighlightingSynonymGroup>(subItemList);	    
	}

	                
	                rval.isReference = false;
	                return rval;
	            }
	            else if (x.Name.Equals("HighlightingSchemaReference"))
	            {
	                // Reference nodes carry only the ID; the name stays null and the group list
	                // stays empty.
	                return new HighlightingSchema() 
	                { 
	                    ID = int.Parse(x["ID"].InnerText),
	                    isReference = true
	                };
	            }
	            
	            throw new Exception("XML Error");
	        }
	        
	        /// <summary>
	        /// Loads a node into an existing schema and returns it, or builds a new one when no
	        /// schema is given.
	        /// </summary>
	        public static HighlightingSchema FromXml(HighlightingSchema u, XmlNode x) 
	        {
	            if (x == null ) return null;
	            
	            if (u == null) return FromXml(x);

	            if (x.Name.Equals("HighlightingSchema"))
	            {
	                u.ID = int.Parse(x["ID"].InnerText);
	                u.m_Name = x["Name"].InnerText;
	                u.m_Name_changed = false;
	                // If the reply has no SynonymGroups element, the existing list, with its
	                // pending additions and removals, is kept as is.
	                if (x["SynonymGroups"] != null)
	{
	    List<HighlightingSynonymGroup> subItemList = new List<HighlightingSynonymGroup>();
	    foreach (XmlNode item in x["SynonymGroups"].ChildNodes)
	    {
	        HighlightingSynonymGroup subItem = HighlightingSynonymGroup.HighlightingSynonymGroupConverter.FromXml(item);
	        subItem.SetSchema(u, false);
	        subItemList.Add(subItem);
	    }
	    // Replaces the list object, which drops any pending group changes made before the reply.
	    u.SynonymGroups = new SList<HighlightingSynonymGroup>(subItemList);	    
	}

	                u.isReference = false;
	                return u;
	            }
	            else if (x.Name.Equals("HighlightingSchemaReference"))
	            {
	                // A reference node changes only ID and isReference; the name, its flag and the
	                // groups stay as they were.
	                u.ID = int.Parse(x["ID"].InnerText);
	                u.isReference = true;	                
	                return u;
	            }
	            
	            throw new Exception(x.InnerText);
	        }
	    }
	    
	    /// <summary>
	    /// Builds Get requests for schemas; the boolean fields choose which follow elements
	    /// accompany the request.
	    /// </summary>
	    public class HighlightingSchemaQuery
	    {
	        public HighlightingSchema Execute(int ID)
            {
                System.IO.TextWriter sw = new System.IO.StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(sw);
	
	            xmlWriter.WriteStartDocument();
	            xmlWriter.WriteStartElement("Get");
	            
	            // Follow elements go inside the reference element before the ID.
	            xmlWriter.WriteStartElement("HighlightingSchemaReference");
	            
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
                
                return HighlightingSchema.HighlightingSchemaConverter.FromXml(xmlResLst.DocumentElement.FirstChild);
            }
	        
	        
	        public List<HighlightingSchema> Execute()
            {
                System.IO.TextWriter sw = new System.IO.StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(sw);	            

	            xmlWriter.WriteStartDocument();
	            xmlWriter.WriteStartElement("Get");
	            xmlWriter.WriteStartElement("HighlightingSchema");

	            WriteFollow(xmlWriter);	            

	            xmlWriter.WriteEndElement();
	            
	            xmlWriter.WriteEndElement();
	
	            MessageCompClient.MessageCompResponse resultStr = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, sw.ToString());
                System.Xml.XmlDocument xmlResLst = new System.Xml.XmlDocument();
                xmlResLst.XmlResolver = null;
                xmlResLst.LoadXml(resultStr.ReturnStr);

                List<HighlightingSchema> rlist = new List<HighlightingSchema>();
                
                // Each child of the reply root becomes one schema, with its groups filled in when
                // the reply includes them.
                foreach (XmlNode item in xmlResLst.DocumentElement.ChildNodes)
                {
                    rlist.Add(HighlightingSchema.HighlightingSchemaConverter.FromXml(item));
                }               

                return rlist;
            }
            
            
            
            /// <summary>
            /// Each flag, when true, adds an empty element of the same name to the request. All are
            /// false by default, so nothing is added unless a caller sets them.
            /// </summary>
            public bool HighlightingSchema_SynonymGroups;
	        public bool HighlightingSynonymGroup_Schema;
	        public bool HighlightingSynonymGroup_Synonyms;
	        public bool HighlightingSynonym_Group;
	        public bool HighlightingSynonymGroup_Format;
            
            
            /// <summary>
            /// Writes one empty element per set flag, always in the same order as the fields above
            /// it.
            /// </summary>
            public void WriteFollow(XmlTextWriter xmlWriter)
            {

	            if (HighlightingSchema_SynonymGroups)
	            {
	                xmlWriter.WriteStartElement("HighlightingSchema_SynonymGroups");
	                xmlWriter.WriteEndElement();
	            }
	            if (HighlightingSynonymGroup_Schema)
	            {
	                xmlWriter.WriteStartElement("HighlightingSynonymGroup_Schema");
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
