/*
 * Builds an action item that carries a text value, an overwrite flag and a reference to an
 * additional field, and moves it to and from a message component as XML. Each setter records a
 * per-field change flag; `Changed` combines these flags, and the converter writes only flagged
 * fields when serialising. `CreateItem`, `UpdateItem` and `DeleteItem` each wrap the converter
 * output in a Create, Update or Delete element and send it. They then parse the reply, and Create
 * and Update write the reply back into the same item. The nested query class builds Get requests
 * whose optional "follow" elements come from its boolean fields. The converter rebuilds items from
 * the returned XML and clears every change flag.
 */
using System;
namespace BusinessLogic.ActionItems {
    /// <exclude>
    ///Helper class for summaries
    /// </exclude>
    public class SetAddField : ActionItem {
        /// <summary>
        /// Text
        /// </summary>
        protected string m_Value;

        /// <summary>
        /// Set by the `Value` setter and cleared by both `FromXml` overloads; `ToXml` writes the
        /// Value element only while this is true.
        /// </summary>
        protected bool m_Value_changed;

        /// <summary>
        /// Sent to the message component as "1" for true and "0" for false; see `ToXml`.
        /// </summary>
        protected bool m_Overwrite;

        protected bool m_Overwrite_changed;

        /// <summary>
        /// Field written inside a Field element by `AdditionalFieldConverter`; its own `Changed`
        /// state can also cause it to be sent.
        /// </summary>
        protected AdditionalField m_Field;

        protected bool m_Field_changed;

        /// <summary>
        /// Text
        /// </summary>
        public string Value {
            get {
                return m_Value;
            }
            // Assigning always marks the value changed, even when it equals the current text, so
            // the next `UpdateItem` will send it.
            set {
                m_Value = value;
                m_Value_changed = true;
            }
        }

        public bool Overwrite {
            get {
                return m_Overwrite;
            }
            set {
                // As with `Value`, any assignment marks the flag, so `ToXml` will include
                // Overwrite on the next create or update.
                m_Overwrite = value;
                m_Overwrite_changed = true;
            }
        }

        public AdditionalField Field {
            get {
                return m_Field;
            }
            set {
                // Marks the field reference as reassigned; `ToXml` then writes it whether or not
                // the `AdditionalField` itself has pending changes.
                m_Field = value;
                m_Field_changed = true;
            }
        }

        /// <exclude></exclude>
        public void SetField(AdditionalField value, Boolean changed=true) {
            // Unlike the `Field` setter, this lets the caller choose the flag. With `changed`
            // false the field is still sent later if the `AdditionalField` reports its own
            // changes.
            this.m_Field = value;
            this.m_Field_changed = changed;
        }
        
        /// <exclude></exclude>
        public SetAddField() : base() {
        }

        
        /// <exclude></exclude>
        public override Boolean Changed {
            get {
                // True if the base item or any of the three local flags is set. Changes inside the
                // referenced `AdditionalField` are not counted here, although `ToXml` still checks
                // them.
                return base.Changed || m_Value_changed || m_Overwrite_changed || m_Field_changed ;
            }
        }

        /// <exclude></exclude>
        public override ActionItem GetReference() {
            // The returned stub holds only the ID and the reference marker, so `ToXml` on it
            // writes just a SetAddFieldReference element with the ID.
            return new SetAddField() { ID = ID, isReference = true};
        }

        /// <exclude></exclude>
        public static Boolean ListChanged(SList<SetAddField> list) {
            // The list's own change state is checked first, then each item in turn. The loop stops
            // at the first changed item, and an empty unchanged list yields false.
            if (list.Changed()) {
                return true;
            } else {
                foreach (SetAddField m in list.GetItems())
                {
                    if (m.Changed)
                    {
                        return true;
                    }
                }
            }
            return false;
        }
        
