/*
 * Keeps a search record in memory with a dirty flag for each field, and moves it to and from a
 * remote message service as XML. Property setters raise the flags. The Changed property and
 * ListChanged read them. SearchConverter writes only flagged fields, or just the ID for a
 * reference, and its FromXml overloads rebuild or refresh a record and clear every flag.
 * CreateItem, UpdateItem and DeleteItem wrap converter output in a Create, Update or Delete
 * element and send it; create and update load the reply back into the same object. SearchQuery
 * builds Get requests whose empty child elements pick which related data the reply carries.
 */
using System;
using System.Xml;
using System.Collections.Generic;
using VelneZa;

namespace BusinessLogic
{
    /// <summary>
    /// Each data field has a protected backing field and a matching _changed flag. The public
    /// setter always raises the flag, so assigning the value a field already holds still counts as
    /// a change. A record built by SearchConverter.FromXml starts with every flag false.
    /// </summary>
    public class Search
    {
        /// <summary>
        /// Leaves ID at 0, isReference false, every flag false and every field at its default, so a
        /// new instance reports Changed as false until a setter runs.
        /// </summary>
        public Search()
        {
        }

        #region RECORD DATA

        /// <summary>
        /// The setter is protected, so only code inside this class sets the ID, for example the
        /// FromXml overloads and GetReference. No flag tracks the ID, and ToXml writes it on every
        /// call.
        /// </summary>
        public int ID { get; protected set; }
        /// <summary>
        /// When true, ToXml writes only a SearchReference element with the ID and ignores all field
        /// flags. FromXml sets this to true when it reads a SearchReference element and to false
        /// when it reads a Search element.
        /// </summary>
        public bool isReference { get; set; }

        // Name
        protected string m_Name;
        /// <summary>
        /// Raised by the Name setter and cleared only when a FromXml overload reloads the record.
        /// ToXml emits the Name element only while this is true, and the same pattern repeats for
        /// every field below.
        /// </summary>
        protected bool m_Name_changed;
        public string Name
        {
            get { return m_Name; }
            set 
            {  m_Name = value; 
                m_Name_changed = true;
            }
        }

        //Created
        protected DateTime m_Created;
        protected bool m_Created_changed;
        public DateTime Created
        {
            get { return m_Created; }
            set 
            {  m_Created = value; 
                m_Created_changed = true;
            }
        }

        //LastModified
        protected DateTime m_LastModified;
        protected bool m_LastModified_changed;
        public DateTime LastModified
        {
            get { return m_LastModified; }
            set 
            {  m_LastModified = value; 
                m_LastModified_changed = true;
            }
        }

        //Owner
        protected User m_Owner;
        protected bool m_Owner_changed;
        public User Owner
        {
            get { return m_Owner; }
            set 
            {  m_Owner = value; 
                m_Owner_changed = true;
            }
        }
        /// <summary>
        /// Unlike the Owner setter, lets the caller choose the flag. Passing false stores the user
        /// without queuing it for ToXml, and it also clears a change queued earlier. The owner is
        /// then still written if the User itself reports Changed.
        /// </summary>
        public void SetOwner( User value, bool changed = true )
        {
            this.m_Owner = value;
            this.m_Owner_changed = changed;
        }

        //SearchXml
        protected string m_SearchXml;
        protected bool m_SearchXml_changed;
        public string SearchXml
        {
            get { return m_SearchXml; }
            set 
            {  m_SearchXml = value; 
                m_SearchXml_changed = true;
            }
        }

        //LastModifiedUser
        protected User m_LastModifiedUser;
        protected bool m_LastModifiedUser_changed;
        public User LastModifiedUser
        {
            get { return m_LastModifiedUser; }
            set 
            {  m_LastModifiedUser = value; 
                m_LastModifiedUser_changed = true;
            }
        }
        /// <summary>
        /// Same as SetOwner, for the last-modifying user. With changed false, ToXml still sends
        /// this user when the User object reports its own Changed.
        /// </summary>
        public void SetLastModifiedUser( User value, bool changed = true )
        {
            this.m_LastModifiedUser = value;
            this.m_LastModifiedUser_changed = changed;
        }

        //Action
        protected ActionItems.Action m_Action;
        protected bool m_Action_changed;
        public ActionItems.Action Action
        {
            get { return m_Action; }
            set 
            {  m_Action = value; 
                m_Action_changed = true;
            }
        }
        /// <summary>
        /// Same as SetOwner, for the action. With changed false, ToXml writes the Action element
        /// only when the action itself reports Changed.
        /// </summary>
        public void SetAction( ActionItems.Action value, bool changed = true )
        {
            this.m_Action = value;
            this.m_Action_changed = changed;
        }

