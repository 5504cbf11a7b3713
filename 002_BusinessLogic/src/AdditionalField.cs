/*
 * Maps an entity with an integer key and a string Name to and from XML, and loads it through the
 * message component's get-object command. The nested query writes a Get request, sends it and
 * passes the response nodes to the nested converter. The converter builds either a full object or
 * an ID-only reference. Setting Name raises a flag that decides what ToXml writes and what Changed
 * and ListChanged report.
 */
using System;
using System.IO;
using BusinessLogic;
using System.Xml;
using VelneZa;
using System.Collections.Generic;

namespace BusinessLogic
{
	public class AdditionalField
	{
		#region Fields

		// Primary key
		public int ID { get; protected set; }

		/// <summary>
		/// When true, the object stands for another by ID alone: ToXml writes it as an
		/// AdditionalFieldReference element, and FromXml sets this for reference nodes.
		/// </summary>
		public bool isReference {get; set;}

		protected string m_Name;

		protected bool m_Name_changed = false;
		public string Name
		{
		  get
		  {
		     return this.m_Name;
		  }

		  set
		  {
		     this.m_Name = value;
		     this.m_Name_changed = true;
		  }
	    }

		#endregion Fields


		public class AdditionalFieldQuery
	    {
			/// <summary>
			/// For ID 7 this sends
			/// &lt;Get&gt;&lt;AdditionalFieldReference&gt;&lt;ID&gt;7&lt;/ID&gt;&lt;/AdditionalFieldReference&gt;&lt;/Get&gt;
			/// and converts the first child of the response root.
			/// </summary>
			public AdditionalField Execute(int ID)
			{
				TextWriter tw = new StringWriter();
				XmlTextWriter xmlWriter = new XmlTextWriter(tw);

				xmlWriter.WriteStartDocument();
				xmlWriter.WriteStartElement("Get");
				xmlWriter.WriteStartElement("AdditionalFieldReference");

				this.WriteFollow(xmlWriter);

                xmlWriter.WriteStartElement("ID");
		        xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();

				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();

				MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());

				XmlDocument xdoc = new XmlDocument();
				// With no resolver, LoadXml does not fetch external resources that the response
				// refers to.
				xdoc.XmlResolver = null;
				xdoc.LoadXml(response.ReturnStr);

				// If the response root has no children, FirstChild is null and FromXml returns
				// null instead of throwing.
				return AdditionalFieldConverter.FromXml(xdoc.DocumentElement.FirstChild);
			}

			public List<AdditionalField> Execute()
			{
				TextWriter tw = new StringWriter();
				XmlTextWriter xmlWriter = new XmlTextWriter(tw);

				xmlWriter.WriteStartDocument();
				xmlWriter.WriteStartElement("Get");
				xmlWriter.WriteStartElement("AdditionalField");

				this.WriteFollow(xmlWriter);

				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();

				MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());

				XmlDocument xdoc = new XmlDocument();
				xdoc.XmlResolver = null;
				xdoc.LoadXml(response.ReturnStr);

				List<AdditionalField> list = new List<AdditionalField>();

				foreach (XmlNode xmlNode in xdoc.DocumentElement.ChildNodes)
				{
					list.Add(AdditionalFieldConverter.FromXml(xmlNode));
				}

				return list;
			}

			public void WriteFollow(XmlTextWriter xmlWriter)
			{
			}
		}
		public virtual bool Changed 
		{ 
		   get 
		   { 
				if(this.m_Name_changed)
			 return true;
			return false;
		   }
		}


		public class AdditionalFieldConverter
		{
			public static bool ToReferenceXml(AdditionalField u, XmlWriter x)
			{
				if (u == null)
					return true;

				x.WriteStartElement("AdditionalFieldReference");

				// Primary key
		        x.WriteStartElement("ID");
		        x.WriteValue(u.ID);
		        x.WriteEndElement();


				x.WriteEndElement();

				return true;
			}

			/// <summary>
			/// The return value says whether any non-key field was written. An unchanged full
			/// object still yields an element holding only its ID and returns false, while a
			/// reference delegates and returns true.
			/// </summary>
			public static bool ToXml(AdditionalField u, XmlWriter x,  string omitAttribute = null)
			{
				if (u == null)
					return true;

				if(u.isReference)
				{
					return AdditionalField.AdditionalFieldConverter.ToReferenceXml(u, x);
				}
				bool haveWritten = false;
				x.WriteStartElement("AdditionalField");

				// Primary key
		        x.WriteStartElement("ID");
		        x.WriteValue(u.ID);
		        x.WriteEndElement();

				if(u.m_Name_changed)
				{
					haveWritten = true;
  			        x.WriteStartElement("Name");
		            x.WriteValue(u.Name);
		            x.WriteEndElement();
				}

				x.WriteEndElement();

				return haveWritten;
			}

			/// <summary>
			/// Builds a new object from a full or reference node. A null node gives null and any
			/// other element name throws. A missing ID or Name child makes the indexer return null,
			/// so the InnerText access fails.
			/// </summary>
			public static AdditionalField FromXml(XmlNode x)
			{
		        if (x == null)
			        return null;

		        if (x.Name.Equals("AdditionalField"))
		        {
					AdditionalField	u = new AdditionalField
					{
						ID = System.Int32.Parse(x["ID"].InnerText)
						,m_Name = x["Name"].InnerText
						,m_Name_changed = false
						,isReference = false
					};
					return u;
				}
				else
				{
					if (x.Name.Equals("AdditionalFieldReference"))
					{
						AdditionalField	u = new AdditionalField
						{
							ID = System.Int32.Parse(x["ID"].InnerText),
							isReference = true
						};

						return u;
					}
				}

		        throw new Exception("XML Error");
			}

			/// <summary>
			/// Overwrites an existing instance in place. A null node returns null even when u is
			/// given, and a null u falls back to creating a new object.
			/// </summary>
			public static AdditionalField FromXml(AdditionalField u, XmlNode x)
			{
		        if (x == null)
			        return null;

				if(u == null)
					return AdditionalField.AdditionalFieldConverter.FromXml(x);



		        if (x.Name.Equals("AdditionalField"))
		        {
					u.ID = System.Int32.Parse(x["ID"].InnerText);
					u.m_Name = x["Name"].InnerText;
					u.m_Name_changed = false;
					u.isReference = false;
					return u;
				}
				else
				{
					// A reference node updates only ID and the flag, leaving any earlier Name and
					// its change flag untouched.
					if (x.Name.Equals("AdditionalFieldReference"))
					{
					u.ID = System.Int32.Parse(x["ID"].InnerText);
					u.isReference = true;
				
						return u;
					}
				}

		        throw new Exception(x.InnerText);
		    }
		}

		public virtual AdditionalField GetReference()
		{
			AdditionalField u = new AdditionalField()
			{
				ID = this.ID
				,isReference = true
			};
			return u;
		}

		/// <summary>
		/// True if the list itself reports a change or any item has a changed Name. An unchanged
		/// list with no items gives false.
		/// </summary>
		public static bool ListChanged(SList<AdditionalField> list)
		{
			// if list has been changed
			if (list.Changed())
				return true;

			// if items have been changed
			foreach (AdditionalField item in list.GetItems())
			{
				if (item.Changed)
					return true;
			}

			return false;
		}
	}
}
