/*
 * Models a user whose editable fields each carry a dirty flag. Setters raise the flag, FromXml
 * clears it, and UserConverter.ToXml writes only flagged fields plus the ID. Changed combines
 * these flags with the nested Company and the Networks list, and ListChanged does the same for a
 * list of users. UserQuery builds a Get request, sends it through SimpleInterface and turns the
 * reply back into User objects with UserConverter.FromXml.
 */
using System;
using System.Xml;
using System.Collections.Generic;
using System.IO;
using BusinessLogic;
using VelneZa;
using VelneZa.MessageCompClient;

namespace BusinessLogic
{
	public class User
	{
		/// <summary>
		/// Each m_X field is paired with m_X_changed. The public setter raises the flag, FromXml
		/// lowers it, and ToXml emits the element only while the flag is raised.
		/// </summary>
		protected String m_LoginName;
		protected Boolean m_LoginName_changed = false;
		protected String m_Prename;
		protected Boolean m_Prename_changed = false;
		protected String m_LastName;
		protected Boolean m_LastName_changed = false;
		protected String m_Phone;
		protected Boolean m_Phone_changed = false;
		protected String m_Fax;
		protected Boolean m_Fax_changed = false;
		protected String m_EMail;
		protected Boolean m_EMail_changed = false;
		protected Company m_Company;
		protected Boolean m_Company_changed = false;
		protected String m_IsMale;
		protected Boolean m_IsMale_changed = false;

		/**
		* This property specify if the object is only a reference (ID).
		*/
		public Boolean isReference { get; set; }
		
		public Int32 ID { get; protected set; }

		public String LoginName
		{
			get
			{
				return m_LoginName;
			}
			set
			{
				m_LoginName = value;
				m_LoginName_changed = true;
			}
		}

		public String Prename
		{
			get
			{
				return m_Prename;
			}
			set
			{
				m_Prename = value;
				m_Prename_changed = true;
			}
		}

		public String LastName
		{
			get
			{
				return m_LastName;
			}
			set
			{
				m_LastName = value;
				m_LastName_changed = true;
			}
		}

		public String Phone
		{
			get
			{
				return m_Phone;
			}
			set
			{
				m_Phone = value;
				m_Phone_changed = true;
			}
		}

		public String Fax
		{
			get
			{
				return m_Fax;
			}
			set
			{
				m_Fax = value;
				m_Fax_changed = true;
			}
		}

		public String EMail
		{
			get
			{
				return m_EMail;
			}
			set
			{
				m_EMail = value;
				m_EMail_changed = true;
			}
		}

		public Company Company
		{
			get
			{
				return m_Company;
			}
			set
			{
				m_Company = value;
				m_Company_changed = true;
			}
		}

		/// <summary>
		/// Unlike the Company setter, this lets a caller attach a company without marking it for
		/// sending by passing changed = false.
		/// </summary>
		public void SetCompany(Company value, Boolean changed = true)
		{
			m_Company = value;
			m_Company_changed = changed;
		}

		public String IsMale
		{
			get
			{
				return m_IsMale;
			}
			set
			{
				m_IsMale = value;
				m_IsMale_changed = true;
			}
		}

		/// <summary>
		/// FromXml replaces this list wholesale when the reply contains a Networks element;
		/// otherwise the empty list from the constructor stays.
		/// </summary>
		public SList<Network> Networks { get; protected set; }

		public User()
		{
			Networks = new SList<Network>();
		}

		/**
		* This method determines if this object has to be sent to the server.
		*/
		public virtual Boolean Changed
		{
			get
			{
				// The company counts as changed even when the reference was not reassigned, as
				// long as the company object itself reports Changed.
				return m_LoginName_changed
					|| m_Prename_changed
					|| m_LastName_changed
					|| m_Phone_changed
					|| m_Fax_changed
					|| m_EMail_changed
					|| m_Company_changed
					|| (m_Company != null && m_Company.Changed)
					|| m_IsMale_changed
					|| Network.ListChanged(Networks);
			}
		}

