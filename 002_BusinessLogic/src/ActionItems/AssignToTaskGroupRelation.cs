/*
 * Link object that pairs one AssignToTask with one ProjectGroup and is identified by that pair,
 * not by an ID of its own. The relation can be created, deleted and queried on the message server
 * through the same XML request and reply pattern as the other items. Its Changed is always false,
 * so the link itself is never reported as modified. In both the full and the reference form, the
 * two ends are written as references inside AssignToTask and Group field elements. Reading XML
 * back rebuilds or updates those ends through the AssignToTask and ProjectGroup converters.
 */
namespace BusinessLogic.ActionItems
{
    using System.Collections.Generic;
    using System.Xml;
    using VelneZa.MessageCompClient;

    /// <summary>
    /// Relation between AssignToTask and ProjectGroup
    /// </summary>
    public class AssignToTaskGroupRelation 
    {
        /// <summary>
        /// Setting this through the property and through SetAssignToTask has the same effect,
        /// because the relation keeps no change flags.
        /// </summary>
        public AssignToTask AssignToTask { get; set; }
        public void SetAssignToTask(AssignToTask value, bool changed = true)
        {
            this.AssignToTask = value;
        }
        
        /// <summary>
        /// The group end of the pair. It is serialized as a ProjectGroup reference.
        /// </summary>
        public BusinessLogic.Project.ProjectGroup Group { get; set; }
        public void SetGroup(BusinessLogic.Project.ProjectGroup value, bool changed = true)
        {
            this.Group = value;
        }
        /// <summary>
        /// Specifies wether only a reference is send.
        /// </summary>
        public bool isReference { get; set; }

        /// <summary>
        /// Check wether the datagraph (c) has been changed compared to the original.
        /// Relation is untouchable
        /// </summary>
        public virtual bool Changed 
        {
            get 
            {
                
                // A relation cannot be edited, only created or deleted, so this always returns
                // false.
                return false;
            }
        }

        /// <summary>
        /// Gets a instance referencing this instance.
        /// </summary>
        public virtual AssignToTaskGroupRelation GetReference()
        {
            // Unlike GetReference on AssignToTask, this copies the same two linked objects into
            // the new instance, because the pair is the relation's identity.
            AssignToTaskGroupRelation retValue = new AssignToTaskGroupRelation();
            retValue.AssignToTask = this.AssignToTask;
            retValue.Group = this.Group;
            retValue.isReference = true;
            return retValue;

        }

        /// <summary>
        /// Determines wether the item list (list) has been changed.
        /// </summary>
        public static bool ListChanged(SList<AssignToTaskGroupRelation> list)
        {
            // Because every item's Changed is false, the loop never returns true. The result is
            // whatever SList.Changed reports for the list itself.
            if (list.Changed())
                return true;
            foreach (AssignToTaskGroupRelation item in list.GetItems())
                if (item.Changed)
                    return true;
            return false;
        }

        /// <summary>
        /// Create a new item on the mc server
        /// </summary>
        public static void CreateItem(AssignToTaskGroupRelation item)
        {
            // Sends the relation in a Create element. The two ends are written as references only.
            System.IO.TextWriter writer = new System.IO.StringWriter();
           System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(writer);
           xmlWriter.WriteStartDocument(); // need to be called to start the document
           xmlWriter.WriteStartElement("Create");
           AssignToTaskGroupRelationConverter.ToXml(item, xmlWriter);
           xmlWriter.WriteEndElement();
           MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT,writer.ToString());
           XmlDocument doc = new XmlDocument();
           doc.XmlResolver = null;
           doc.LoadXml(response.ReturnStr);
           // Merges the first child of the reply root into item. With a full relation element, the
           // existing linked objects are updated in place. With a reference element, they are
           // replaced by new instances.
           AssignToTaskGroupRelationConverter.FromXml(item,doc.DocumentElement.FirstChild);
        }


