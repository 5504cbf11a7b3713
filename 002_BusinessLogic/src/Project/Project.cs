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
    /// Business model for the Project table in the database.
    /// </summary>
    public class Project
    {
        /// <summary>
        /// The ID column represents the unique identifier for each project.
        /// </summary>
        public int ID {get;protected set;}
        /// <summary>
        /// Determines wheter this item is a reference, and should therefor only serialize it's ID
        /// </summary>
        public bool isReference {get;set;}

        /// <summary>
        /// The Name column represents the Name of the project.
        /// </summary>
        protected string m_Name;
        /// <summary>
        /// Remebers wheter the associated field was changed, so it can be submitted
        /// </summary>
        protected bool m_Name_changed;
        /// <summary>
        /// The Name column represents the Name of the project.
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
        /// The Owner column represents the User that owns the project.
        /// </summary>
        protected User m_Owner;
        /// <summary>
        /// Remebers wheter the associated field was changed, so it can be submitted
        /// </summary>
        protected bool m_Owner_changed;
        /// <summary>
        /// The Owner column represents the User that owns the project.
        /// </summary>
        public User Owner
        {
            get
            {
                return m_Owner;
            }
            set
            {
                m_Owner = value;
                m_Owner_changed = true;
            }
        }
        /// <summary>
        /// The Owner column represents the User that owns the project.
        /// </summary>
        public void SetOwner(User value,  bool changed = true)
        {
            m_Owner = value;
            m_Owner_changed = changed;
        }
        /// <summary>
        /// The CreationTime column represents the time this project was created.
        /// </summary>
        protected DateTime m_CreationTime;
        /// <summary>
        /// Remebers wheter the associated field was changed, so it can be submitted
        /// </summary>
        protected bool m_CreationTime_changed;
        /// <summary>
        /// The CreationTime column represents the time this project was created.
        /// </summary>
        public DateTime CreationTime
        {
            get
            {
                return m_CreationTime;
            }
            set
            {
                m_CreationTime = value;
                m_CreationTime_changed = true;
            }
        }
        /// <summary>
        /// The Description column represents the description for a project.
        /// </summary>
        protected string m_Description;
        /// <summary>
        /// Remebers wheter the associated field was changed, so it can be submitted
        /// </summary>
        protected bool m_Description_changed;
        /// <summary>
        /// The Description column represents the description for a project.
        /// </summary>
        public string Description
        {
            get
            {
                return m_Description;
            }
            set
            {
                m_Description = value;
                m_Description_changed = true;
            }
        }
        /// <summary>
        /// Group list tracked by SList so ToXml can send removed, added and changed groups apart;
        /// it counts toward Changed through ProjectGroup.ListChanged.
        /// </summary>
        public SList<ProjectGroup> Groups {get;protected set;}
        
        /// <summary>
        /// Create a new item with default values
        /// </summary>
        public Project()
        {
           
            // Groups starts as an empty list, never null, so Changed and ToXml can walk it on a
            // freshly built project.
            Groups = new SList<ProjectGroup>();
        }
        /// <summary>
        /// Determines wheter a field was changed since the last update from the server.
        /// </summary>
        public virtual bool Changed
        {
            get
            {
                // A project counts as changed when any own field flag is set or when the group
                // list or any group in it has changed; the Owner's own changes are not counted
                // here, though ToXml still sends them.
                return m_Name_changed || m_Owner_changed || m_CreationTime_changed || m_Description_changed 
                    || ProjectGroup.ListChanged(Groups)
                    ;
            }
        }
        /// <summary>
        /// Gets an item with the same id as this object, and only that. No status changed are carried over.
        /// </summary>
        /// <returns></returns>
        public virtual Project GetReference()
        {
            // The reference carries only the ID; every change flag stays false and Groups is a new
            // empty list, so serializing it writes just ProjectReference with the ID.
            return new Project(){
                ID = ID,
                isReference = true
            };
        }
        /// <summary>
        /// Determines wheter a list is changed, as opposed to the IsChanged property of individual items in the list.
        /// </summary>
        /// <param name="list"></param>
        /// <returns></returns>
        public static bool ListChanged(SList<Project> list)
        {
            // Adds or removals on the list count as a change even when every remaining item is
            // unchanged.
            if(list.Changed()) return true;
            foreach(Project u in list.GetItems())
            {
                if(u.Changed) return true;
            }
            return false;
        }

        /// <summary>
        /// Sends a create command to the database and all fields on the object are updated with data from the server.
        /// </summary>
        /// <param name="item"></param>
        public static void CreateItem(Project item)
        {
            TextWriter buffer = new StringWriter();
            XmlTextWriter xml = new XmlTextWriter(buffer);
            xml.WriteStartDocument();
                xml.WriteStartElement("Create");
                    // Every changed field is sent; a new project whose fields were never set sends
                    // only its ID and an empty Groups element.
                    ProjectConverter.ToXml( item, xml, null );
                xml.WriteEndElement();
            VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            // Resolver is cleared before loading so the reply cannot pull in external entities or
            // DTDs.
            doc.LoadXml(response.ReturnStr);
            // The reply's first child under the root is read back into the same instance,
            // replacing the ID and clearing every change flag.
            ProjectConverter.FromXml(item, doc.DocumentElement.FirstChild);
            
        }
        /// <summary>
        /// Sends an update command to the database and all fields on the object are updated with data from the server.
        /// </summary>
        /// <param name="item"></param>
        public static void UpdateItem(Project item)
        {
            TextWriter buffer = new StringWriter();
            XmlTextWriter xml = new XmlTextWriter(buffer);
            xml.WriteStartDocument();
                xml.WriteStartElement("Update");
                    // ToXml writes into the buffer even when it returns false, but the request is
                    // only closed and sent when some field or group had a change, so an unchanged
                    // project makes no server call and keeps its state.
                    if(ProjectConverter.ToXml( item, xml, null ))
                    {
                        xml.WriteEndElement();
                        VelneZa.MessageCompClient.MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
                        XmlDocument doc = new XmlDocument();
                        doc.XmlResolver = null;
                        doc.LoadXml(response.ReturnStr);
                        ProjectConverter.FromXml(item, doc.DocumentElement.FirstChild);
                    }
        }
        /// <summary>
        /// Sends a delete command to the database. The object is unaffected, and should now be discvarded.
        /// </summary>
        /// <param name="item"></param>
        public static void DeleteItem(Project item)
        {
            TextWriter buffer = new StringWriter();
            XmlTextWriter xml = new XmlTextWriter(buffer);
            xml.WriteStartDocument();
                xml.WriteStartElement("Delete");
                    // Only the ID goes out for a delete, whatever fields have changed.
                    ProjectConverter.ToReferenceXml(item, xml);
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
        public class ProjectConverter
        {
            /// <summary>
            /// Writes the ID of an object to an xml writer. A reference is never the target of any updates.
            /// </summary>
            /// <param name="u"></param>
            /// <param name="x"></param>
            /// <returns></returns>
            public static bool ToReferenceXml(Project u, XmlWriter x)
            {
                
                // Null writes nothing and still reports success, so a null member yields an empty
                // wrapper element.
                if(u == null)return true;
                x.WriteStartElement("ProjectReference");
                    x.WriteStartElement("ID");
                    // The ID is always written, even for a project never saved, so the server can
                    // tell which row is meant.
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
            public static bool ToXml(Project u, XmlWriter x,  string omitAttribute = null)
            {
                
                if(u == null)return true;
                // A reference writes only its ID; ToReferenceXml returns true, so a reference
                // always counts as not empty.
                if(u.isReference)return ToReferenceXml(u, x);
                // Stays false unless at least one field or group entry is written; UpdateItem uses
                // this to skip sending.
                bool notEmpty = false;
                x.WriteStartElement("Project");

                    x.WriteStartElement("ID");
                    x.WriteValue(u.ID);
                    x.WriteEndElement();
                if(u.m_Name_changed)
                {
                    notEmpty = true;
                    x.WriteStartElement("Name");
                    x.WriteValue(u.Name);
                    x.WriteEndElement();
                }
                    // Owner is sent when it was replaced or when the owner object itself has
                    // unsaved changes, so edits to a shared User go out with the project.
                    if(u.m_Owner_changed || (u.Owner != null && u.Owner.Changed) )
                    {
                        // The caller passes "Owner" to stop a back-pointer from being written
                        // again inside itself, which would recurse without end.
                        if(omitAttribute != "Owner")
                        {
                        notEmpty = true;
                        x.WriteStartElement("Owner");
                        User.UserConverter.ToXml(u.Owner, x,  null);
                        x.WriteEndElement();
                        }
                    }
                if(u.m_CreationTime_changed)
                {
                    notEmpty = true;
                    x.WriteStartElement("CreationTime");
                    x.WriteValue(Helper.DateTimeToStr(u.CreationTime));
                    x.WriteEndElement();
                }
                if(u.m_Description_changed)
                {
                    notEmpty = true;
                    x.WriteStartElement("Description");
                    x.WriteValue(u.Description);
                    x.WriteEndElement();
                }
                
                // Groups is always written, even empty; Removed, Items and Added appear only when
                // their lists have entries.
                x.WriteStartElement("Groups");
                List<ProjectGroup> removed = u.Groups.GetRemovedItems();
                if(removed.Count > 0)
                {
                
                    
                    x.WriteStartElement("Removed");
                    
                    foreach(ProjectGroup item in removed)
                    {
                        notEmpty = true;
                        // Removed groups are sent as references, since the server needs only their
                        // IDs.
                        ProjectGroup.ProjectGroupConverter.ToReferenceXml(item, x);    
                    }
                    
                    x.WriteEndElement();
                }
                
                    // Only existing groups with their own changes are written under Items; an
                    // Items element is still opened when the list is non-empty but nothing in it
                    // changed.
                    List<ProjectGroup> changedList = u.Groups.GetItems();
                    
                    if(changedList.Count > 0)
                    {
                        x.WriteStartElement("Items");
                        foreach(ProjectGroup item in changedList)
                        {
                            if(item.Changed)
                            {
                                notEmpty = true;
                                // "Project" is passed so each group does not write this project
                                // back inside itself.
                                ProjectGroup.ProjectGroupConverter.ToXml(item, x, "Project");    
                            }
                        }
                        
                        x.WriteEndElement();
                    }
                
                List<ProjectGroup> added = u.Groups.GetAddedItems();
                if(added.Count > 0)
                {
                
                    
                    x.WriteStartElement("Added");
                    
                    foreach(ProjectGroup item in added)
                    {
                        notEmpty = true;
                        // New groups are written in full, except their Project, which the
                        // enclosing element already gives.
                        ProjectGroup.ProjectGroupConverter.ToXml(item, x, "Project");    
                    }
                    
                    x.WriteEndElement();
                }
                
                // First end closes Groups, second closes Project.
                x.WriteEndElement();
                x.WriteEndElement();
                return notEmpty;
            }
            /// <summary>
            /// Creates a new item based on the xml passed in.
            /// </summary>
            /// <param name="x"></param>
            /// <returns></returns>
            public static Project FromXml(XmlNode x)
            {
                
                if(x == null) return null;
                if(x.Name.Equals("Project") )
                {
                    Project u = new Project();
                    // ID, Name, Owner, CreationTime and Description must all be present; a missing
                    // element gives a null reference and throws.
                    u.ID = int.Parse(x["ID"].InnerText);
                    
                    u.m_Name = x["Name"].InnerText;
                    u.m_Name_changed = false;
                    // Owner's first child holds the nested User or its reference.
                    u.m_Owner = User.UserConverter.FromXml(x["Owner"].FirstChild);
                    u.m_Owner_changed = false;
                    
                    u.m_CreationTime = Helper.ParseDateTime(x["CreationTime"].InnerText);
                    u.m_CreationTime_changed = false;
                    
                    u.m_Description = x["Description"].InnerText;
                    u.m_Description_changed = false;
                    
                    
                        // Groups is optional: when absent the list stays the empty one made by the
                        // constructor.
                        if(x["Groups"] != null)
                        {
                            List<ProjectGroup> Groups = new List<ProjectGroup>();
                            foreach(XmlNode subItem in x["Groups"].ChildNodes)
                            {
                                ProjectGroup item = ProjectGroup.ProjectGroupConverter.FromXml(subItem);
                                // Each group is pointed at this parent without marking it changed,
                                // so a fresh read reports no changes.
                                item.SetProject(u, false);
                                Groups.Add(item);
                            }
                            // A new SList built from the items is taken as the unchanged state,
                            // with nothing added or removed.
                            u.Groups = new SList<ProjectGroup>(Groups);
                        }
                    
                    u.isReference = false;
                    return u;
                }
                else if( x.Name.Equals("ProjectReference"))
                {
                    Project u = new Project();
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                // Any element other than Project or ProjectReference is rejected.
                throw new Exception("XML Error");
    
            }
            /// <summary>
            /// Updates the provided instance with data from the XML.
            /// </summary>
            /// <param name="u"></param>
            /// <param name="x"></param>
            /// <returns></returns>
            public static Project FromXml(Project u, XmlNode x)
            {           
                if(x == null) return null;
                // With no instance to fill, this falls back to building a new one.
                if(u == null) return FromXml(x);
                if(x.Name.Equals("Project") )
                {
                    u.ID = int.Parse(x["ID"].InnerText);
                    
                    u.m_Name = x["Name"].InnerText;
                    u.m_Name_changed = false;
                    // The existing Owner object is filled in place where possible, keeping
                    // references held elsewhere valid.
                    u.m_Owner = User.UserConverter.FromXml(u.m_Owner, x["Owner"].FirstChild);
                    u.m_Owner_changed = false;
                    
                    u.m_CreationTime = Helper.ParseDateTime(x["CreationTime"].InnerText);
                    u.m_CreationTime_changed = false;
                    
                    u.m_Description = x["Description"].InnerText;
                    u.m_Description_changed = false;
                    
                    
                        if(x["Groups"] != null)
                        {
                            List<ProjectGroup> Groups = new List<ProjectGroup>();
                            foreach(XmlNode subItem in x["Groups"].ChildNodes)
                            {
                                ProjectGroup item = ProjectGroup.ProjectGroupConverter.FromXml(subItem);
                                item.SetProject(u, false);
                                Groups.Add(item);
                            }
                            // Groups are rebuilt as new objects; group instances held before the
                            // call are no longer in the list.
                            u.Groups = new SList<ProjectGroup>(Groups);
                        }
                    
                    u.isReference = false;
                    return u;
                }
                else if( x.Name.Equals("ProjectReference"))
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
        /// Fetches projects; each flag asks the server to also fill in one related field in the
        /// reply.
        /// </summary>
        public class ProjectQuery
        {
            
            
            
            public bool Project_Owner;
            public bool User_Company;
            public bool User_Networks;
            public bool Network_User;
            public bool Project_Groups;
            public bool ProjectGroup_Project;
            public Project Execute(int ID)
            {
                TextWriter buffer = new StringWriter();
                XmlTextWriter xml = new XmlTextWriter(buffer);
                xml.WriteStartDocument();
                    xml.WriteStartElement("Get");

                        xml.WriteStartElement("ProjectReference");
                        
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
                    return ProjectConverter.FromXml(doc.DocumentElement.FirstChild);
            }
            /// <summary>
            /// Fetches every project; each child of the reply root becomes one item, and a child
            /// that is neither Project nor ProjectReference throws.
            /// </summary>
            public List<Project> Execute()
            {
                TextWriter buffer = new StringWriter();
                XmlTextWriter xml = new XmlTextWriter(buffer);
                xml.WriteStartDocument();
                    xml.WriteStartElement("Get");

                        xml.WriteStartElement("Project");
                        
                        WriteFollow(xml);
                        
                        xml.WriteEndElement();
                    xml.WriteEndElement();
                MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, buffer.ToString());
                
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
                
                    List<Project> items = new List<Project>();
                    foreach(XmlNode x in doc.DocumentElement.ChildNodes)
                    {
                        items.Add(ProjectConverter.FromXml(x));
                    }
                    return items;
            }
            /// <summary>
            /// Each set flag is written as an empty element named after it; unset flags write
            /// nothing.
            /// </summary>
            public void WriteFollow(XmlTextWriter xmlWriter)
            {
                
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
                    if(ProjectGroup_Project)
                    {
                        xmlWriter.WriteStartElement("ProjectGroup_Project");
                        xmlWriter.WriteEndElement();
                    }
                
            }
        }
    }
}