		/// <summary>
		/// The result carries only the ID, so ToXml writes it as a UserReference element instead of
		/// field data.
		/// </summary>
		public virtual User GetReference()
		{
			return new User() { ID = ID, isReference = true };
		}

		/// <summary>
		/// List-level changes are checked first, then each current item's own Changed; the first
		/// hit returns true.
		/// </summary>
		public static Boolean ListChanged(SList<User> list)
		{
			if (list.Changed())
			{
				return true;
			}
			foreach (User child in list.GetItems())
			{
				if (child.Changed)
				{
					return true;
				}
			}
			return false;
		}

		/**
		* This class provides methods to serialize and deserialize the object.
		*/
		public class UserConverter
		{
			/// <summary>
			/// A null user writes nothing and still returns true, so the enclosing element stays
			/// empty.
			/// </summary>
			public static Boolean ToReferenceXml(User u, XmlWriter x)
			{
				if (u == null)
				{
					return true;
				}
				x.WriteStartElement("UserReference");
				x.WriteStartElement("ID");
				x.WriteValue(u.ID);
				x.WriteEndElement();
				x.WriteEndElement();
				return true;
			}

			/// <summary>
			/// ID is always written; the return value is true only if at least one changed field or
			/// network entry was written. Null returns true with no output, and a reference user
			/// delegates to ToReferenceXml. Passing "Company" as omitAttribute suppresses the
			/// Company element.
			/// </summary>
			public static Boolean ToXml(User u, XmlWriter x, String omitAttribute = null)
			{
				if (u == null)
				{
					return true;
				}
				if (u.isReference)
				{
					return ToReferenceXml(u, x);
				}

				Boolean ret = false;

				x.WriteStartElement("User");
				x.WriteStartElement("ID");
				x.WriteValue(u.ID);
				x.WriteEndElement();
				if (u.m_LoginName_changed)
				{
					ret = true;
					x.WriteStartElement("LoginName");
					x.WriteValue(u.LoginName);
                    x.WriteEndElement();
				}
				if (u.m_Prename_changed)
				{
					ret = true;
					x.WriteStartElement("Prename");
					x.WriteValue(u.Prename);
                    x.WriteEndElement();
				}
				if (u.m_LastName_changed)
				{
					ret = true;
					x.WriteStartElement("LastName");
					x.WriteValue(u.LastName);
                    x.WriteEndElement();
				}
				if (u.m_Phone_changed)
				{
					ret = true;
					x.WriteStartElement("Phone");
					x.WriteValue(u.Phone);
                    x.WriteEndElement();
				}
				if (u.m_Fax_changed)
				{
					ret = true;
					x.WriteStartElement("Fax");
					x.WriteValue(u.Fax);
                    x.WriteEndElement();
				}
				if (u.m_EMail_changed)
				{
					ret = true;
					x.WriteStartElement("EMail");
					x.WriteValue(u.EMail);
                    x.WriteEndElement();
				}
				// Written when the company was reassigned or has its own changes, unless the
				// caller asked to omit it.
				if ((u.m_Company_changed || (u.Company != null && u.Company.Changed)) && omitAttribute != "Company")
				{
					ret = true;
					x.WriteStartElement("Company");
					BusinessLogic.Company.CompanyConverter.ToXml(u.Company, x);
					x.WriteEndElement();
				}
				if (u.m_IsMale_changed)
				{
					ret = true;
					x.WriteStartElement("IsMale");
					x.WriteValue(u.IsMale);
                    x.WriteEndElement();
				}
				// The Networks element is always emitted, even when all three sections are empty.
				// Removed entries go as references, existing items only when changed, and added
				// items in full.
				x.WriteStartElement("Networks");
				if (u.Networks.GetRemovedItems().Count > 0)
				{
					x.WriteStartElement("Removed");
					foreach (Network child in u.Networks.GetRemovedItems())
					{
						ret = true;
						Network.NetworkConverter.ToReferenceXml(child, x);
					}
					x.WriteEndElement();
				}
				if (u.Networks.GetItems().Count > 0)
				{
					x.WriteStartElement("Items");
					foreach (Network child in u.Networks.GetItems())
					{
						if (child.Changed)
						{
							ret = true;
							Network.NetworkConverter.ToXml(child, x);
						}
					}
					x.WriteEndElement();
				}
				if (u.Networks.GetAddedItems().Count > 0)
				{
					x.WriteStartElement("Added");
					foreach (Network child in u.Networks.GetAddedItems())
					{
						ret = true;
						Network.NetworkConverter.ToXml(child, x);
					}
					x.WriteEndElement();
				}
				x.WriteEndElement();
				x.WriteEndElement();

				return ret;
			}

