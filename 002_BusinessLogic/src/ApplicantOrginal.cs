/*
 * Serializes ApplicantOrginal objects, which hold an integer key and an integer Name, between
 * objects and XML, and fetches them via the message component's get-object command. Query methods
 * build the request. The converter parses each returned node as a full object or an ID-only
 * reference. The Name change flag decides what ToXml writes back.
 */
using System;
using System.IO;
using BusinessLogic;
using System.Xml;
using VelneZa;
using System.Collections.Generic;

namespace BusinessLogic
{
	public class ApplicantOrginal
	{
		#region Fields

		// Primary key
		public int ID { get; protected set; }

		/// <summary>
		/// References carry only the ID, and ToXml routes them to ToReferenceXml.
		/// </summary>
		public bool isReference {get; set;}

		protected int m_Name;

		protected bool m_Name_changed = false;
		public int Name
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


		public class ApplicantOrginalQuery
	    {
			public ApplicantOrginal Execute(int ID)
			{
				TextWriter tw = new StringWriter();
				XmlTextWriter xmlWriter = new XmlTextWriter(tw);

				xmlWriter.WriteStartDocument();
				xmlWriter.WriteStartElement("Get");
				xmlWriter.WriteStartElement("ApplicantOrginalReference");

				// WriteFollow has an empty body here, so nothing is added between the reference
				// start tag and the ID.
				this.WriteFollow(xmlWriter);

                xmlWriter.WriteStartElement("ID");
		        xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();

				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();

				MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());

				XmlDocument xdoc = new XmlDocument();
				xdoc.XmlResolver = null;
				// Throws XmlException if ReturnStr is not well-formed XML.
				xdoc.LoadXml(response.ReturnStr);

				// Only the root's first child is converted, and any further children are ignored.
				return ApplicantOrginalConverter.FromXml(xdoc.DocumentElement.FirstChild);
			}

			/// <summary>
			/// Returns an empty list when the response root has no children.
			/// </summary>
			public List<ApplicantOrginal> Execute()
			{
				TextWriter tw = new StringWriter();
				XmlTextWriter xmlWriter = new XmlTextWriter(tw);

				xmlWriter.WriteStartDocument();
				xmlWriter.WriteStartElement("Get");
				xmlWriter.WriteStartElement("ApplicantOrginal");

				this.WriteFollow(xmlWriter);

				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();

				MessageCompClient.MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());

				XmlDocument xdoc = new XmlDocument();
				xdoc.XmlResolver = null;
				xdoc.LoadXml(response.ReturnStr);

				List<ApplicantOrginal> list = new List<ApplicantOrginal>();

				foreach (XmlNode xmlNode in xdoc.DocumentElement.ChildNodes)
				{
					list.Add(ApplicantOrginalConverter.FromXml(xmlNode));
				}

				return list;
			}

			public void WriteFollow(XmlTextWriter xmlWriter)
			{
			}
		}
		/// <summary>
		/// Depends on the single Name flag, so ListChanged sees an item as changed only after its
		/// Name setter has run.
		/// </summary>
		public virtual bool Changed 
		{ 
		   get 
		   { 
				if(this.m_Name_changed)
			 return true;
			return false;
		   }
		}


		public class ApplicantOrginalConverter
		{
			/// <summary>
			/// ID-only form used for references. A null input writes nothing but returns true, the
			/// same as a successful write.
			/// </summary>
			public static bool ToReferenceXml(ApplicantOrginal u, XmlWriter x)
			{
				if (u == null)
					return true;

				x.WriteStartElement("ApplicantOrginalReference");

				// Primary key
		        x.WriteStartElement("ID");
		        x.WriteValue(u.ID);
		        x.WriteEndElement();


				x.WriteEndElement();

				return true;
			}

			public static bool ToXml(ApplicantOrginal u, XmlWriter x,  string omitAttribute = null)
			{
				if (u == null)
					return true;

				// Reference objects never reach the full branch, so their Name is never written
				// even when changed.
				if(u.isReference)
				{
					return ApplicantOrginal.ApplicantOrginalConverter.ToReferenceXml(u, x);
				}
				bool haveWritten = false;
				x.WriteStartElement("ApplicantOrginal");

				// Primary key
		        x.WriteStartElement("ID");
		        x.WriteValue(u.ID);
		        x.WriteEndElement();

				// The ID is written unconditionally, so the element always identifies the object.
				// Name follows only when modified.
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

			public static ApplicantOrginal FromXml(XmlNode x)
			{
		        if (x == null)
			        return null;

		        if (x.Name.Equals("ApplicantOrginal"))
		        {
					ApplicantOrginal	u = new ApplicantOrginal
					{
						ID = System.Int32.Parse(x["ID"].InnerText)
						,m_Name = System.Int32.Parse(x["Name"].InnerText)
						,m_Name_changed = false
						,isReference = false
					};
					return u;
				}
				else
				{
					if (x.Name.Equals("ApplicantOrginalReference"))
					{
						ApplicantOrginal	u = new ApplicantOrginal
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
			/// Refreshes u in place from a full node and resets its change flag, so edits made
			/// before the call are discarded.
			/// </summary>
			public static ApplicantOrginal FromXml(ApplicantOrginal u, XmlNode x)
			{
		        if (x == null)
			        return null;

				if(u == null)
					return ApplicantOrginal.ApplicantOrginalConverter.FromXml(x);



		        if (x.Name.Equals("ApplicantOrginal"))
		        {
					u.ID = System.Int32.Parse(x["ID"].InnerText);
					u.m_Name = System.Int32.Parse(x["Name"].InnerText);
					u.m_Name_changed = false;
					u.isReference = false;
					return u;
				}
				else
				{
					// For a reference node, u keeps its previous Name and change flag while being
					// marked as a reference.
					if (x.Name.Equals("ApplicantOrginalReference"))
					{
					u.ID = System.Int32.Parse(x["ID"].InnerText);
					u.isReference = true;
				
						return u;
					}
				}

		        throw new Exception(x.InnerText);
		    }
		}

		/// <summary>
		/// Produces a new ID-only instance and leaves this object unchanged.
		/// </summary>
		public virtual ApplicantOrginal GetReference()
		{
			ApplicantOrginal u = new ApplicantOrginal()
			{
				ID = this.ID
				,isReference = true
			};
			return u;
		}

		/// <summary>
		/// Checks the list's own Changed first, then the items in order, returning at the first
		/// changed one. If both checks are false, the result is false.
		/// </summary>
		public static bool ListChanged(SList<ApplicantOrginal> list)
		{
			// if list has been changed
			if (list.Changed())
				return true;

			// if items have been changed
			foreach (ApplicantOrginal item in list.GetItems())
			{
				if (item.Changed)
					return true;
			}

			return false;
		}
	}
}
