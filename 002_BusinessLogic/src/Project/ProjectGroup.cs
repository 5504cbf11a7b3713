using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using VelneZa.MessageCompClient;
using System.Runtime.CompilerServices;


namespace BusinessLogic.Project
{
    using User = BusinessLogic.User;

    /// <summary>
    /// Business model for the ProjectGroup table in the database.
    /// </summary>
    public class ProjectGroup
    {
        /// <summary>
        /// The ID column represents the unique identifier for each group.
        /// </summary>
        public int ID {get;protected set;}
        /// <summary>
        /// Determines wheter this item is a reference, and should therefor only serialize it's ID
        /// </summary>
        public bool isReference {get;set;}

        /// <summary>
        /// The Project column represents the ID of the project the group belongs to.
        /// </summary>
        protected Project m_Project;
        /// <summary>
        /// Remebers wheter the associated field was changed, so it can be submitted
        /// </summary>
        protected bool m_Project_changed;
        /// <summary>
        /// The Project column represents the ID of the project the group belongs to.
        /// </summary>
        public Project Project
        {
            get
            {
                return m_Project;
            }
            set
            {
                m_Project = value;
                // Assigning through the property always marks Project as changed, even for the
                // same value.
                m_Project_changed = true;
            }
        }
        /// <summary>
        /// The Project column represents the ID of the project the group belongs to.
        /// </summary>
        public void SetProject(Project value,  bool changed = true)
        {
            m_Project = value;
            m_Project_changed = changed;
        }
        /// <summary>
        /// The Name column represents the Name of the ProjectGroup.
        /// </summary>
        protected string m_Name;
        /// <summary>
        /// Remebers wheter the associated field was changed, so it can be submitted
        /// </summary>
        protected bool m_Name_changed;
        /// <summary>
        /// The Name column represents the Name of the ProjectGroup.
        /// </summary>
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
        /// <summary>
        /// Create a new item with default values
        /// </summary>
        public ProjectGroup()
        {
           
            
        }
        /// <summary>
        /// Determines wheter a field was changed since the last update from the server.
        /// </summary>
        public virtual bool Changed
        {
            get
            {
                // A change in the parent project is not counted here, though ToXml still sends it.
                return m_Project_changed || m_Name_changed
                    ;
            }
        }
        /// <summary>
        /// Gets an item with the same id as this object, and only that. No status changed are carried over.
        /// </summary>
        /// <returns></returns>
        public virtual ProjectGroup GetReference()
        {
            // The reference carries only the ID; every change flag stays false.
            return new ProjectGroup(){
                ID = ID,
                isReference = true
            };
        }
        /// <summary>
        /// Determines wheter a list is changed, as opposed to the IsChanged property of individual items in the list.
        /// </summary>
        /// <param name="list"></param>
        /// <returns></returns>
        public static bool ListChanged(SList<ProjectGroup> list)
        {
            // Adds or removals on the list count as a change even when every remaining item is
            // unchanged.
            if(list.Changed()) return true;
            foreach(ProjectGroup u in list.GetItems())
            {
                if(u.Changed) return true;
            }
            return false;
        }

        /// <summary>
        /// Sends a create command to the database and all fields on the object are updated with data from the server.
        /// </summary>
        /// <param name="item"></param>
        public static void CreateItem(ProjectGroup item)
        {
            TextWriter buffer = new StringWriter();
            XmlTextWriter xml = new XmlTextWriter(buffer);
            xml.WriteStartDocument();
                xml.WriteStartElement("Create");
                    ProjectGroupConverter.ToXml( item, xml, null );
                xml.WriteEndElement();
            VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            // Resolver is cleared before loading so the reply cannot pull in external entities or
            // DTDs.
            doc.LoadXml(response.ReturnStr);
            // The reply is read back into the same instance, replacing the ID and clearing every
            // change flag.
            ProjectGroupConverter.FromXml(item, doc.DocumentElement.FirstChild);
            
        }
        /// <summary>
        /// Sends an update command to the database and all fields on the object are updated with data from the server.
        /// </summary>
        /// <param name="item"></param>
        public static void UpdateItem(ProjectGroup item)
        {
            TextWriter buffer = new StringWriter();
            XmlTextWriter xml = new XmlTextWriter(buffer);
            xml.WriteStartDocument();
                xml.WriteStartElement("Update");
                    // ToXml writes into the buffer even when it returns false; the request is only
                    // closed and sent when something changed, so an unchanged group makes no
                    // server call.
                    if(ProjectGroupConverter.ToXml( item, xml, null ))
                    {
                        xml.WriteEndElement();
                        VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
                        XmlDocument doc = new XmlDocument();
                        doc.XmlResolver = null;
                        doc.LoadXml(response.ReturnStr);
                        ProjectGroupConverter.FromXml(item, doc.DocumentElement.FirstChild);
                    }
        }
        /// <summary>
        /// Sends a delete command to the database. The object is unaffected, and should now be discvarded.
        /// </summary>
        /// <param name="item"></param>
        public static void DeleteItem(ProjectGroup item)
        {
            TextWriter buffer = new StringWriter();
            XmlTextWriter xml = new XmlTextWriter(buffer);
            xml.WriteStartDocument();
                xml.WriteStartElement("Delete");
                    // Only the ID goes out for a delete.
                    ProjectGroupConverter.ToReferenceXml(item, xml);
                xml.WriteEndElement();
            VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            // The reply is parsed only to make a malformed answer throw; its content is not used.
            doc.LoadXml(response.ReturnStr);
        }