			/// <summary>
			/// "User" yields a full instance with every dirty flag cleared, "UserReference" yields
			/// an ID-only reference, and any other name throws. In the full form, each named child
			/// element must be present: the indexer returns null for a missing one and the property
			/// access then throws.
			/// </summary>
			public static User FromXml(XmlNode x)
			{
				if (x == null)
				{
					return null;
				}
				if(x.Name.Equals("User"))
				{
					User instance = new User();
					instance.ID =  Int32.Parse(x["ID"].InnerText);
					instance.m_LoginName =  x["LoginName"].InnerText;
					instance.m_LoginName_changed = false;
					instance.m_Prename =  x["Prename"].InnerText;
					instance.m_Prename_changed = false;
					instance.m_LastName =  x["LastName"].InnerText;
					instance.m_LastName_changed = false;
					instance.m_Phone =  x["Phone"].InnerText;
					instance.m_Phone_changed = false;
					instance.m_Fax =  x["Fax"].InnerText;
					instance.m_Fax_changed = false;
					instance.m_EMail =  x["EMail"].InnerText;
					instance.m_EMail_changed = false;
					// The Company element wraps a single company or company reference node, which
					// is why its first child is parsed.
					instance.m_Company =  BusinessLogic.Company.CompanyConverter.FromXml(x["Company"].FirstChild);
					instance.m_Company_changed = false;
					instance.m_IsMale =  x["IsMale"].InnerText;
					instance.m_IsMale_changed = false;
					if (x["Networks"] != null)
					{
						List<Network> list = new List<Network>();
						foreach (XmlNode child in x["Networks"].ChildNodes)
						{
							list.Add(Network.NetworkConverter.FromXml(child));
						}
						instance.Networks = new SList<Network>(list);
					}
					instance.isReference = false;
					return instance;
				}
				if (x.Name.Equals("UserReference"))
				{
					User reference = new User();
					reference.ID =  Int32.Parse(x["ID"].InnerText);
					reference.isReference = true;
					return reference;
				}
				throw new Exception("XML Error");
			}