        public static void CreateItem(SetAddField item) {
            // Request shape is Create, then the converter output (usually a SetAddField element
            // with ID and only the changed fields).
            System.IO.TextWriter w = new System.IO.StringWriter();
            var xWriter = new System.Xml.XmlTextWriter(w);
            xWriter.WriteStartDocument();
            xWriter.WriteStartElement("Create");
            SetAddFieldConverter.ToXml(item, xWriter);
            xWriter.WriteEndElement();
            // The request goes through the `VelneZa` message component under
            // `COMMAND_ID_GET_OBJECT`, and the reply text comes back in `ReturnStr`.
            var mcm = VelneZa.SimpleInterface.GetMessageCompObject();
            var response = mcm.ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, w.ToString());
            var xmldoc = new System.Xml.XmlDocument();
            // With no resolver set, the parser does not fetch external resources that the reply
            // might reference.
            xmldoc.XmlResolver = null;
            xmldoc.LoadXml(response.ReturnStr);
            // The first child of the reply root is read back into the same instance. This
            // overwrites its values with what the server returned and clears all change flags, so
            // it reads as unchanged afterwards.
            SetAddFieldConverter.FromXml(item, xmldoc.DocumentElement.FirstChild);
        }

        public static void UpdateItem(SetAddField item)
        {

            System.IO.TextWriter w = new System.IO.StringWriter();
            var xWriter = new System.Xml.XmlTextWriter(w);
            xWriter.WriteStartDocument();
            xWriter.WriteStartElement("Update");
			// `ToXml` returns false when only the ID would be written, that is when nothing local
			// or nested changed. In that case no request is sent and the item is left as it was. A
			// reference item always returns true and sends just its reference.
			if (SetAddFieldConverter.ToXml(item, xWriter)) {
            	xWriter.WriteEndElement();
            	var mcm = VelneZa.SimpleInterface.GetMessageCompObject();
            	var response = mcm.ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, w.ToString());
            	var xmldoc = new System.Xml.XmlDocument();
            	xmldoc.XmlResolver = null;
            	xmldoc.LoadXml(response.ReturnStr);
            	SetAddFieldConverter.FromXml(item, xmldoc.DocumentElement.FirstChild);
			}
        }

        public static void DeleteItem(SetAddField item)
        {

            System.IO.TextWriter w = new System.IO.StringWriter();
            var xWriter = new System.Xml.XmlTextWriter(w);
            xWriter.WriteStartDocument();
            xWriter.WriteStartElement("Delete");
            // Delete sends only the reference element with the ID, so pending field changes are
            // not included. The reply is parsed but not written back into the item.
            SetAddFieldConverter.ToReferenceXml(item, xWriter);
            xWriter.WriteEndElement();
            var mcm = VelneZa.SimpleInterface.GetMessageCompObject();
            var response = mcm.ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, w.ToString());
            var xmldoc = new System.Xml.XmlDocument();
            xmldoc.XmlResolver = null;
            xmldoc.LoadXml(response.ReturnStr);
        }

        /// <summary>
        /// Helper Class for getting Objects
        /// </summary>
        public class SetAddFieldQuery
        {
            /// <summary>
            /// Each flag that is true adds an empty element of the same name to a Get request, via
            /// `WriteFollow`. All flags default to false, so a new query adds none.
            /// </summary>
            public Boolean SetAddField_Field;
            public Boolean SetAddField_Action;
            public Boolean Action_ActionItems;
            public Boolean ActionItem_Action;
            public Boolean AddDocCmt_Status;
            public Boolean AddDocCmt_Action;
            public Boolean AppendToResult_ResultSet;
            public Boolean AppendToResult_Action;
            public Boolean AssignToFolder_Folder;
            public Boolean Folder_Parent;
            public Boolean Folder_SubFolders;
            public Boolean Folder_Events;
            public Boolean TaskFolderEvent_Task;
            public Boolean Task_CreatedBy;
            public Boolean User_Company;
            public Boolean User_Networks;
            public Boolean Network_User;
            public Boolean Task_LastModifiedBy;
            public Boolean Task_AvailableStatus;
            public Boolean Task_Process;
            public Boolean Process_Tasks;
            public Boolean Task_Events;
            public Boolean TaskFolderEvent_CmtStat;
            public Boolean TaskFolderEvent_Status;
            public Boolean TaskFolderEvent_Folder;
            public Boolean TaskFolderEvent_Action;
            public Boolean Task_Items;
            public Boolean TaskItem_Status;
            public Boolean Task_UserItems;
            public Boolean UserTaskItem_CreationUser;
            public Boolean UserTaskItem_LastModifiedUser;
            public Boolean UserTaskItem_Status;
            public Boolean Process_ResearchTasks;
            public Boolean ResearchTask_Process;
            public Boolean ResearchTask_LastModifiedUser;
            public Boolean ResearchTask_CreationUser;
            public Boolean AssignToFolder_Action;
            public Boolean AssignToTask_Task;
            public Boolean AssignToTask_InitialStatus;
            public Boolean AssignToTask_Groups;
            public Boolean ProjectGroup_Project;
            public Boolean Project_Owner;
            public Boolean Project_Groups;
            public Boolean AssignToTask_Action;
            public Boolean SendMail_MailTemplate;
            public Boolean SendMail_Action;
            public Boolean SendMailToUser_MailTemplate;
            public Boolean SendMailToUser_User;
            public Boolean SendMailToUser_Action;

            /// <summary>
            /// Get single object
            /// </summary>
            public SetAddField Execute(int ID) {
            // Example: with `SetAddField_Field` true and ID 7, the request is Get,
            // SetAddFieldReference, an empty SetAddField_Field element, then ID 7. Follow elements
            // always come before the ID.
            System.IO.TextWriter w = new System.IO.StringWriter();
            var xWriter = new System.Xml.XmlTextWriter(w);
            xWriter.WriteStartDocument();
            xWriter.WriteStartElement("Get");
            xWriter.WriteStartElement("SetAddFieldReference");
            WriteFollow(xWriter);
            xWriter.WriteStartElement("ID");
            xWriter.WriteValue(ID);
            xWriter.WriteEndElement();
            xWriter.WriteEndElement();
            xWriter.WriteEndElement();
            var mcm = VelneZa.SimpleInterface.GetMessageCompObject();
            var response = mcm.ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, w.ToString());
            var xmldoc = new System.Xml.XmlDocument();
            xmldoc.XmlResolver = null;
            xmldoc.LoadXml(response.ReturnStr);
            // Gives a new object from the reply's first child. The result is null if the reply
            // root has no child, and an exception is thrown if that child is neither a full nor a
            // reference element.
            return SetAddFieldConverter.FromXml(xmldoc.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Get list
            /// </summary>
            public System.Collections.Generic.List<SetAddField> Execute() {
            // Same request as the single-object `Execute` except the element is SetAddField and
            // there is no ID, so the reply can list several items.
            System.IO.TextWriter w = new System.IO.StringWriter();
            var xWriter = new System.Xml.XmlTextWriter(w);
            xWriter.WriteStartDocument();
            xWriter.WriteStartElement("Get");
            xWriter.WriteStartElement("SetAddField");
            WriteFollow(xWriter);
            xWriter.WriteEndElement();
            xWriter.WriteEndElement();
            var mcm = VelneZa.SimpleInterface.GetMessageCompObject();
            var response = mcm.ExecuteProcess(VelneZa.TypeCommandId.COMMAND_ID_GET_OBJECT, w.ToString());
            var xmldoc = new System.Xml.XmlDocument();
            xmldoc.XmlResolver = null;
            xmldoc.LoadXml(response.ReturnStr);
            var ret = new System.Collections.Generic.List<SetAddField>();
            // Each child of the reply root becomes one item, in document order. An empty reply
            // gives an empty list, and any child with another name throws "XML Error" from
            // `FromXml`.
            foreach (System.Xml.XmlNode node in xmldoc.DocumentElement.ChildNodes)
            {
                ret.Add(SetAddFieldConverter.FromXml(node));
            }
            return ret;
            }

            /// <exclude></exclude>
            public void WriteFollow(System.Xml.XmlTextWriter xmlWriter)
            {
                // Elements are written in the fixed order of the field declarations. Each is
                // empty; only its presence in the request carries meaning.
                if (SetAddField_Field) { xmlWriter.WriteStartElement("SetAddField_Field"); xmlWriter.WriteEndElement(); }
                if (SetAddField_Action) { xmlWriter.WriteStartElement("SetAddField_Action"); xmlWriter.WriteEndElement(); }
                if (Action_ActionItems) { xmlWriter.WriteStartElement("Action_ActionItems"); xmlWriter.WriteEndElement(); }
                if (ActionItem_Action) { xmlWriter.WriteStartElement("ActionItem_Action"); xmlWriter.WriteEndElement(); }
                if (AddDocCmt_Status) { xmlWriter.WriteStartElement("AddDocCmt_Status"); xmlWriter.WriteEndElement(); }
                if (AddDocCmt_Action) { xmlWriter.WriteStartElement("AddDocCmt_Action"); xmlWriter.WriteEndElement(); }
                if (AppendToResult_ResultSet) { xmlWriter.WriteStartElement("AppendToResult_ResultSet"); xmlWriter.WriteEndElement(); }
                if (AppendToResult_Action) { xmlWriter.WriteStartElement("AppendToResult_Action"); xmlWriter.WriteEndElement(); }
                if (AssignToFolder_Folder) { xmlWriter.WriteStartElement("AssignToFolder_Folder"); xmlWriter.WriteEndElement(); }
                if (Folder_Parent) { xmlWriter.WriteStartElement("Folder_Parent"); xmlWriter.WriteEndElement(); }
                if (Folder_SubFolders) { xmlWriter.WriteStartElement("Folder_SubFolders"); xmlWriter.WriteEndElement(); }
                if (Folder_Events) { xmlWriter.WriteStartElement("Folder_Events"); xmlWriter.WriteEndElement(); }
                if (TaskFolderEvent_Task) { xmlWriter.WriteStartElement("TaskFolderEvent_Task"); xmlWriter.WriteEndElement(); }
                if (Task_CreatedBy) { xmlWriter.WriteStartElement("Task_CreatedBy"); xmlWriter.WriteEndElement(); }
                if (User_Company) { xmlWriter.WriteStartElement("User_Company"); xmlWriter.WriteEndElement(); }
                if (User_Networks) { xmlWriter.WriteStartElement("User_Networks"); xmlWriter.WriteEndElement(); }
                if (Network_User) { xmlWriter.WriteStartElement("Network_User"); xmlWriter.WriteEndElement(); }
                if (Task_LastModifiedBy) { xmlWriter.WriteStartElement("Task_LastModifiedBy"); xmlWriter.WriteEndElement(); }
                if (Task_AvailableStatus) { xmlWriter.WriteStartElement("Task_AvailableStatus"); xmlWriter.WriteEndElement(); }
                if (Task_Process) { xmlWriter.WriteStartElement("Task_Process"); xmlWriter.WriteEndElement(); }
                if (Process_Tasks) { xmlWriter.WriteStartElement("Process_Tasks"); xmlWriter.WriteEndElement(); }
                if (Task_Events) { xmlWriter.WriteStartElement("Task_Events"); xmlWriter.WriteEndElement(); }
                if (TaskFolderEvent_CmtStat) { xmlWriter.WriteStartElement("TaskFolderEvent_CmtStat"); xmlWriter.WriteEndElement(); }
                if (TaskFolderEvent_Status) { xmlWriter.WriteStartElement("TaskFolderEvent_Status"); xmlWriter.WriteEndElement(); }
                if (TaskFolderEvent_Folder) { xmlWriter.WriteStartElement("TaskFolderEvent_Folder"); xmlWriter.WriteEndElement(); }
                if (TaskFolderEvent_Action) { xmlWriter.WriteStartElement("TaskFolderEvent_Action"); xmlWriter.WriteEndElement(); }
                if (Task_Items) { xmlWriter.WriteStartElement("Task_Items"); xmlWriter.WriteEndElement(); }
                if (TaskItem_Status) { xmlWriter.WriteStartElement("TaskItem_Status"); xmlWriter.WriteEndElement(); }
                if (Task_UserItems) { xmlWriter.WriteStartElement("Task_UserItems"); xmlWriter.WriteEndElement(); }
                if (UserTaskItem_CreationUser) { xmlWriter.WriteStartElement("UserTaskItem_CreationUser"); xmlWriter.WriteEndElement(); }
                if (UserTaskItem_LastModifiedUser) { xmlWriter.WriteStartElement("UserTaskItem_LastModifiedUser"); xmlWriter.WriteEndElement(); }
                if (UserTaskItem_Status) { xmlWriter.WriteStartElement("UserTaskItem_Status"); xmlWriter.WriteEndElement(); }
                if (Process_ResearchTasks) { xmlWriter.WriteStartElement("Process_ResearchTasks"); xmlWriter.WriteEndElement(); }
                if (ResearchTask_Process) { xmlWriter.WriteStartElement("ResearchTask_Process"); xmlWriter.WriteEndElement(); }
                if (ResearchTask_LastModifiedUser) { xmlWriter.WriteStartElement("ResearchTask_LastModifiedUser"); xmlWriter.WriteEndElement(); }
                if (ResearchTask_CreationUser) { xmlWriter.WriteStartElement("ResearchTask_CreationUser"); xmlWriter.WriteEndElement(); }
                if (AssignToFolder_Action) { xmlWriter.WriteStartElement("AssignToFolder_Action"); xmlWriter.WriteEndElement(); }
                if (AssignToTask_Task) { xmlWriter.WriteStartElement("AssignToTask_Task"); xmlWriter.WriteEndElement(); }
                if (AssignToTask_InitialStatus) { xmlWriter.WriteStartElement("AssignToTask_InitialStatus"); xmlWriter.WriteEndElement(); }
                if (AssignToTask_Groups) { xmlWriter.WriteStartElement("AssignToTask_Groups"); xmlWriter.WriteEndElement(); }
                if (ProjectGroup_Project) { xmlWriter.WriteStartElement("ProjectGroup_Project"); xmlWriter.WriteEndElement(); }
                if (Project_Owner) { xmlWriter.WriteStartElement("Project_Owner"); xmlWriter.WriteEndElement(); }
                if (Project_Groups) { xmlWriter.WriteStartElement("Project_Groups"); xmlWriter.WriteEndElement(); }
                if (AssignToTask_Action) { xmlWriter.WriteStartElement("AssignToTask_Action"); xmlWriter.WriteEndElement(); }
                if (SendMail_MailTemplate) { xmlWriter.WriteStartElement("SendMail_MailTemplate"); xmlWriter.WriteEndElement(); }
                if (SendMail_Action) { xmlWriter.WriteStartElement("SendMail_Action"); xmlWriter.WriteEndElement(); }
                if (SendMailToUser_MailTemplate) { xmlWriter.WriteStartElement("SendMailToUser_MailTemplate"); xmlWriter.WriteEndElement(); }
                if (SendMailToUser_User) { xmlWriter.WriteStartElement("SendMailToUser_User"); xmlWriter.WriteEndElement(); }
                if (SendMailToUser_Action) { xmlWriter.WriteStartElement("SendMailToUser_Action"); xmlWriter.WriteEndElement(); }
            }
        }

        /// <exclude></exclude>
        public class SetAddFieldConverter {
            public static Boolean ToReferenceXml(SetAddField u, System.Xml.XmlWriter x)
            {
                // A null item writes nothing and still reports success, so callers continue as if
                // something had been written.
                if (u == null) { return true; }
                x.WriteStartElement("SetAddFieldReference");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                x.WriteEndElement();
                return true;
            }

            public static Boolean ToXml(SetAddField u, System.Xml.XmlWriter x, string omitAttribute = null)
            {
                if (u == null) { return true; }
                
                // Reference items write only their ID element and report true, so `UpdateItem`
                // sends them even though no fields changed.
                if (u.isReference) { return ToReferenceXml(u, x); }
                // The ID is always written but does not count. `written` becomes true only when at
                // least one of Value, Overwrite, Field or Action is emitted.
                Boolean written = false;
                x.WriteStartElement("SetAddField");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                
                if (u.m_Value_changed) {
                    written = true;
                    x.WriteStartElement("Value");
                    x.WriteValue(u.Value);
                    x.WriteEndElement();
                }
                
                if (u.m_Overwrite_changed) {
                    written = true;
                    x.WriteStartElement("Overwrite");
                    if (u.Overwrite) { x.WriteValue("1"); } else { x.WriteValue("0"); }
                    x.WriteEndElement();
                }
                
                // The field is sent when reassigned or when the referenced object reports its own
                // changes. Passing "Field" as `omitAttribute` suppresses it even then, and also
                // leaves `written` untouched.
                if (u.m_Field_changed || (u.Field != null && u.Field.Changed)) {
                    if (omitAttribute != "Field") {
                        written = true;
                        x.WriteStartElement("Field");
                        AdditionalField.AdditionalFieldConverter.ToXml(u.Field, x);
                        x.WriteEndElement();
                    }
                }
                
                // `Action` and its change flag come from the base class; the same rules as for
                // Field apply, with "Action" as the name to omit.
                if (u.m_Action_changed || (u.Action != null && u.Action.Changed)) {
                    if (omitAttribute != "Action") {
                        written = true;
                        x.WriteStartElement("Action");
                        BusinessLogic.ActionItems.Action.ActionConverter.ToXml(u.Action, x);
                        x.WriteEndElement();
                    }
                }
                x.WriteEndElement();
                return written;
            }
            
            /// <summary>
            /// A null node gives null. A full element must contain ID, Value, Overwrite, Field and
            /// Action children; if one is missing, the indexer returns null and reading it throws.
            /// The new object has every change flag false.
            /// </summary>
            public static SetAddField FromXml(System.Xml.XmlNode x) {
                if (x == null) {
                    return null;
                }
                
                if (x.Name.Equals("SetAddField")) {
                    return new SetAddField() {
                        ID  = int.Parse(x["ID"].InnerText),
                        m_Value  = x["Value"].InnerText,
                        m_Value_changed  = false,
                        m_Overwrite  = Helper.ParseBool(x["Overwrite"].InnerText),
                        m_Overwrite_changed  = false,
                        m_Field  = AdditionalField.AdditionalFieldConverter.FromXml(x["Field"].FirstChild),
                        m_Field_changed  = false,
                        m_Action  = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(x["Action"].FirstChild),
                        m_Action_changed  = false,
                        isReference = false
                    };
                }
                
                // A reference element yields a stub with only the ID set and the reference marker
                // on; its other fields keep their defaults.
                if (x.Name.Equals("SetAddFieldReference")) {
                    return new SetAddField() { ID = int.Parse(x["ID"].InnerText), isReference = true };
                }
                throw new System.Exception("XML Error");
            }
            
            /// <summary>
            /// Fills an existing instance in place. A null node returns null and leaves `u`
            /// untouched, while a null `u` falls back to creating a new object.
            /// </summary>
            public static SetAddField FromXml(SetAddField u, System.Xml.XmlNode x) {
                if (x == null) {
                    return null;
                }
                
                if (u == null) {
                    return FromXml(x);
                }
                
                if (x.Name.Equals("SetAddField")) {
                    u.ID  = int.Parse(x["ID"].InnerText);
                    u.m_Value = x["Value"].InnerText;
                    u.m_Value_changed  = false;
                    u.m_Overwrite = Helper.ParseBool(x["Overwrite"].InnerText);
                    u.m_Overwrite_changed  = false;
                    // The existing field and action objects are passed to their converters'
                    // in-place overloads, so nested instances can be updated rather than replaced.
                    u.m_Field = AdditionalField.AdditionalFieldConverter.FromXml(u.m_Field, x["Field"].FirstChild);
                    u.m_Field_changed  = false;
                    u.m_Action = BusinessLogic.ActionItems.Action.ActionConverter.FromXml(u.m_Action, x["Action"].FirstChild);
                    u.m_Action_changed  = false;
                    u.isReference = false;
                    return u;
                }
                
                // Only the ID and the reference marker change here, so values already held in `u`
                // are kept.
                if (x.Name.Equals("SetAddFieldReference")) {
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }
                // Here the message is the node's inner text, whereas the other overload throws
                // with the fixed text "XML Error".
                throw new System.Exception(x.InnerText);
            }
        }

    }
}
