/*
 * Holds one log entry of an automatic search, keyed by Run together with its Search, and moves it
 * to and from XML messages. Each tracked property setter raises its own changed flag, and Changed
 * ORs those flags. The converter's ToXml writes only the flagged fields, so an outgoing message
 * carries just what was edited. The nested query builds a Get request and sends it through the
 * message component with the get-object command. It turns the reply back into objects through the
 * converter's FromXml, which stores loaded values straight into the fields, so freshly loaded
 * entries report no changes.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;

using VelneZa;
using VelneZa.MessageCompClient;

using BusinessLogic;

namespace BusinessLogic
{
    public class AutoSearchLog
    {
		/// <summary>
		/// Run and Search together form the key written into both element forms. Run's setter is
		/// protected, so only this class and its nested converter and query can set it, and neither
		/// key part is change-tracked.
		/// </summary>
		public int Run { get; protected set; }

		public AutoSearch Search { get; set; }
		/// <summary>
		/// Assigns Search directly; like the property, this never makes Changed true.
		/// </summary>
		public void SetSearch(AutoSearch value, bool changed = true)
		{
			this.Search = value;
		}

		/// <summary>
		/// True when the object carries only its key; ToXml then writes the short
		/// AutoSearchLogReference element instead of the field values.
		/// </summary>
		public bool isReference { get; set; }

		/// <summary>
		/// Each tracked value has a backing field plus a flag that the setter raises even when the
		/// value is unchanged. The converter reads these flags to decide which elements to write,
		/// and its FromXml assigns the fields directly so the flags stay false.
		/// </summary>
		protected DateTime m_Started;
		protected bool m_Started_changed;
		public DateTime Started  
		{ 
			get 
			{
		        return m_Started;
			}
		    set 
			{ 
				m_Started = value;
				m_Started_changed = true;
			}
		}

		protected DateTime m_Completed;
		protected bool m_Completed_changed;
		public DateTime Completed  
		{ 
			get 
			{
		        return m_Completed;
			}
		    set 
			{ 
				m_Completed = value;
				m_Completed_changed = true;
			}
		}

		protected Boolean m_IsError;
		protected bool m_IsError_changed;
		public Boolean IsError  
		{ 
			get 
			{
		        return m_IsError;
			}
		    set 
			{ 
				m_IsError = value;
				m_IsError_changed = true;
			}
		}

		protected String m_ErrorMessage;
		protected bool m_ErrorMessage_changed;
		public String ErrorMessage  
		{ 
			get 
			{
		        return m_ErrorMessage;
			}
		    set 
			{ 
				m_ErrorMessage = value;
				m_ErrorMessage_changed = true;
			}
		}

		protected int m_MemCount;
		protected bool m_MemCount_changed;
		public int MemCount  
		{ 
			get 
			{
		        return m_MemCount;
			}
		    set 
			{ 
				m_MemCount = value;
				m_MemCount_changed = true;
			}
		}

		protected int m_AssignCount;
		protected bool m_AssignCount_changed;
		public int AssignCount  
		{ 
			get 
			{
		        return m_AssignCount;
			}
		    set 
			{ 
				m_AssignCount = value;
				m_AssignCount_changed = true;
			}
		}



		public AutoSearchLog()
		{
		}

		/// <summary>
		/// True once any tracked setter has run since construction or the last load. Run, Search
		/// and isReference are outside this check, so changing only them leaves it false.
		/// </summary>
		public virtual bool Changed
		{
			get
			{
				return 
					   this.m_Started_changed
					|| this.m_Completed_changed
					|| this.m_IsError_changed
					|| this.m_ErrorMessage_changed
					|| this.m_MemCount_changed
					|| this.m_AssignCount_changed
;
			}
		}

		/// <summary>
		/// Builds a key-only copy: Run is copied and the Search object is shared, while every
		/// tracked field keeps its default and every flag stays false. ToXml on the copy therefore
		/// emits the reference form.
		/// </summary>
		public virtual AutoSearchLog GetReference()
		{
			return new AutoSearchLog
			{
				Run = this.Run,
				Search = this.Search,

				isReference = true
			};
		}

        /// <summary>
        /// Asks the list about its own change first, then returns true at the first item whose
        /// Changed is true. An unchanged list whose items are all unchanged, including an empty
        /// one, gives false.
        /// </summary>
        public static bool ListChanged(SList<AutoSearchLog> list)
        {
			if(list.Changed())
				return true;

			foreach(AutoSearchLog c in list.GetItems())
			{
				if(c.Changed)
					return true;
			}
			return false;
        }

        public class AutoSearchLogQuery
        {
            /// <summary>
            /// Fetches one entry by key: the request is a Get wrapping an AutoSearchLogReference
            /// that holds Run and Search. The first child of the reply's root is converted, so a
            /// reply root without children yields null.
            /// </summary>
            public AutoSearchLog Execute(int Run, AutoSearch Search)
            {
                //Create XML Request
                TextWriter tw = new StringWriter();
                XmlTextWriter xw = new XmlTextWriter(tw);
                xw.WriteStartDocument();
                xw.WriteStartElement("Get");
                xw.WriteStartElement("AutoSearchLogReference");
			
                // Runs after the element is opened and before the key elements, so anything it
                // wrote would come first; its body is empty, so nothing is added.
                WriteFollow(xw);

                xw.WriteStartElement("Run");
                xw.WriteValue(Run);
                xw.WriteEndElement();

                xw.WriteStartElement("Search");
                AutoSearch.AutoSearchConverter.ToReferenceXml(Search, xw);
                xw.WriteEndElement();
			
                xw.WriteEndElement();
                xw.WriteEndElement();

                //Process request
                string r;
                {
                    VelneZa.MessageCompClient.MessageCompResponse resp = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                    r = resp.ReturnStr;
                }

                XmlDocument doc = new XmlDocument();
                // The reply string must be well-formed XML, or LoadXml throws.
                doc.LoadXml(r);

                return AutoSearchLogConverter.FromXml(doc.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Requests every entry with an empty AutoSearchLog element and converts each child of
            /// the reply root in document order. Any child that is neither element form makes
            /// FromXml throw.
            /// </summary>
            public List<AutoSearchLog> Execute()
            {
                //Create XML Request
                TextWriter tw = new StringWriter();
                XmlTextWriter xw = new XmlTextWriter(tw);
                xw.WriteStartDocument();
                xw.WriteStartElement("Get");
                xw.WriteStartElement("AutoSearchLog");
			
                WriteFollow(xw);

                xw.WriteEndElement();
                xw.WriteEndElement();

                //Process request
                string r;
                {
                    VelneZa.MessageCompClient.MessageCompResponse resp = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                    r = resp.ReturnStr;
                }

                XmlDocument doc = new XmlDocument();
                doc.LoadXml(r);

                List<AutoSearchLog> ret = new List<AutoSearchLog>();
                foreach (XmlNode n in doc.DocumentElement.ChildNodes)
                {
                    ret.Add(AutoSearchLogConverter.FromXml(n));
                }
                return ret;
            }

            public void WriteFollow(XmlTextWriter xmlWriter)
            {
            }
        }

        public class AutoSearchLogConverter
        {
            /// <summary>
            /// Writes the key-only element with Run and Search; a null entry writes nothing and
            /// still returns true.
            /// </summary>
            public static bool ToReferenceXml(AutoSearchLog u, XmlWriter x)
            {
                if (u == null) return true;

				x.WriteStartElement("AutoSearchLogReference");

			    x.WriteStartElement("Run");
			    x.WriteValue(u.Run);
			    x.WriteEndElement();

			    x.WriteStartElement("Search");
			    AutoSearch.AutoSearchConverter.ToReferenceXml(u.Search, x);
			    x.WriteEndElement();

				x.WriteEndElement();

				return true;
            }

            /// <summary>
            /// Always writes Run and Search, then only the fields whose flags are set, and returns
            /// true only if at least one such field was written. For example, setting MemCount to 5
            /// on a loaded entry produces Run, Search and MemCount 5 and returns true, while an
            /// unedited entry returns false. A null entry writes nothing and returns true, and a
            /// reference entry writes the key form.
            /// </summary>
            public static bool ToXml(AutoSearchLog u, XmlWriter x, string omitAttribute = null)
            {
				if (u == null) return true;
                if (u.isReference) return ToReferenceXml(u, x);
				bool ret = false;
				x.WriteStartElement("AutoSearchLog");

			    x.WriteStartElement("Run");
			    x.WriteValue(u.Run);
			    x.WriteEndElement();
			
			    x.WriteStartElement("Search");
			    AutoSearch.AutoSearchConverter.ToReferenceXml(u.Search, x);
			    x.WriteEndElement();
			
				if (u.m_Started_changed)
				{
					ret = true;
					x.WriteStartElement("Started");
					x.WriteValue(Helper.DateTimeToStr(u.Started));
					x.WriteEndElement();
				}
				
				if (u.m_Completed_changed)
				{
					ret = true;
					x.WriteStartElement("Completed");
					x.WriteValue(Helper.DateTimeToStr(u.Completed));
					x.WriteEndElement();
				}
				
				if (u.m_IsError_changed)
				{
					ret = true;
					x.WriteStartElement("IsError");
				// The boolean goes out as the text 1 or 0.
				if (u.IsError) x.WriteValue("1");
				else x.WriteValue("0");
					x.WriteEndElement();
				}
				
				if (u.m_ErrorMessage_changed)
				{
					ret = true;
					x.WriteStartElement("ErrorMessage");
					x.WriteValue(u.ErrorMessage);
					x.WriteEndElement();
				}
				
				if (u.m_MemCount_changed)
				{
					ret = true;
					x.WriteStartElement("MemCount");
					x.WriteValue(u.MemCount);
					x.WriteEndElement();
				}
				
				if (u.m_AssignCount_changed)
				{
					ret = true;
					x.WriteStartElement("AssignCount");
					x.WriteValue(u.AssignCount);
					x.WriteEndElement();
				}
				
				x.WriteEndElement();

				return ret;
			}

            /// <summary>
            /// Builds a new entry from either element form. The full form needs every child element
            /// present: a missing one makes the indexer return null and the InnerText access throw,
            /// and numbers that don't parse also throw. Any other element name throws.
            /// </summary>
            public static AutoSearchLog FromXml(XmlNode x)
            {
                if (x == null) return null;

                if (x.Name.Equals("AutoSearchLog"))
                {
                    return new AutoSearchLog
                    {
                        Run = Int32.Parse(x["Run"].InnerText),
                        Search = AutoSearch.AutoSearchConverter.FromXml(x["Search"].FirstChild), 

						m_Started = Helper.ParseDateTime(x["Started"].InnerText),
						m_Started_changed = false,

						m_Completed = Helper.ParseDateTime(x["Completed"].InnerText),
						m_Completed_changed = false,

						m_IsError = Helper.ParseBool(x["IsError"].InnerText),
						m_IsError_changed = false,

						m_ErrorMessage = x["ErrorMessage"].InnerText,
						m_ErrorMessage_changed = false,

						m_MemCount = Int32.Parse(x["MemCount"].InnerText),
						m_MemCount_changed = false,

						m_AssignCount = Int32.Parse(x["AssignCount"].InnerText),
						m_AssignCount_changed = false,

                        isReference = false
                    };
                }
                else if (x.Name.Equals("AutoSearchLogReference"))
                {
                    return new AutoSearchLog
                    {
                        Run = Int32.Parse(x["Run"].InnerText),
                        Search = AutoSearch.AutoSearchConverter.FromXml(x["Search"].FirstChild),

                        isReference = true
                    };
                }
                else
                    throw new Exception("XML Error");
            }

            /// <summary>
            /// Refreshes an existing entry in place and returns the same instance; the full form
            /// also clears every flag, so Changed is false afterwards. A null node returns null,
            /// and a null entry falls back to building a new one.
            /// </summary>
            public static AutoSearchLog FromXml(AutoSearchLog u, XmlNode x)
            {
                if (x == null) return null;
                if (u == null) return FromXml(x);

                if (x.Name.Equals("AutoSearchLog"))
                {
                    u.Run = Int32.Parse(x["Run"].InnerText);
				    // The full form hands the current Search object to the two-argument converter
				    // overload instead of replacing it, whereas the reference branch assigns a
				    // newly converted Search.
				    AutoSearch.AutoSearchConverter.FromXml(u.Search, x["Search"].FirstChild);

					u.m_Started = Helper.ParseDateTime(x["Started"].InnerText);
					u.m_Started_changed = false;
					
					u.m_Completed = Helper.ParseDateTime(x["Completed"].InnerText);
					u.m_Completed_changed = false;
					
					u.m_IsError = Helper.ParseBool(x["IsError"].InnerText);
					u.m_IsError_changed = false;
					
					u.m_ErrorMessage = x["ErrorMessage"].InnerText;
					u.m_ErrorMessage_changed = false;
					
					u.m_MemCount = Int32.Parse(x["MemCount"].InnerText);
					u.m_MemCount_changed = false;
					
					u.m_AssignCount = Int32.Parse(x["AssignCount"].InnerText);
					u.m_AssignCount_changed = false;
					
                    u.isReference = false;
                    return u;
                }
                else if (x.Name.Equals("AutoSearchLogReference"))
                {
                    // The reference form updates only the key and isReference, leaving the tracked
                    // fields and their flags as they were.
                    u.Run = Int32.Parse(x["Run"].InnerText);
                    u.Search = AutoSearch.AutoSearchConverter.FromXml(x["Search"].FirstChild);

                    u.isReference = true;
                    return u;
                }
                else
                    throw new Exception(x.InnerText);
            }
        }
    }
}