        /// <summary>
        /// Helper class to convert an object in memory into xml and back.
        /// </summary>
        public class ProjectGroupConverter
        {
            /// <summary>
            /// Writes the ID of an object to an xml writer. A reference is never the target of any updates.
            /// </summary>
            /// <param name="u"></param>
            /// <param name="x"></param>
            /// <returns></returns>
            public static bool ToReferenceXml(ProjectGroup u, XmlWriter x)
            {
                
                // Null writes nothing and still reports success.
                if(u == null)return true;
                x.WriteStartElement("ProjectGroupReference");
                    x.WriteStartElement("ID");
                    x.WriteValue(u.ID);
                    x.WriteEndElement();
                x.WriteEndElement();
                return true;

            }
            /// <summary>
            /// Writes an object to xml, but only the fields that has changed since the object was last updated from the server.
            /// </summary>
            /// <param name="u"></param>
            /// <param name="x"></param>
            /// <returns></returns>
            public static bool ToXml(ProjectGroup u, XmlWriter x,  string omitAttribute = null)
            {
                
                if(u == null)return true;
                // A reference writes only its ID and always counts as not empty.
                if(u.isReference)return ToReferenceXml(u, x);
                bool notEmpty = false;
                x.WriteStartElement("ProjectGroup");

                    x.WriteStartElement("ID");
                    x.WriteValue(u.ID);
                    x.WriteEndElement();
                    // Project is sent when it was replaced or when the project itself has unsaved
                    // changes.
                    if(u.m_Project_changed || (u.Project != null && u.Project.Changed) )
                    {
                        // When written from inside a project's Groups, the caller passes "Project"
                        // so the parent is not written again, which would recurse without end.
                        if(omitAttribute != "Project")
                        {
                        notEmpty = true;
                        x.WriteStartElement("Project");
                        // The nested project may carry its own Groups, which in turn skip their
                        // Project, ending the recursion there.
                        BusinessLogic.Project.Project.ProjectConverter.ToXml(u.Project, x,  null);
                        x.WriteEndElement();
                        }
                    }
                if(u.m_Name_changed)
                {
                    notEmpty = true;
                    x.WriteStartElement("Name");
                    x.WriteValue(u.Name);
                    x.WriteEndElement();
                }
                
                x.WriteEndElement();
                return notEmpty;
            }
            /// <summary>
            /// Creates a new item based on the xml passed in.
            /// </summary>
            /// <param name="x"></param>
            /// <returns></returns>
            public static ProjectGroup FromXml(XmlNode x)
            {
                
                if(x == null) return null;
                if(x.Name.Equals("ProjectGroup") )
                {
                    ProjectGroup u = new ProjectGroup();
                    u.ID = int.Parse(x["ID"].InnerText);
                    // Project and Name are required; a missing element throws. Project's first
                    // child is the nested project or its reference.
                    u.m_Project = BusinessLogic.Project.Project.ProjectConverter.FromXml(x["Project"].FirstChild);
                    u.m_Project_changed = false;
                    
                    u.m_Name = x["Name"].InnerText;
                    u.m_Name_changed = false;
                    u.isReference = false;
                    return u;
                }
                else if( x.Name.Equals("ProjectGroupReference"))
                {
                    ProjectGroup u = new ProjectGroup();
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                throw new Exception("XML Error");
    
            }
            /// <summary>
            /// Updates the provided instance with data from the XML.
            /// </summary>
            /// <param name="u"></param>
            /// <param name="x"></param>
            /// <returns></returns>
            public static ProjectGroup FromXml(ProjectGroup u, XmlNode x)
            {           
                if(x == null) return null;
                if(u == null) return FromXml(x);
                if(x.Name.Equals("ProjectGroup") )
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    // The existing Project object is filled in place where possible, so a shared
                    // parent stays the same instance.
                    u.m_Project = BusinessLogic.Project.Project.ProjectConverter.FromXml(u.m_Project, x["Project"].FirstChild);
                    u.m_Project_changed = false;
                    
                    u.m_Name = x["Name"].InnerText;
                    u.m_Name_changed = false;
                    u.isReference = false;
                    return u;
                }
                else if( x.Name.Equals("ProjectGroupReference"))
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                // The error text is the node's inner text, so a server error message in the reply
                // reaches the caller.
                throw new Exception(x.InnerText);
    
            }
        
        }
        