			/// <summary>
			/// Updates u in place and returns it; a null u falls back to creating a new object. The
			/// company is refreshed through the converter's in-place overload, but Networks is
			/// rebuilt as a new list rather than merged. An unknown node name throws with the
			/// node's inner text as the message.
			/// </summary>
			public static User FromXml(User u, XmlNode x)
			{
				if (x == null)
				{
					return null;
				}
				if (u == null)
				{
					return FromXml(x);
				}
				else if (x.Name.Equals("User"))
				{
					u.ID =  Int32.Parse(x["ID"].InnerText);
					u.m_LoginName =  x["LoginName"].InnerText;
					u.m_LoginName_changed = false;
					u.m_Prename =  x["Prename"].InnerText;
					u.m_Prename_changed = false;
					u.m_LastName =  x["LastName"].InnerText;
					u.m_LastName_changed = false;
					u.m_Phone =  x["Phone"].InnerText;
					u.m_Phone_changed = false;
					u.m_Fax =  x["Fax"].InnerText;
					u.m_Fax_changed = false;
					u.m_EMail =  x["EMail"].InnerText;
					u.m_EMail_changed = false;
					u.m_Company =  BusinessLogic.Company.CompanyConverter.FromXml(u.m_Company, x["Company"].FirstChild);
					u.m_Company_changed = false;
					u.m_IsMale =  x["IsMale"].InnerText;
					u.m_IsMale_changed = false;
					if (x["Networks"] != null)
					{
						List<Network> list = new List<Network>();
						foreach (XmlNode child in x["Networks"].ChildNodes)
						{
							list.Add(Network.NetworkConverter.FromXml(child));
						}
						u.Networks = new SList<Network>(list);
					}
					u.isReference = false;
					return u;
				}
				else if (x.Name.Equals("UserReference"))
				{
					// Only ID and isReference change here; the other fields keep their previous
					// values.
					u.ID =  Int32.Parse(x["ID"].InnerText);
					u.isReference = true;
					return u;
				}
				throw new Exception(x.InnerText);
			}

		}

		/**
		* This class provides methods to query the object direct from the server.
		*/
		public class UserQuery
		{
			/// <summary>
			/// Each true flag adds an empty element of the same name inside the request, written by
			/// WriteFollow.
			/// </summary>
			public bool User_Company = false;
			public bool User_Networks = false;
			public bool Network_User = false;

			/**
			* This method executes a query and returns the object as result.
			* 
			* @return	User
			*/
			public User Execute(Int32 ID)
			{
				// Builds Get/UserReference containing the follow flags and the ID, then parses the
				// first child of the reply's root element as a single user.
				TextWriter writerRequest = new StringWriter();
				XmlTextWriter xmlWriterRequest = new XmlTextWriter(writerRequest);
				xmlWriterRequest.WriteStartDocument();
				xmlWriterRequest.WriteStartElement("Get");
				xmlWriterRequest.WriteStartElement("UserReference");
				WriteFollow(xmlWriterRequest);
				xmlWriterRequest.WriteStartElement("ID");
				xmlWriterRequest.WriteValue(ID);
				xmlWriterRequest.WriteEndElement();
				xmlWriterRequest.WriteEndElement();
				xmlWriterRequest.WriteEndElement();

				// The reply's ReturnStr must be well-formed XML, or LoadXml throws.
				MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, writerRequest.ToString());

				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.LoadXml(response.ReturnStr);
				return UserConverter.FromXml(xmlDoc.DocumentElement.FirstChild);
			}

			/**
			* This method executes a query and returns the objects as result.
			* 
			* @return	List<User>
			*/
			public List<User> Execute()
			{
				// Requests every user with Get/User plus the follow flags, and converts each child
				// of the reply's root into a User.
				TextWriter writerRequest = new StringWriter();
				XmlTextWriter xmlWriterRequest = new XmlTextWriter(writerRequest);
				xmlWriterRequest.WriteStartDocument();
				xmlWriterRequest.WriteStartElement("Get");
				xmlWriterRequest.WriteStartElement("User");
				WriteFollow(xmlWriterRequest);
				xmlWriterRequest.WriteEndElement();
				xmlWriterRequest.WriteEndElement();

				MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, writerRequest.ToString());

				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.LoadXml(response.ReturnStr);
				List<User> ret = new List<User>();
				foreach (XmlNode child in xmlDoc.DocumentElement.ChildNodes)
				{
					ret.Add(UserConverter.FromXml(child));
				}
				return ret;
			}

			/// <summary>
			/// Flags are written in a fixed order: User_Company, then User_Networks, then
			/// Network_User.
			/// </summary>
			public void WriteFollow(XmlTextWriter xmlWriter)
			{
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
			}
		}
	}
}
