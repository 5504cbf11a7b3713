/*
 * Models a named user group whose Name carries a dirty flag and whose GroupRelations list links it
 * to users. UserGroupConverter writes the Id, a changed name and the relation list split into
 * Removed, Items and Added sections. Reading replaces the relation list and points each relation's
 * Group back at the group being filled. UserGroupQuery sends Get requests through SimpleInterface
 * and parses the reply with the same converter.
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
	public class UserGroup
	{
		/// <summary>
		/// Set by the Name setter, cleared by FromXml, and checked by ToXml to decide whether Name
		/// is sent.
		/// </summary>
		protected String m_Name;
		protected Boolean m_Name_changed = false;

		/**
		* This property specify if the object is only a reference (ID).
		*/
		public Boolean isReference { get; set; }
		
		public Int32 Id { get; protected set; }

		public String Name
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
		/// Replaced wholesale by FromXml when the reply has a GroupRelations element.
		/// </summary>
		public SList<UserGroupRelation> GroupRelations { get; protected set; }

		public UserGroup()
		{
			GroupRelations = new SList<UserGroupRelation>();
		}

		/**
		* This method determines if this object has to be sent to the server.
		*/
		public virtual Boolean Changed
		{
			get
			{
				// UserGroupRelation.Changed always returns false, so only additions or removals in
				// the list itself can make this part true.
				return m_Name_changed
					|| UserGroupRelation.ListChanged(GroupRelations);
			}
		}

		/// <summary>
		/// The returned object carries only Id, so ToXml emits a UserGroupReference for it.
		/// </summary>
		public virtual UserGroup GetReference()
		{
			return new UserGroup() { Id = Id, isReference = true };
		}

		/// <summary>
		/// The list's own changes are checked first, then each item; the first changed one ends the
		/// loop.
		/// </summary>
		public static Boolean ListChanged(SList<UserGroup> list)
		{
			if (list.Changed())
			{
				return true;
			}
			foreach (UserGroup child in list.GetItems())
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
		public class UserGroupConverter
		{
			/// <summary>
			/// A null group writes nothing and returns true.
			/// </summary>
			public static Boolean ToReferenceXml(UserGroup u, XmlWriter x)
			{
				if (u == null)
				{
					return true;
				}
				x.WriteStartElement("UserGroupReference");
				x.WriteStartElement("Id");
				x.WriteValue(u.Id);
				x.WriteEndElement();
				x.WriteEndElement();
				return true;
			}

			/// <summary>
			/// Id is always written. The result is true only when Name changed or a relation entry
			/// was written. Relations are written with "Group" as the attribute to omit.
			/// </summary>
			public static Boolean ToXml(UserGroup u, XmlWriter x, String omitAttribute = null)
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

				x.WriteStartElement("UserGroup");
				x.WriteStartElement("Id");
				x.WriteValue(u.Id);
				x.WriteEndElement();
				if (u.m_Name_changed)
				{
					ret = true;
					x.WriteStartElement("Name");
					x.WriteValue(u.Name);
                    x.WriteEndElement();
				}
				x.WriteStartElement("GroupRelations");
				// Removed relations are sent as references built from their Group and User keys.
				if (u.GroupRelations.GetRemovedItems().Count > 0)
				{
					x.WriteStartElement("Removed");
					foreach (UserGroupRelation child in u.GroupRelations.GetRemovedItems())
					{
						ret = true;
						UserGroupRelation.UserGroupRelationConverter.ToReferenceXml(child, x);
					}
					x.WriteEndElement();
				}
				if (u.GroupRelations.GetItems().Count > 0)
				{
					x.WriteStartElement("Items");
					foreach (UserGroupRelation child in u.GroupRelations.GetItems())
					{
						// Because UserGroupRelation.Changed always returns false, nothing is
						// written inside Items; only the Removed and Added sections carry
						// relations.
						if (child.Changed)
						{
							ret = true;
							UserGroupRelation.UserGroupRelationConverter.ToXml(child, x, "Group");
						}
					}
					x.WriteEndElement();
				}
				if (u.GroupRelations.GetAddedItems().Count > 0)
				{
					x.WriteStartElement("Added");
					foreach (UserGroupRelation child in u.GroupRelations.GetAddedItems())
					{
						ret = true;
						UserGroupRelation.UserGroupRelationConverter.ToXml(child, x, "Group");
					}
					x.WriteEndElement();
				}
				x.WriteEndElement();
				x.WriteEndElement();

				return ret;
			}

			/// <summary>
			/// "UserGroup" yields a full instance with the name flag cleared, "UserGroupReference"
			/// yields an Id-only object, and anything else throws. The Id and Name child elements
			/// must exist, or the null indexer result throws.
			/// </summary>
			public static UserGroup FromXml(XmlNode x)
			{
				if (x == null)
				{
					return null;
				}
				if(x.Name.Equals("UserGroup"))
				{
					UserGroup instance = new UserGroup();
					instance.Id =  Int32.Parse(x["Id"].InnerText);
					instance.m_Name =  x["Name"].InnerText;
					instance.m_Name_changed = false;
					if (x["GroupRelations"] != null)
					{
						List<UserGroupRelation> list = new List<UserGroupRelation>();
						foreach (XmlNode child in x["GroupRelations"].ChildNodes)
						{
							UserGroupRelation childObj = UserGroupRelation.UserGroupRelationConverter.FromXml(child);
							// Each relation's Group is replaced by the group being built, without
							// marking it, so the relation and its owner are the same object.
							childObj.SetGroup(instance, false);
							list.Add(childObj);
						}
						instance.GroupRelations = new SList<UserGroupRelation>(list);
					}
					instance.isReference = false;
					return instance;
				}
				if (x.Name.Equals("UserGroupReference"))
				{
					UserGroup reference = new UserGroup();
					reference.Id =  Int32.Parse(x["Id"].InnerText);
					reference.isReference = true;
					return reference;
				}
				throw new Exception("XML Error");
			}

			/// <summary>
			/// Fills u in place and returns it, or creates a new group if u is null. Relations are
			/// always rebuilt as new objects pointing back to u. Other node names throw with the
			/// node text as the message.
			/// </summary>
			public static UserGroup FromXml(UserGroup u, XmlNode x)
			{
				if (x == null)
				{
					return null;
				}
				if (u == null)
				{
					return FromXml(x);
				}
				else if (x.Name.Equals("UserGroup"))
				{
					u.Id =  Int32.Parse(x["Id"].InnerText);
					u.m_Name =  x["Name"].InnerText;
					u.m_Name_changed = false;
					if (x["GroupRelations"] != null)
					{
						List<UserGroupRelation> list = new List<UserGroupRelation>();
						foreach (XmlNode child in x["GroupRelations"].ChildNodes)
						{
							UserGroupRelation childObj = UserGroupRelation.UserGroupRelationConverter.FromXml(child);
							childObj.SetGroup(u, false);
							list.Add(childObj);
						}
						u.GroupRelations = new SList<UserGroupRelation>(list);
					}
					u.isReference = false;
					return u;
				}
				else if (x.Name.Equals("UserGroupReference"))
				{
					// Only Id and isReference are touched; Name and the relations keep their
					// previous values.
					u.Id =  Int32.Parse(x["Id"].InnerText);
					u.isReference = true;
					return u;
				}
				throw new Exception(x.InnerText);
			}

		}

		/**
		* This class provides methods to query the object direct from the server.
		*/
		public class UserGroupQuery
		{
			/// <summary>
			/// When true, an empty UserGroup_GroupRelations element is added to the request by
			/// WriteFollow.
			/// </summary>
			public bool UserGroup_GroupRelations = false;

			/**
			* This method executes a query and returns the object as result.
			* 
			* @return	UserGroup
			*/
			public UserGroup Execute(Int32 Id)
			{
				// Builds Get/UserGroupReference with the follow flag and the Id, then parses the
				// first child of the reply's root element.
				TextWriter writerRequest = new StringWriter();
				XmlTextWriter xmlWriterRequest = new XmlTextWriter(writerRequest);
				xmlWriterRequest.WriteStartDocument();
				xmlWriterRequest.WriteStartElement("Get");
				xmlWriterRequest.WriteStartElement("UserGroupReference");
				WriteFollow(xmlWriterRequest);
				xmlWriterRequest.WriteStartElement("Id");
				xmlWriterRequest.WriteValue(Id);
				xmlWriterRequest.WriteEndElement();
				xmlWriterRequest.WriteEndElement();
				xmlWriterRequest.WriteEndElement();

				MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, writerRequest.ToString());

				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.LoadXml(response.ReturnStr);
				return UserGroupConverter.FromXml(xmlDoc.DocumentElement.FirstChild);
			}

			/**
			* This method executes a query and returns the objects as result.
			* 
			* @return	List<UserGroup>
			*/
			public List<UserGroup> Execute()
			{
				// Requests all groups with Get/UserGroup and converts each child of the reply's
				// root into a group.
				TextWriter writerRequest = new StringWriter();
				XmlTextWriter xmlWriterRequest = new XmlTextWriter(writerRequest);
				xmlWriterRequest.WriteStartDocument();
				xmlWriterRequest.WriteStartElement("Get");
				xmlWriterRequest.WriteStartElement("UserGroup");
				WriteFollow(xmlWriterRequest);
				xmlWriterRequest.WriteEndElement();
				xmlWriterRequest.WriteEndElement();

				MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, writerRequest.ToString());

				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.LoadXml(response.ReturnStr);
				List<UserGroup> ret = new List<UserGroup>();
				foreach (XmlNode child in xmlDoc.DocumentElement.ChildNodes)
				{
					ret.Add(UserGroupConverter.FromXml(child));
				}
				return ret;
			}

			public void WriteFollow(XmlTextWriter xmlWriter)
			{
				if(UserGroup_GroupRelations)
				{
					xmlWriter.WriteStartElement("UserGroup_GroupRelations");
					xmlWriter.WriteEndElement();
				}
			}
		}
	}
}