        /// <summary>
        /// Delete item on mc server
        /// </summary>
        public static void DeleteItem(AssignToTaskGroupRelation item)
        {
            System.IO.TextWriter writer = new System.IO.StringWriter();
           System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(writer);
           xmlWriter.WriteStartDocument(); // need to be called to start the document
           xmlWriter.WriteStartElement("Delete");
           // Delete sends the reference form: both ends as their own references.
           AssignToTaskGroupRelationConverter.ToReferenceXml(item, xmlWriter);
           xmlWriter.WriteEndElement();
            MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            // The reply is parsed only. If it is not well-formed, LoadXml throws, and nothing is
            // applied to item.
            doc.LoadXml(response.ReturnStr);
        }


        /// <summary>
        /// Query to retrieve data from MC-server
        /// </summary>
        public class AssignToTaskGroupRelationQuery
        {


            /// <summary>
            /// Retrieve single entry from server based on ID
            /// </summary>
            public AssignToTaskGroupRelation Execute( AssignToTask AssignToTask, BusinessLogic.Project.ProjectGroup Group)
            {
                // Addresses one relation by its two ends. For example, AssignToTask 3 with
                // ProjectGroup 8 gives Get > AssignToTaskGroupRelationReference > (AssignToTask >
                // reference with ID 3, Group > reference of group 8).
                System.IO.TextWriter writer = new System.IO.StringWriter();
                System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(writer);
                xmlWriter.WriteStartDocument(); // need to be called to start the document
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("AssignToTaskGroupRelationReference");
                this.WriteFollow(xmlWriter);
                xmlWriter.WriteStartElement("AssignToTask");
                // A null AssignToTask or Group argument makes the reference converter write
                // nothing, which leaves an empty field element.
                ActionItems.AssignToTask.AssignToTaskConverter.ToReferenceXml(AssignToTask, xmlWriter);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("Group");
                BusinessLogic.Project.ProjectGroup.ProjectGroupConverter.ToReferenceXml(Group, xmlWriter);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
                // The first child of the reply root is parsed into a new relation. It is null when
                // the root has no child.
                return AssignToTaskGroupRelationConverter.FromXml(doc.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Retrieve all available entries from server
            /// </summary>
            public List<AssignToTaskGroupRelation> Execute()
            {
                 System.IO.TextWriter writer = new System.IO.StringWriter();
                System.Xml.XmlTextWriter xmlWriter = new System.Xml.XmlTextWriter(writer);
                xmlWriter.WriteStartDocument(); // need to be called to start the document
                xmlWriter.WriteStartElement("Get");
                // Asks for every relation. There are no filter elements, since WriteFollow adds
                // nothing.
                xmlWriter.WriteStartElement("AssignToTaskGroupRelation");
                this.WriteFollow(xmlWriter);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                MessageCompResponse response = VelneZa.SimpleInterface.GetMessageCompObject().ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, writer.ToString());
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.LoadXml(response.ReturnStr);
                List<AssignToTaskGroupRelation> retValue = new List<AssignToTaskGroupRelation>();
                foreach (XmlNode xmlItem in doc.DocumentElement.ChildNodes)
                        retValue.Add(AssignToTaskGroupRelationConverter.FromXml(xmlItem));
                return retValue;
            }
            #region Auxilliary class methodes
            /// <summary>
            /// Has no follow options to write, so both Execute methods send requests without follow
            /// elements.
            /// </summary>
            public void WriteFollow(System.Xml.XmlTextWriter xmlWriter)
            {
            }
            #endregion Auxilliary class methodes

        }


        /// <summary>
        /// Encapsulates methods for serialization and deserialization.
        /// </summary>
        public class AssignToTaskGroupRelationConverter
        {
            #region To XML
            /// <summary>
            /// Serialize to reference only
            /// </summary>
            public static bool ToReferenceXml(AssignToTaskGroupRelation u, System.Xml.XmlWriter x)
            {
                // A null relation writes nothing and reports true.
                if (u == null)
                    return true;

                x.WriteStartElement("AssignToTaskGroupRelationReference");
                x.WriteStartElement("AssignToTask");
                // Each linked object is written as its reference inside its field element.
                ActionItems.AssignToTask.AssignToTaskConverter.ToReferenceXml(u.AssignToTask, x);
                x.WriteEndElement();
                x.WriteStartElement("Group");
                Project.ProjectGroup.ProjectGroupConverter.ToReferenceXml(u.Group, x);
                x.WriteEndElement();
                x.WriteEndElement();
                return true;
            }