        //ISNEWXML
        protected bool m_ISNEWXML;
        protected bool m_ISNEWXML_changed;
        /// <summary>
        /// ToXml writes this and the two other boolean fields below as the strings "1" or "0", and
        /// FromXml reads them back through Helper.ParseBool.
        /// </summary>
        public bool ISNEWXML
        {
            get { return m_ISNEWXML; }
            set 
            {  m_ISNEWXML = value; 
                m_ISNEWXML_changed = true;
            }
        }

        //ISVISIBLE
        protected bool m_ISVISIBLE;
        protected bool m_ISVISIBLE_changed;
        public bool ISVISIBLE
        {
            get { return m_ISVISIBLE; }
            set 
            {  m_ISVISIBLE = value; 
                m_ISVISIBLE_changed = true;
            }
        }

        //WHOLEFAM
        protected bool m_WHOLEFAM;
        protected bool m_WHOLEFAM_changed;
        public bool WHOLEFAM
        {
            get { return m_WHOLEFAM; }
            set 
            {  m_WHOLEFAM = value; 
                m_WHOLEFAM_changed = true;
            }
        }

        //ResultSetName
        protected string m_ResultSetName;
        protected bool m_ResultSetName_changed;
        public string ResultSetName
        {
            get { return m_ResultSetName; }
            set 
            {  m_ResultSetName = value; 
                m_ResultSetName_changed = true;
            }
        }

        //CITOPTIONS
        protected string m_CITOPTIONS;
        protected bool m_CITOPTIONS_changed;
        public string CITOPTIONS
        {
            get { return m_CITOPTIONS; }
            set 
            {  m_CITOPTIONS = value; 
                m_CITOPTIONS_changed = true;
            }
        }

        #endregion

        #region DATABASE ACCESS

        /// <summary>
        /// True as soon as any of the twelve own flags is set. It does not look inside Owner,
        /// LastModifiedUser or Action. A record can therefore report false here while ToXml still
        /// returns true, because ToXml also sends a nested user or action whose own Changed is
        /// true.
        /// </summary>
        public virtual Boolean Changed
        {
            get
            {
                return m_Name_changed 
                    || m_Created_changed 
                    || m_LastModified_changed 
                    || m_Owner_changed 
                    || m_SearchXml_changed 
                    || m_LastModifiedUser_changed 
                    || m_Action_changed 
                    || m_ISNEWXML_changed 
                    || m_ISVISIBLE_changed 
                    || m_WHOLEFAM_changed 
                    || m_ResultSetName_changed 
                    || m_CITOPTIONS_changed 
                    ;
            }
        }
        /// <summary>
        /// Returns a fresh instance carrying only this ID, with isReference set. ToXml on it writes
        /// just the ID inside SearchReference. Its other fields stay at their defaults and its
        /// flags stay false, so it never sends field data.
        /// </summary>
        public virtual Search GetReference()
        {
            return new Search() { ID = this.ID, isReference = true };
        }

        /// <summary>
        /// Returns true if the list reports its own change through SList.Changed, or if any item's
        /// Changed is true, and it stops at the first hit. An empty list that reports no change
        /// returns false. Because it uses item.Changed, a change that lives only inside an item's
        /// nested user or action is not seen here.
        /// </summary>
        public static bool ListChanged(SList<Search> list)
        {
            if (list.Changed()) return true;
            foreach (Search item in list.GetItems())
            {
                if (item.Changed) return true;
            }
            return false;
        }

        

        #region DATABASE ACTIONS

        /// <summary>
        /// Nested inside Search so that it can read and write the protected backing fields and
        /// flags directly. FromXml assigns fields without going through the setters, so loading
        /// data never raises a flag.
        /// </summary>
        public class SearchConverter
        {

            /// <summary>
            /// A null record writes nothing and still returns true. Otherwise, with ID 42, it
            /// writes &lt;SearchReference&gt;&lt;ID&gt;42&lt;/ID&gt;&lt;/SearchReference&gt;. It
            /// returns true in every case, so its result does not tell the caller whether anything
            /// was written.
            /// </summary>
            public static bool ToReferenceXml(Search u, XmlWriter x)
            {
                if (u == null) return true;
                x.WriteStartElement("SearchReference");
                x.WriteStartElement("ID"); x.WriteValue(u.ID); x.WriteEndElement(); //ID
                x.WriteEndElement();
                return true;
            }

