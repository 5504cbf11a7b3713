/*
 * Holds one company record keyed by an integer ID with nine string fields, and moves it to and
 * from XML messages. Every string setter raises a per-field flag, and Changed ORs those flags. The
 * converter's ToXml writes only the flagged fields next to the ID, which it always writes. The
 * nested query sends a Get request with the get-object command through the message component and
 * converts the reply with FromXml. FromXml fills the fields directly, so loaded records start
 * unchanged.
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
    public class Company
    {
		/// <summary>
		/// ID is the only key and is written into both element forms. Its setter is protected, so
		/// only this class and its nested converter and query set it, and it is not change-tracked.
		/// </summary>
		public int ID { get; protected set; }

		/// <summary>
		/// Marks a key-only object; ToXml then writes CompanyReference with just the ID.
		/// </summary>
		public bool isReference { get; set; }

		/// <summary>
		/// This backing-field-plus-flag pattern repeats for all nine strings. The setter raises the
		/// flag even when the value is the same, while FromXml assigns the fields directly and
		/// leaves the flags false.
		/// </summary>
		protected string m_Name;
		protected bool m_Name_changed;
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

		protected string m_COUNTRY;
		protected bool m_COUNTRY_changed;
		public string COUNTRY  
		{ 
			get 
			{
		        return m_COUNTRY;
			}
		    set 
			{ 
				m_COUNTRY = value;
				m_COUNTRY_changed = true;
			}
		}

		protected string m_STR;
		protected bool m_STR_changed;
		public string STR  
		{ 
			get 
			{
		        return m_STR;
			}
		    set 
			{ 
				m_STR = value;
				m_STR_changed = true;
			}
		}

		protected string m_PCODE;
		protected bool m_PCODE_changed;
		public string PCODE  
		{ 
			get 
			{
		        return m_PCODE;
			}
		    set 
			{ 
				m_PCODE = value;
				m_PCODE_changed = true;
			}
		}

		protected string m_TOWN;
		protected bool m_TOWN_changed;
		public string TOWN  
		{ 
			get 
			{
		        return m_TOWN;
			}
		    set 
			{ 
				m_TOWN = value;
				m_TOWN_changed = true;
			}
		}

		protected string m_PHONE;
		protected bool m_PHONE_changed;
		public string PHONE  
		{ 
			get 
			{
		        return m_PHONE;
			}
		    set 
			{ 
				m_PHONE = value;
				m_PHONE_changed = true;
			}
		}

		protected string m_FAX;
		protected bool m_FAX_changed;
		public string FAX  
		{ 
			get 
			{
		        return m_FAX;
			}
		    set 
			{ 
				m_FAX = value;
				m_FAX_changed = true;
			}
		}

		protected string m_EMAIL;
		protected bool m_EMAIL_changed;
		public string EMAIL  
		{ 
			get 
			{
		        return m_EMAIL;
			}
		    set 
			{ 
				m_EMAIL = value;
				m_EMAIL_changed = true;
			}
		}

		protected string m_USTID;
		protected bool m_USTID_changed;
		public string USTID  
		{ 
			get 
			{
		        return m_USTID;
			}
		    set 
			{ 
				m_USTID = value;
				m_USTID_changed = true;
			}
		}




		public Company()
		{
		}

		/// <summary>
		/// True once any of the nine setters has run since creation or the last load; ID and
		/// isReference don't count.
		/// </summary>
		public virtual bool Changed
		{
			get
			{
				return 
					   this.m_Name_changed
					|| this.m_COUNTRY_changed
					|| this.m_STR_changed
					|| this.m_PCODE_changed
					|| this.m_TOWN_changed
					|| this.m_PHONE_changed
					|| this.m_FAX_changed
					|| this.m_EMAIL_changed
					|| this.m_USTID_changed
;
			}
		}

		/// <summary>
		/// Key-only copy holding just the ID, with every flag false, which ToXml serializes as the
		/// reference element.
		/// </summary>
		public virtual Company GetReference()
		{
			return new Company
			{
				ID = this.ID,

				isReference = true
			};
		}

        /// <summary>
        /// True if the list reports its own change, which is checked first, or else at the first
        /// item whose Changed is true; otherwise false.
        /// </summary>
        public static bool ListChanged(SList<Company> list)
        {
			if(list.Changed())
				return true;

			foreach(Company c in list.GetItems())
			{
				if(c.Changed)
					return true;
			}
			return false;
        }

        public class CompanyQuery
        {
            /// <summary>
            /// Fetches one company by ID: the request is a Get containing a CompanyReference with
            /// the ID. The first child of the reply root is converted, giving null if the root has
            /// no children.
            /// </summary>
            public Company Execute(int ID)
            {
                //Create XML Request
                TextWriter tw = new StringWriter();
                XmlTextWriter xw = new XmlTextWriter(tw);
                xw.WriteStartDocument();
                xw.WriteStartElement("Get");
                xw.WriteStartElement("CompanyReference");
			
                // Called after the element opens and before ID, so anything it wrote would precede
                // the key; its body is empty.
                WriteFollow(xw);

                xw.WriteStartElement("ID");
                xw.WriteValue(ID);
                xw.WriteEndElement();

                xw.WriteEndElement();
                xw.WriteEndElement();

                //Process request
                string r;
                {
                    // The reply XML is read from ReturnStr and must parse, or LoadXml throws.
                    VelneZa.MessageCompClient.MessageCompResponse resp = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                    r = resp.ReturnStr;
                }

                XmlDocument doc = new XmlDocument();
                doc.LoadXml(r);

                return CompanyConverter.FromXml(doc.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Lists every company: the request holds an empty Company element, and each reply
            /// child becomes one Company in document order. A child with any other name makes
            /// FromXml throw.
            /// </summary>
            public List<Company> Execute()
            {
                //Create XML Request
                TextWriter tw = new StringWriter();
                XmlTextWriter xw = new XmlTextWriter(tw);
                xw.WriteStartDocument();
                xw.WriteStartElement("Get");
                xw.WriteStartElement("Company");
			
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

                List<Company> ret = new List<Company>();
                foreach (XmlNode n in doc.DocumentElement.ChildNodes)
                {
                    ret.Add(CompanyConverter.FromXml(n));
                }
                return ret;
            }

            public void WriteFollow(XmlTextWriter xmlWriter)
            {
            }
        }

        public class CompanyConverter
        {
            /// <summary>
            /// Writes CompanyReference with the ID; a null company writes nothing and returns true.
            /// </summary>
            public static bool ToReferenceXml(Company u, XmlWriter x)
            {
                if (u == null) return true;

				x.WriteStartElement("CompanyReference");

			    x.WriteStartElement("ID");
			    x.WriteValue(u.ID);
			    x.WriteEndElement();

				x.WriteEndElement();

				return true;
            }

            /// <summary>
            /// Writes ID, then each flagged field, and returns true only when at least one field
            /// was written. For example, setting TOWN and EMAIL on a loaded company produces a
            /// Company element with ID, TOWN and EMAIL and returns true. An unedited company
            /// produces a Company element with only ID and returns false.
            /// </summary>
            public static bool ToXml(Company u, XmlWriter x, string omitAttribute = null)
            {
				if (u == null) return true;
                if (u.isReference) return ToReferenceXml(u, x);
				bool ret = false;
				x.WriteStartElement("Company");

			    x.WriteStartElement("ID");
			    x.WriteValue(u.ID);
			    x.WriteEndElement();
			
				if (u.m_Name_changed)
				{
					ret = true;
					x.WriteStartElement("Name");
					x.WriteValue(u.Name);
					x.WriteEndElement();
				}
				
				if (u.m_COUNTRY_changed)
				{
					ret = true;
					x.WriteStartElement("COUNTRY");
					x.WriteValue(u.COUNTRY);
					x.WriteEndElement();
				}
				
				if (u.m_STR_changed)
				{
					ret = true;
					x.WriteStartElement("STR");
					x.WriteValue(u.STR);
					x.WriteEndElement();
				}
				
				if (u.m_PCODE_changed)
				{
					ret = true;
					x.WriteStartElement("PCODE");
					x.WriteValue(u.PCODE);
					x.WriteEndElement();
				}
				
				if (u.m_TOWN_changed)
				{
					ret = true;
					x.WriteStartElement("TOWN");
					x.WriteValue(u.TOWN);
					x.WriteEndElement();
				}
				
				if (u.m_PHONE_changed)
				{
					ret = true;
					x.WriteStartElement("PHONE");
					x.WriteValue(u.PHONE);
					x.WriteEndElement();
				}
				
				if (u.m_FAX_changed)
				{
					ret = true;
					x.WriteStartElement("FAX");
					x.WriteValue(u.FAX);
					x.WriteEndElement();
				}
				
				if (u.m_EMAIL_changed)
				{
					ret = true;
					x.WriteStartElement("EMAIL");
					x.WriteValue(u.EMAIL);
					x.WriteEndElement();
				}
				
				if (u.m_USTID_changed)
				{
					ret = true;
					x.WriteStartElement("USTID");
					x.WriteValue(u.USTID);
					x.WriteEndElement();
				}
				
				x.WriteEndElement();

				return ret;
			}

            /// <summary>
            /// Creates a company from either form. The full form requires all nine child elements,
            /// because a missing one throws on InnerText, while an empty element gives an empty
            /// string. Unknown element names throw.
            /// </summary>
            public static Company FromXml(XmlNode x)
            {
                if (x == null) return null;

                if (x.Name.Equals("Company"))
                {
                    return new Company
                    {
                        ID = Int32.Parse(x["ID"].InnerText),

						m_Name = x["Name"].InnerText,
						m_Name_changed = false,

						m_COUNTRY = x["COUNTRY"].InnerText,
						m_COUNTRY_changed = false,

						m_STR = x["STR"].InnerText,
						m_STR_changed = false,

						m_PCODE = x["PCODE"].InnerText,
						m_PCODE_changed = false,

						m_TOWN = x["TOWN"].InnerText,
						m_TOWN_changed = false,

						m_PHONE = x["PHONE"].InnerText,
						m_PHONE_changed = false,

						m_FAX = x["FAX"].InnerText,
						m_FAX_changed = false,

						m_EMAIL = x["EMAIL"].InnerText,
						m_EMAIL_changed = false,

						m_USTID = x["USTID"].InnerText,
						m_USTID_changed = false,

                        isReference = false
                    };
                }
                else if (x.Name.Equals("CompanyReference"))
                {
                    return new Company
                    {
                        ID = Int32.Parse(x["ID"].InnerText),

                        isReference = true
                    };
                }
                else
                    throw new Exception("XML Error");
            }

            /// <summary>
            /// Overwrites an existing company in place and returns the same instance; the full form
            /// also clears every flag, so Changed becomes false afterwards. A null node returns
            /// null, and a null company builds a new one.
            /// </summary>
            public static Company FromXml(Company u, XmlNode x)
            {
                if (x == null) return null;
                if (u == null) return FromXml(x);

                if (x.Name.Equals("Company"))
                {
                    u.ID = Int32.Parse(x["ID"].InnerText);

					u.m_Name = x["Name"].InnerText;
					u.m_Name_changed = false;
					
					u.m_COUNTRY = x["COUNTRY"].InnerText;
					u.m_COUNTRY_changed = false;
					
					u.m_STR = x["STR"].InnerText;
					u.m_STR_changed = false;
					
					u.m_PCODE = x["PCODE"].InnerText;
					u.m_PCODE_changed = false;
					
					u.m_TOWN = x["TOWN"].InnerText;
					u.m_TOWN_changed = false;
					
					u.m_PHONE = x["PHONE"].InnerText;
					u.m_PHONE_changed = false;
					
					u.m_FAX = x["FAX"].InnerText;
					u.m_FAX_changed = false;
					
					u.m_EMAIL = x["EMAIL"].InnerText;
					u.m_EMAIL_changed = false;
					
					u.m_USTID = x["USTID"].InnerText;
					u.m_USTID_changed = false;
					
                    u.isReference = false;
                    return u;
                }
                else if (x.Name.Equals("CompanyReference"))
                {
                    // The reference form updates only ID and isReference, leaving the string
                    // fields and their flags as they were.
                    u.ID = Int32.Parse(x["ID"].InnerText);

                    u.isReference = true;
                    return u;
                }
                else
                    throw new Exception(x.InnerText);
            }
        }
    }
}