        /// <summary>
        /// Fetches groups; each flag asks the server to also fill in one related field.
        /// </summary>
        public class ProjectGroupQuery
        {
            
            
            
            public bool ProjectGroup_Project;
            public bool Project_Owner;
            public bool User_Company;
            public bool User_Networks;
            public bool Network_User;
            public bool Project_Groups;
            public ProjectGroup Execute(int ID)
            {
                TextWriter buffer = new StringWriter();
                XmlTextWriter xml = new XmlTextWriter(buffer);
                xml.WriteStartDocument();
                    xml.WriteStartElement("Get");

                        xml.WriteStartElement("ProjectGroupReference");
                        
                        // Follow flags go inside the reference element, before the ID.
                        WriteFollow(xml);
                        
                        xml.WriteStartElement("ID");
                            xml.WriteValue(ID);
                        xml.WriteEndElement();
                        
                        xml.WriteEndElement();
                    xml.WriteEndElement();
                MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
                
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
                
                    // Returns null when the reply root has no child.
                    return ProjectGroupConverter.FromXml(doc.DocumentElement.FirstChild);
            }
            /// <summary>
            /// Fetches every group; each child of the reply root becomes one item, and a child that
            /// is neither ProjectGroup nor ProjectGroupReference throws.
            /// </summary>
            public List<ProjectGroup> Execute()
            {
                TextWriter buffer = new StringWriter();
                XmlTextWriter xml = new XmlTextWriter(buffer);
                xml.WriteStartDocument();
                    xml.WriteStartElement("Get");

                        xml.WriteStartElement("ProjectGroup");
                        
                        WriteFollow(xml);
                        
                        xml.WriteEndElement();
                    xml.WriteEndElement();
                MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
                
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
                
                    List<ProjectGroup> items = new List<ProjectGroup>();
                    foreach(XmlNode x in doc.DocumentElement.ChildNodes)
                    {
                        items.Add(ProjectGroupConverter.FromXml(x));
                    }
                    return items;
            }
            /// <summary>
            /// Each set flag is written as an empty element named after it; unset flags write
            /// nothing.
            /// </summary>
            public void WriteFollow(XmlTextWriter xmlWriter)
            {
                
                    if(ProjectGroup_Project)
                    {
                        xmlWriter.WriteStartElement("ProjectGroup_Project");
                        xmlWriter.WriteEndElement();
                    }
                    if(Project_Owner)
                    {
                        xmlWriter.WriteStartElement("Project_Owner");
                        xmlWriter.WriteEndElement();
                    }
                    if(User_Company)
                    {
                        xmlWriter.WriteStartElement("User_Company");
                        xmlWriter.WriteEndElement();
                    }
                    if(User_Networks)
                    {
                        xmlWriter.WriteStartElement("User_Networks");
                        xmlWriter.WriteEndElement();
                    }
                    if(Network_User)
                    {
                        xmlWriter.WriteStartElement("Network_User");
                        xmlWriter.WriteEndElement();
                    }
                    if(Project_Groups)
                    {
                        xmlWriter.WriteStartElement("Project_Groups");
                        xmlWriter.WriteEndElement();
                    }
                
            }
        }
    }
}