            /// <summary>
            /// The return value says whether any field element was written, and UpdateItem relies
            /// on it to skip sending. A null record writes nothing and returns true, and a
            /// reference returns true through ToReferenceXml. omitAttribute is compared as an exact
            /// string against "Owner", "LastModifiedUser" and "Action" to leave that one element
            /// out; null or any other value omits nothing.
            /// </summary>
            public static bool ToXml(Search u, XmlWriter x, string omitAttribute = null)
            {
                if (u == null)  return true;
                if (u.isReference)
                {
                    return ToReferenceXml(u, x);
                }

                bool somethingChanged = false;
                // The Search element and the ID are written even when no flag is set, and in that
                // case the method returns false. Example: ID 7, with Name set and ISVISIBLE set to
                // true, gives <Search><ID>7</ID><Name>…</Name><ISVISIBLE>1</ISVISIBLE></Search>
                // and returns true. Elements always appear in this fixed field order.
                x.WriteStartElement("Search");
                x.WriteStartElement("ID"); x.WriteValue(u.ID); x.WriteEndElement(); //ID
                //Name
                if (u.m_Name_changed)
                {
                    somethingChanged = true;
                    x.WriteStartElement("Name");
                    x.WriteValue(u.Name);
                    x.WriteEndElement();
                }
                //Created
                if (u.m_Created_changed)
                {
                    somethingChanged = true;
                    x.WriteStartElement("Created");
                    // Dates go out as text through Helper.DateTimeToStr, and FromXml reads them
                    // back with Helper.ParseDateTime. The two helpers must agree on the format, or
                    // a round trip changes or rejects the value.
                    x.WriteValue(Helper.DateTimeToStr(u.Created));
                    x.WriteEndElement();
                }
                //LastModified
                if (u.m_LastModified_changed)
                {
                    somethingChanged = true;
                    x.WriteStartElement("LastModified");
                    x.WriteValue(Helper.DateTimeToStr(u.LastModified));
                    x.WriteEndElement();
                }
                //Owner
                if ((u.m_Owner_changed || (u.Owner != null && u.Owner.Changed)) && (omitAttribute != "Owner"))
                {
                    // Reached when Owner was reassigned, or when the current User reports its own
                    // Changed, unless omitAttribute is "Owner". The User converter writes its own
                    // element inside the Owner wrapper. FromXml later reads that element back as
                    // the wrapper's first child.
                    somethingChanged = true;
                    x.WriteStartElement("Owner");
                    User.UserConverter.ToXml(u.Owner, x);
                    x.WriteEndElement();
                }
                //SearchXml
                if (u.m_SearchXml_changed)
                {
                    somethingChanged = true;
                    x.WriteStartElement("SearchXml");
                    x.WriteValue(u.SearchXml);
                    x.WriteEndElement();
                }
                //LastModifiedUser
                if ((u.m_LastModifiedUser_changed || (u.LastModifiedUser != null && u.LastModifiedUser.Changed)) && (omitAttribute != "LastModifiedUser"))
                {
                    // Same rule as Owner: sent when reassigned or when the user itself has
                    // changed, unless omitAttribute is "LastModifiedUser".
                    somethingChanged = true;
                    x.WriteStartElement("LastModifiedUser");
                    User.UserConverter.ToXml(u.LastModifiedUser, x);
                    x.WriteEndElement();
                }
                //Action
                if ((u.m_Action_changed || (u.Action != null && u.Action.Changed)) && (omitAttribute != "Action"))
                {
                    // Sent when reassigned or when the action reports Changed, unless
                    // omitAttribute is "Action". The action converter writes its element inside
                    // the Action wrapper.
                    somethingChanged = true;
                    x.WriteStartElement("Action");
                    ActionItems.Action.ActionConverter.ToXml(u.Action, x);
                    x.WriteEndElement();
                }
                //ISNEWXML
                if (u.m_ISNEWXML_changed)
                {
                    somethingChanged = true;
                    x.WriteStartElement("ISNEWXML");
                    // Writes the literal strings "1" and "0" rather than passing the bool to
                    // WriteValue, which would produce "true" or "false".
                    if (u.ISNEWXML) x.WriteValue("1"); else x.WriteValue("0");
                    x.WriteEndElement();
                }
                //ISVISIBLE
                if (u.m_ISVISIBLE_changed)
                {
                    somethingChanged = true;
                    x.WriteStartElement("ISVISIBLE");
                    if (u.ISVISIBLE) x.WriteValue("1"); else x.WriteValue("0");
                    x.WriteEndElement();
                }
                //WHOLEFAM
                if (u.m_WHOLEFAM_changed)
                {
                    somethingChanged = true;
                    x.WriteStartElement("WHOLEFAM");
                    if (u.WHOLEFAM) x.WriteValue("1"); else x.WriteValue("0");
                    x.WriteEndElement();
                }
                //ResultSetName
                if (u.m_ResultSetName_changed)
                {
                    somethingChanged = true;
                    x.WriteStartElement("ResultSetName");
                    x.WriteValue(u.ResultSetName);
                    x.WriteEndElement();
                }
                //CITOPTIONS
                if (u.m_CITOPTIONS_changed)
                {
                    somethingChanged = true;
                    x.WriteStartElement("CITOPTIONS");
                    x.WriteValue(u.CITOPTIONS);
                    x.WriteEndElement();
                }

                // Closes the Search element on every non-reference path, so callers can keep
                // writing after it whether or not anything changed.
                x.WriteEndElement();
                return somethingChanged;
            }