            /// <summary>
            /// Serializes the current instance using an XmlWriter. 
            /// </summary>
            public static bool ToXml(AssignToTaskGroupRelation u, System.Xml.XmlWriter x, string omitAttribute = null)
            {
                // Null writes nothing and returns true. Reference instances go through
                // ToReferenceXml and also return true.
                if (u == null)
                    return true;
                if (u.isReference)
                    return ToReferenceXml(u, x);
                // Never set to true afterwards, so a full relation always returns false, even
                // though its element is written.
                bool retValue = false;
                x.WriteStartElement("AssignToTaskGroupRelation");
              x.WriteStartElement("AssignToTask");
              // The full form also writes the AssignToTask end only as a reference, not its
              // values.
              ActionItems.AssignToTask.AssignToTaskConverter.ToReferenceXml(u.AssignToTask, x);
              x.WriteEndElement();
              x.WriteStartElement("Group");
              Project.ProjectGroup.ProjectGroupConverter.ToReferenceXml(u.Group, x);
              x.WriteEndElement();
              x.WriteEndElement();
                return retValue;
            }

            #endregion
            #region From XML
            /// <summary>
            /// Deserialization : uses the XML to return an instance (inverse from ToXML()).
            /// </summary>
            public static AssignToTaskGroupRelation FromXml(System.Xml.XmlNode x)
           {    
                if (x == null)
                    return null;

                // Each end is read from the first child of its field element. A reference child
                // gives an ID-only AssignToTask through the AssignToTask converter.
                if (x.Name.Equals("AssignToTaskGroupRelation"))
                {
                    return new AssignToTaskGroupRelation()
                    {

                        AssignToTask = ActionItems.AssignToTask.AssignToTaskConverter.FromXml(x["AssignToTask"].FirstChild), 

                        Group = Project.ProjectGroup.ProjectGroupConverter.FromXml(x["Group"].FirstChild), 

                    isReference = false};
               }
               // The reference form holds the linked references inside the same field elements.
               if (x.Name.Equals("AssignToTaskGroupRelationReference"))
               {
                   return new AssignToTaskGroupRelation()
                {

                    AssignToTask = ActionItems.AssignToTask.AssignToTaskConverter.FromXml(x["AssignToTask"].FirstChild), 

                    Group = Project.ProjectGroup.ProjectGroupConverter.FromXml(x["Group"].FirstChild), 

                    isReference = true};
               }
                else
                    throw new System.Exception("XML Error");
           }


           /// <summary>
           /// Deserialization : Use information in XmlNode to update instance (inverse from ToXML()).
           /// </summary>
           public static AssignToTaskGroupRelation FromXml(AssignToTaskGroupRelation u, System.Xml.XmlNode x)
           {
                if (x == null)
                    return null;
                if (u == null)
                        return FromXml(x);

                // Updates the existing linked objects in place through the updating converters and
                // discards their return values, so u keeps its current AssignToTask and Group
                // instances.
                if (x.Name.Equals("AssignToTaskGroupRelation"))
                {
                ActionItems.AssignToTask.AssignToTaskConverter.FromXml(u.AssignToTask, x["AssignToTask"].FirstChild);

                Project.ProjectGroup.ProjectGroupConverter.FromXml(u.Group, x["Group"].FirstChild);

                // Clears the reference mark, so a later ToXml writes the full element.
                u.isReference = false;
                   return u;
               }
               else if (x.Name.Equals("AssignToTaskGroupRelationReference"))
               {
                   // The reference form replaces the linked objects with new instances built from
                   // the field elements.
                   u.AssignToTask = ActionItems.AssignToTask.AssignToTaskConverter.FromXml(x["AssignToTask"].FirstChild);

                   u.Group = Project.ProjectGroup.ProjectGroupConverter.FromXml(x["Group"].FirstChild);

                    // Marks u as a reference, so ToXml will write it through ToReferenceXml.
                    u.isReference = true;
                   return u;
               }
               else
                   throw new System.Exception(x.InnerText);
          }

            #endregion
        }
    }
}