            /// <summary>
            /// Making a new Search from xml element.
            /// </summary>
            /// <param name="x">The xml element</param>
            /// <returns>Created Search</returns>
            public static Search FromXml(XmlNode x)
            {
                // A null node gives a null record. A caller that passes a missing FirstChild
                // therefore gets null back instead of an exception.
                if (x == null) return null;
                // A full element must contain every child from ID through CITOPTIONS. The XmlNode
                // indexer returns null for an absent child, and reading InnerText on it then
                // throws. The ID must parse as an Int32, or Int32.Parse throws.
                if (x.Name.Equals("Search"))
                {
                    // All flags start false, so the new record reports Changed as false. Owner,
                    // LastModifiedUser and Action are built from the first child of their wrapper
                    // elements, matching how ToXml nests the converter output for each.
                    Search u = new Search
                    {
                        ID = Int32.Parse(x["ID"].InnerText),
                        //Name
                        m_Name = x["Name"].InnerText,
                        m_Name_changed = false,
                        //Created
                        m_Created = Helper.ParseDateTime(x["Created"].InnerText),
                        m_Created_changed = false,
                        //LastModified
                        m_LastModified = Helper.ParseDateTime(x["LastModified"].InnerText),
                        m_LastModified_changed = false,
                        //Owner
                        m_Owner = User.UserConverter.FromXml(x["Owner"].FirstChild),
                        m_Owner_changed = false,
                        //SearchXml
                        m_SearchXml = x["SearchXml"].InnerText,
                        m_SearchXml_changed = false,
                        //LastModifiedUser
                        m_LastModifiedUser = User.UserConverter.FromXml(x["LastModifiedUser"].FirstChild),
                        m_LastModifiedUser_changed = false,
                        //Action
                        m_Action = ActionItems.Action.ActionConverter.FromXml(x["Action"].FirstChild),
                        m_Action_changed = false,
                        //ISNEWXML
                        m_ISNEWXML = Helper.ParseBool(x["ISNEWXML"].InnerText),
                        m_ISNEWXML_changed = false,
                        //ISVISIBLE
                        m_ISVISIBLE = Helper.ParseBool(x["ISVISIBLE"].InnerText),
                        m_ISVISIBLE_changed = false,
                        //WHOLEFAM
                        m_WHOLEFAM = Helper.ParseBool(x["WHOLEFAM"].InnerText),
                        m_WHOLEFAM_changed = false,
                        //ResultSetName
                        m_ResultSetName = x["ResultSetName"].InnerText,
                        m_ResultSetName_changed = false,
                        //CITOPTIONS
                        m_CITOPTIONS = x["CITOPTIONS"].InnerText,
                        m_CITOPTIONS_changed = false,
                        isReference = false
                    };
                    return u;
                }
                // A reference element yields a record holding only the ID. Its other fields keep
                // their defaults and its flags stay false.
                if (x.Name.Equals("SearchReference"))
                {
                    return new Search() { ID = Int32.Parse(x["ID"].InnerText), isReference = true };
                }
                // Any other element name ends in a plain Exception with a fixed message.
                throw new System.Exception("XML Error");
            }

            /// <summary>
            /// Refreshes an existing record in place, so every holder of that object sees the
            /// values from the XML. Nested users and the action go through their converters'
            /// in-place overloads with the current instances. A null record falls back to building
            /// a new one.
            /// </summary>
            public static Search FromXml(Search u, XmlNode x)
            {
                if (x == null) return null;
                if (u == null) return FromXml(x);
                if (x.Name.Equals("Search"))
                {
                    // Overwrites every field and clears every flag, which drops any local edits
                    // not yet sent. It then marks the record as a full record, not a reference.
                    u.ID = Int32.Parse(x["ID"].InnerText);
                    u.m_Name = x["Name"].InnerText;
                    u.m_Name_changed = false;
                    u.m_Created = Helper.ParseDateTime(x["Created"].InnerText);
                    u.m_Created_changed = false;
                    u.m_LastModified = Helper.ParseDateTime(x["LastModified"].InnerText);
                    u.m_LastModified_changed = false;
                    u.m_Owner = User.UserConverter.FromXml(u.m_Owner, x["Owner"].FirstChild);
                    u.m_Owner_changed = false;
                    u.m_SearchXml = x["SearchXml"].InnerText;
                    u.m_SearchXml_changed = false;
                    u.m_LastModifiedUser = User.UserConverter.FromXml(u.m_LastModifiedUser, x["LastModifiedUser"].FirstChild);
                    u.m_LastModifiedUser_changed = false;
                    u.m_Action = ActionItems.Action.ActionConverter.FromXml(u.m_Action, x["Action"].FirstChild);
                    u.m_Action_changed = false;
                    u.m_ISNEWXML = Helper.ParseBool( x["ISNEWXML"].InnerText);
                    u.m_ISNEWXML_changed = false;
                    u.m_ISVISIBLE = Helper.ParseBool(x["ISVISIBLE"].InnerText);
                    u.m_ISVISIBLE_changed = false;
                    u.m_WHOLEFAM = Helper.ParseBool(x["WHOLEFAM"].InnerText);
                    u.m_WHOLEFAM_changed = false;
                    u.m_ResultSetName = x["ResultSetName"].InnerText;
                    u.m_ResultSetName_changed = false;
                    u.m_CITOPTIONS = x["CITOPTIONS"].InnerText;
                    u.m_CITOPTIONS_changed = false;
                    u.isReference = false;
                    return u;
                }
                // A reference element updates only the ID and sets isReference. The other fields
                // and their flags keep whatever they held before.
                if (x.Name.Equals("SearchReference"))
                {
                    u.ID = Int32.Parse( x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                // Unlike the other overload, the exception message here is the node's own text
                // content.
                throw new System.Exception(x.InnerText);
            }

            
        }

     

        /// <summary>
        /// Sends &lt;Create&gt;&lt;Search&gt;…&lt;/Search&gt;&lt;/Create&gt; holding the ID and the
        /// flagged fields, then parses the reply's ReturnStr. The first child of the reply's root
        /// element is loaded into the same item, which replaces its fields and clears its flags. A
        /// reply that is not well-formed XML makes LoadXml throw an XmlException.
        /// </summary>
        public static void CreateItem(Search item)
        {
            System.IO.TextWriter stringWriter = new System.IO.StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Create");

            // The return value is ignored here, so a create request goes out even when no field is
            // flagged. A null item leaves the Create element empty; the in-place FromXml then
            // builds a new record, and this method discards it.
            SearchConverter.ToXml(item, xmlWriter);

            xmlWriter.WriteEndElement();

            VelneZa.MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(response.ReturnStr);
            // The reply's first child must be a Search or SearchReference element, or FromXml
            // throws. If the root has no children, FromXml gets null and the item is left as it
            // was.
            SearchConverter.FromXml(item, doc.DocumentElement.FirstChild);
        }

        /// <summary>
        /// Builds &lt;Update&gt;&lt;Search&gt;…&lt;/Search&gt;&lt;/Update&gt; and sends it only
        /// when ToXml reports that some field or nested object changed. Otherwise nothing is sent,
        /// the half-written buffer is dropped, and the item keeps its state. Null items and
        /// references make ToXml return true, so they are always sent.
        /// </summary>
        public static void UpdateItem(Search item)
        {
            System.IO.TextWriter stringWriter = new System.IO.StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Update");

            if (SearchConverter.ToXml(item, xmlWriter))
            {
                xmlWriter.WriteEndElement();

                VelneZa.MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(response.ReturnStr);
                // Reloading from the reply clears every flag. Calling UpdateItem again with no new
                // edits therefore sends nothing.
                SearchConverter.FromXml(item, doc.DocumentElement.FirstChild);
            }
        }

        /// <summary>
        /// Sends only
        /// &lt;Delete&gt;&lt;SearchReference&gt;&lt;ID&gt;…&lt;/ID&gt;&lt;/SearchReference&gt;&lt;/Delete&gt;,
        /// whatever the flags say. A null item leaves the Delete element empty.
        /// </summary>
        public static void DeleteItem(Search item)
        {
            System.IO.TextWriter stringWriter = new System.IO.StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
            xmlWriter.WriteStartDocument();
            xmlWriter.WriteStartElement("Delete");
            SearchConverter.ToReferenceXml(item, xmlWriter);
            xmlWriter.WriteEndElement();

            // The reply is parsed but not applied, so the item itself is not modified. Parsing
            // still throws if ReturnStr is not well-formed XML.
            VelneZa.MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(response.ReturnStr);
        }

        #endregion // DATABASE ACTIONS

        #region REFERENCED BY QUERY

        /// <summary>
        /// Set the public flags, then call an Execute overload. Each flag that is true adds an
        /// empty element with the same name to the request. All flags default to false, so a new
        /// query asks for none. Execute does not change the flags, so the same query can be reused.
        /// </summary>
        public class SearchQuery
        {

            // Selection Statements
            public bool Search_Owner;
            public bool User_Company;
            public bool User_Networks;
            public bool Network_User;
            public bool Search_LastModifiedUser;
            public bool Search_Action;
            public bool Action_ActionItems;
            public bool ActionItem_Action;
            public bool AddDocCmt_Status;
            public bool AddDocCmt_Action;
            public bool AppendToResult_ResultSet;
            public bool AppendToResult_Action;
            public bool AssignToFolder_Folder;
            public bool Folder_Parent;
            public bool Folder_SubFolders;
            public bool Folder_Events;
            public bool TaskFolderEvent_Task;
            public bool Task_CreatedBy;
            public bool Task_LastModifiedBy;
            public bool Task_AvailableStatus;
            public bool Task_Process;
            public bool Process_Tasks;
            public bool Task_Events;
            public bool TaskFolderEvent_CmtStat;
            public bool TaskFolderEvent_Status;
            public bool TaskFolderEvent_Folder;
            public bool TaskFolderEvent_Action;
            public bool Task_Items;
            public bool TaskItem_Status;
            public bool Task_UserItems;
            public bool UserTaskItem_CreationUser;
            public bool UserTaskItem_LastModifiedUser;
            public bool UserTaskItem_Status;
            public bool Process_ResearchTasks;
            public bool ResearchTask_Process;
            public bool ResearchTask_LastModifiedUser;
            public bool ResearchTask_CreationUser;
            public bool AssignToFolder_Action;
            public bool AssignToTask_Task;
            public bool AssignToTask_InitialStatus;
            public bool AssignToTask_Groups;
            public bool ProjectGroup_Project;
            public bool Project_Owner;
            public bool Project_Groups;
            public bool AssignToTask_Action;
            public bool SendMail_MailTemplate;
            public bool SendMail_Action;
            public bool SendMailToUser_MailTemplate;
            public bool SendMailToUser_User;
            public bool SendMailToUser_Action;
            public bool SetAddField_Field;
            public bool SetAddField_Action;

            /// <summary>
            /// Example: with only Search_Owner set and ID 42, it sends
            /// &lt;Get&gt;&lt;SearchReference&gt;&lt;Search_Owner
            /// /&gt;&lt;ID&gt;42&lt;/ID&gt;&lt;/SearchReference&gt;&lt;/Get&gt;. The follow
            /// elements come before the ID element inside the reference.
            /// </summary>
            public Search Execute( int ID )
            {
                System.IO.TextWriter stringWriter = new System.IO.StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("SearchReference");                

                WriteFollow(xmlWriter);

                // The ID written here is the method's argument, and the SearchReference element
                // wraps both the follow elements and this ID.
                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();

                xmlWriter.WriteEndElement();

                // Sends the request text through ExecuteProcess and parses the reply's ReturnStr.
                // A reply that is not well-formed XML makes LoadXml throw an XmlException.
                VelneZa.MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(response.ReturnStr);
                // Converts only the first child of the reply's root. That child can be a full
                // Search or a SearchReference. An empty root gives null, and any other element
                // name throws.
                return SearchConverter.FromXml(doc.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Sends &lt;Get&gt;&lt;Search&gt;…&lt;/Search&gt;&lt;/Get&gt;, where the Search
            /// element holds only follow elements and no ID. The reply's root is expected to hold
            /// one element per record.
            /// </summary>
            public List<Search> Execute()
            {
                System.IO.TextWriter stringWriter = new System.IO.StringWriter();
                XmlTextWriter xmlWriter = new XmlTextWriter(stringWriter);
                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");
                xmlWriter.WriteStartElement("Search");

                WriteFollow(xmlWriter);

                xmlWriter.WriteEndElement();

                xmlWriter.WriteEndElement();

                VelneZa.MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, stringWriter.ToString());
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(response.ReturnStr);
                List<Search> rList = new List<Search>();
                // Each child node goes through FromXml, so a child that is neither Search nor
                // SearchReference throws and no list is returned. A root with no children gives an
                // empty list.
                foreach (XmlNode x in doc.DocumentElement.ChildNodes)
                {
                    rList.Add(SearchConverter.FromXml(x));
                }
                return rList;
            }

            /// <summary>
            /// Writes into whatever element is currently open on the writer. Callers must call it
            /// after opening the Search or SearchReference element and before closing it. The
            /// output order is fixed by this method, not by the order in which the flags were set.
            /// </summary>
            public void WriteFollow(XmlTextWriter xmlWriter)
            {

                //Follow Selection Statement
                if (Search_Owner)
                {
                    xmlWriter.WriteStartElement("Search_Owner");
                    xmlWriter.WriteEndElement();
                }
                if (User_Company)
                {
                    xmlWriter.WriteStartElement("User_Company");
                    xmlWriter.WriteEndElement();
                }
                if (User_Networks)
                {
                    xmlWriter.WriteStartElement("User_Networks");
                    xmlWriter.WriteEndElement();
                }
                if (Network_User)
                {
                    xmlWriter.WriteStartElement("Network_User");
                    xmlWriter.WriteEndElement();
                }
                if (Search_LastModifiedUser)
                {
                    xmlWriter.WriteStartElement("Search_LastModifiedUser");
                    xmlWriter.WriteEndElement();
                }
                if (Search_Action)
                {
                    xmlWriter.WriteStartElement("Search_Action");
                    xmlWriter.WriteEndElement();
                }
                if (Action_ActionItems)
                {
                    xmlWriter.WriteStartElement("Action_ActionItems");
                    xmlWriter.WriteEndElement();
                }
                if (ActionItem_Action)
                {
                    xmlWriter.WriteStartElement("ActionItem_Action");
                    xmlWriter.WriteEndElement();
                }
                if (AddDocCmt_Status)
                {
                    xmlWriter.WriteStartElement("AddDocCmt_Status");
                    xmlWriter.WriteEndElement();
                }
                if (AddDocCmt_Action)
                {
                    xmlWriter.WriteStartElement("AddDocCmt_Action");
                    xmlWriter.WriteEndElement();
                }
                if (AppendToResult_ResultSet)
                {
                    xmlWriter.WriteStartElement("AppendToResult_ResultSet");
                    xmlWriter.WriteEndElement();
                }
                if (AppendToResult_Action)
                {
                    xmlWriter.WriteStartElement("AppendToResult_Action");
                    xmlWriter.WriteEndElement();
                }
                if (AssignToFolder_Folder)
                {
                    xmlWriter.WriteStartElement("AssignToFolder_Folder");
                    xmlWriter.WriteEndElement();
                }
                if (Folder_Parent)
                {
                    xmlWriter.WriteStartElement("Folder_Parent");
                    xmlWriter.WriteEndElement();
                }
                if (Folder_SubFolders)
                {
                    xmlWriter.WriteStartElement("Folder_SubFolders");
                    xmlWriter.WriteEndElement();
                }
                if (Folder_Events)
                {
                    xmlWriter.WriteStartElement("Folder_Events");
                    xmlWriter.WriteEndElement();
                }
                if (TaskFolderEvent_Task)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Task");
                    xmlWriter.WriteEndElement();
                }
                if (Task_CreatedBy)
                {
                    xmlWriter.WriteStartElement("Task_CreatedBy");
                    xmlWriter.WriteEndElement();
                }
                if (Task_LastModifiedBy)
                {
                    xmlWriter.WriteStartElement("Task_LastModifiedBy");
                    xmlWriter.WriteEndElement();
                }
                if (Task_AvailableStatus)
                {
                    xmlWriter.WriteStartElement("Task_AvailableStatus");
                    xmlWriter.WriteEndElement();
                }
                if (Task_Process)
                {
                    xmlWriter.WriteStartElement("Task_Process");
                    xmlWriter.WriteEndElement();
                }
                if (Process_Tasks)
                {
                    xmlWriter.WriteStartElement("Process_Tasks");
                    xmlWriter.WriteEndElement();
                }
                if (Task_Events)
                {
                    xmlWriter.WriteStartElement("Task_Events");
                    xmlWriter.WriteEndElement();
                }
                if (TaskFolderEvent_CmtStat)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_CmtStat");
                    xmlWriter.WriteEndElement();
                }
                if (TaskFolderEvent_Status)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Status");
                    xmlWriter.WriteEndElement();
                }
                if (TaskFolderEvent_Folder)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Folder");
                    xmlWriter.WriteEndElement();
                }
                if (TaskFolderEvent_Action)
                {
                    xmlWriter.WriteStartElement("TaskFolderEvent_Action");
                    xmlWriter.WriteEndElement();
                }
                if (Task_Items)
                {
                    xmlWriter.WriteStartElement("Task_Items");
                    xmlWriter.WriteEndElement();
                }
                if (TaskItem_Status)
                {
                    xmlWriter.WriteStartElement("TaskItem_Status");
                    xmlWriter.WriteEndElement();
                }
                if (Task_UserItems)
                {
                    xmlWriter.WriteStartElement("Task_UserItems");
                    xmlWriter.WriteEndElement();
                }
                if (UserTaskItem_CreationUser)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_CreationUser");
                    xmlWriter.WriteEndElement();
                }
                if (UserTaskItem_LastModifiedUser)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_LastModifiedUser");
                    xmlWriter.WriteEndElement();
                }
                if (UserTaskItem_Status)
                {
                    xmlWriter.WriteStartElement("UserTaskItem_Status");
                    xmlWriter.WriteEndElement();
                }
                if (Process_ResearchTasks)
                {
                    xmlWriter.WriteStartElement("Process_ResearchTasks");
                    xmlWriter.WriteEndElement();
                }
                if (ResearchTask_Process)
                {
                    xmlWriter.WriteStartElement("ResearchTask_Process");
                    xmlWriter.WriteEndElement();
                }
                if (ResearchTask_LastModifiedUser)
                {
                    xmlWriter.WriteStartElement("ResearchTask_LastModifiedUser");
                    xmlWriter.WriteEndElement();
                }
                if (ResearchTask_CreationUser)
                {
                    xmlWriter.WriteStartElement("ResearchTask_CreationUser");
                    xmlWriter.WriteEndElement();
                }
                if (AssignToFolder_Action)
                {
                    xmlWriter.WriteStartElement("AssignToFolder_Action");
                    xmlWriter.WriteEndElement();
                }
                if (AssignToTask_Task)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Task");
                    xmlWriter.WriteEndElement();
                }
                if (AssignToTask_InitialStatus)
                {
                    xmlWriter.WriteStartElement("AssignToTask_InitialStatus");
                    xmlWriter.WriteEndElement();
                }
                if (AssignToTask_Groups)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Groups");
                    xmlWriter.WriteEndElement();
                }
                if (ProjectGroup_Project)
                {
                    xmlWriter.WriteStartElement("ProjectGroup_Project");
                    xmlWriter.WriteEndElement();
                }
                if (Project_Owner)
                {
                    xmlWriter.WriteStartElement("Project_Owner");
                    xmlWriter.WriteEndElement();
                }
                if (Project_Groups)
                {
                    xmlWriter.WriteStartElement("Project_Groups");
                    xmlWriter.WriteEndElement();
                }
                if (AssignToTask_Action)
                {
                    xmlWriter.WriteStartElement("AssignToTask_Action");
                    xmlWriter.WriteEndElement();
                }
                if (SendMail_MailTemplate)
                {
                    xmlWriter.WriteStartElement("SendMail_MailTemplate");
                    xmlWriter.WriteEndElement();
                }
                if (SendMail_Action)
                {
                    xmlWriter.WriteStartElement("SendMail_Action");
                    xmlWriter.WriteEndElement();
                }
                if (SendMailToUser_MailTemplate)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_MailTemplate");
                    xmlWriter.WriteEndElement();
                }
                if (SendMailToUser_User)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_User");
                    xmlWriter.WriteEndElement();
                }
                if (SendMailToUser_Action)
                {
                    xmlWriter.WriteStartElement("SendMailToUser_Action");
                    xmlWriter.WriteEndElement();
                }
                if (SetAddField_Field)
                {
                    xmlWriter.WriteStartElement("SetAddField_Field");
                    xmlWriter.WriteEndElement();
                }
                // Last flag in the sequence. A new flag field needs both its declaration and a
                // matching block in this method, or it is never sent.
                if (SetAddField_Action)
                {
                    xmlWriter.WriteStartElement("SetAddField_Action");
                    xmlWriter.WriteEndElement();
                }
            }
        }
        #endregion // REFERENCED BY QUERY

        #endregion // DATABASE ACCESS

    }

}
