/*
 * Represents a link between a UserGroup and a User, identified only by that pair and without
 * editable fields of its own, so Changed is always false. CreateItem and DeleteItem send Create
 * and Delete requests built by the converter. The converter writes both ends as references in the
 * full and the reference form alike. UserGroupRelationQuery looks a relation up by its pair or
 * fetches all of them, and the results are parsed with the same converter.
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
	public class UserGroupRelation
	{
		public UserGroup Group { get; set; }
		/// <summary>
		/// Only assigns Group. UserGroup's FromXml calls this to point each parsed relation at its
		/// owning group.
		/// </summary>
		public void SetGroup(UserGroup value, Boolean changed = true)
		{
			Group = value;
		}

		public User User { get; set; }
		/// <summary>
		/// Only assigns User; it raises no change flag.
		/// </summary>
		public void SetUser(User value, Boolean changed = true)
		{
			User = value;
		}

		/**
		* This property specify if the object is only a reference (ID).
		*/
		public Boolean isReference { get; set; }
		

		public UserGroupRelation()
		{
		}

		/**
		* This method determines if this object has to be sent to the server.
		*/
		public virtual Boolean Changed
		{
			get
			{
				// A relation has no fields that can be edited, so it is only sent when it is added
				// to or removed from a list.
				return false;
			}
		}

		public virtual UserGroupRelation GetReference()
		{
			// The reference shares the same Group and User objects as this relation; they are not
			// copied.
			return new UserGroupRelation() { Group = Group, User = User, isReference = true };
		}

		/// <summary>
		/// Since Changed is always false, the result depends only on the list's own Changed().
		/// </summary>
		public static Boolean ListChanged(SList<UserGroupRelation> list)
		{
			if (list.Changed())
			{
				return true;
			}
			foreach (UserGroupRelation child in list.GetItems())
			{
				if (child.Changed)
				{
					return true;
				}
			}
			return false;
		}

		/**
		* This method creates the object on the server.
		*/
		public static void CreateItem(UserGroupRelation item)
		{
			TextWriter writerRequest = new StringWriter();
			XmlTextWriter xmlWriterRequest = new XmlTextWriter(writerRequest);
			xmlWriterRequest.WriteStartDocument();
			xmlWriterRequest.WriteStartElement("Create");
			UserGroupRelation.UserGroupRelationConverter.ToXml(item, xmlWriterRequest);
			xmlWriterRequest.WriteEndElement();

			// Uses the same command id as the queries; only the root element of the request
			// differs.
			MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, writerRequest.ToString());

			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(response.ReturnStr);
			UserGroupRelation.UserGroupRelationConverter.FromXml(item, xmlDoc.DocumentElement.FirstChild);
		}

		/**
		* This method deletes the object on the server.
		*/
		public static void DeleteItem(UserGroupRelation item)
		{
			TextWriter writerRequest = new StringWriter();
			XmlTextWriter xmlWriterRequest = new XmlTextWriter(writerRequest);
			xmlWriterRequest.WriteStartDocument();
			xmlWriterRequest.WriteStartElement("Delete");
			UserGroupRelation.UserGroupRelationConverter.ToReferenceXml(item, xmlWriterRequest);
			xmlWriterRequest.WriteEndElement();

			MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, writerRequest.ToString());

			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(response.ReturnStr);
		}

		/**
		* This class provides methods to serialize and deserialize the object.
		*/
		public class UserGroupRelationConverter
		{
			/// <summary>
			/// Both ends are nested as their own reference elements. A null Group or User leaves
			/// its wrapper element empty, because their ToReferenceXml writes nothing for null.
			/// </summary>
			public static Boolean ToReferenceXml(UserGroupRelation u, XmlWriter x)
			{
				if (u == null)
				{
					return true;
				}
				x.WriteStartElement("UserGroupRelationReference");
				x.WriteStartElement("Group");
				UserGroup.UserGroupConverter.ToReferenceXml(u.Group, x);
				x.WriteEndElement();
				x.WriteStartElement("User");
				User.UserConverter.ToReferenceXml(u.User, x);
				x.WriteEndElement();
				x.WriteEndElement();
				return true;
			}

			/// <summary>
			/// The element content matches the reference form, and omitAttribute is not consulted.
			/// ret is never set, so a non-null, non-reference relation returns false, while null or
			/// a reference returns true.
			/// </summary>
			public static Boolean ToXml(UserGroupRelation u, XmlWriter x, String omitAttribute = null)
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


				x.WriteStartElement("UserGroupRelation");
				x.WriteStartElement("Group");
				UserGroup.UserGroupConverter.ToReferenceXml(u.Group, x);
				x.WriteEndElement();
				x.WriteStartElement("User");
				User.UserConverter.ToReferenceXml(u.User, x);
				x.WriteEndElement();


				x.WriteEndElement();

				return ret;
			}

			/// <summary>
			/// Both forms build a new relation from the nested Group and User nodes and differ only
			/// in isReference; any other name throws.
			/// </summary>
			public static UserGroupRelation FromXml(XmlNode x)
			{
				if (x == null)
				{
					return null;
				}
				if(x.Name.Equals("UserGroupRelation"))
				{
					return new UserGroupRelation()
					{
						Group =  UserGroup.UserGroupConverter.FromXml(x["Group"].FirstChild),
						User =  User.UserConverter.FromXml(x["User"].FirstChild),
						isReference = false
					};
				}
				if (x.Name.Equals("UserGroupRelationReference"))
				{
					// In the reference form, Group and User also each wrap a reference node, so
					// their first child is parsed.
					return new UserGroupRelation()
					{
						Group =  UserGroup.UserGroupConverter.FromXml(x["Group"].FirstChild),
						User =  User.UserConverter.FromXml(x["User"].FirstChild),
						isReference = true
					};
				}
				throw new Exception("XML Error");
			}

			/// <summary>
			/// The full form refreshes the existing Group and User objects in place rather than
			/// assigning new ones. The reference form replaces both with newly parsed objects. A
			/// null u falls back to creating a new relation.
			/// </summary>
			public static UserGroupRelation FromXml(UserGroupRelation u, XmlNode x)
			{
				if (x == null)
				{
					return null;
				}
				if (u == null)
				{
					return FromXml(x);
				}
				else if (x.Name.Equals("UserGroupRelation"))
				{
					UserGroup.UserGroupConverter.FromXml(u.Group, x["Group"].FirstChild);
					User.UserConverter.FromXml(u.User, x["User"].FirstChild);
					u.isReference = false;
					return u;
				}
				else if (x.Name.Equals("UserGroupRelationReference"))
				{
					u.Group =  UserGroup.UserGroupConverter.FromXml(x["Group"].FirstChild);
					u.User =  User.UserConverter.FromXml(x["User"].FirstChild);
					u.isReference = true;
					return u;
				}
				throw new Exception(x.InnerText);
			}

		}

		/**
		* This class provides methods to query the object direct from the server.
		*/
		public class UserGroupRelationQuery
		{
			/**
			* This method executes a query and returns the object as result.
			* 
			* @return	UserGroupRelation
			*/
			public UserGroupRelation Execute(UserGroup Group, User User)
			{
				// Identifies the relation by the references of both ends inside
				// Get/UserGroupRelationReference, then parses the first child of the reply's root
				// element.
				TextWriter writerRequest = new StringWriter();
				XmlTextWriter xmlWriterRequest = new XmlTextWriter(writerRequest);
				xmlWriterRequest.WriteStartDocument();
				xmlWriterRequest.WriteStartElement("Get");
				xmlWriterRequest.WriteStartElement("UserGroupRelationReference");
				WriteFollow(xmlWriterRequest);
				xmlWriterRequest.WriteStartElement("Group");
				UserGroup.UserGroupConverter.ToReferenceXml(Group, xmlWriterRequest);
				xmlWriterRequest.WriteEndElement();
				xmlWriterRequest.WriteStartElement("User");
				User.UserConverter.ToReferenceXml(User, xmlWriterRequest);
				xmlWriterRequest.WriteEndElement();
				xmlWriterRequest.WriteEndElement();
				xmlWriterRequest.WriteEndElement();

				MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, writerRequest.ToString());

				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.LoadXml(response.ReturnStr);
				return UserGroupRelationConverter.FromXml(xmlDoc.DocumentElement.FirstChild);
			}

			/**
			* This method executes a query and returns the objects as result.
			* 
			* @return	List<UserGroupRelation>
			*/
			public List<UserGroupRelation> Execute()
			{
				// Requests all relations with Get/UserGroupRelation and converts each child of the
				// reply's root element.
				TextWriter writerRequest = new StringWriter();
				XmlTextWriter xmlWriterRequest = new XmlTextWriter(writerRequest);
				xmlWriterRequest.WriteStartDocument();
				xmlWriterRequest.WriteStartElement("Get");
				xmlWriterRequest.WriteStartElement("UserGroupRelation");
				WriteFollow(xmlWriterRequest);
				xmlWriterRequest.WriteEndElement();
				xmlWriterRequest.WriteEndElement();

				MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, writerRequest.ToString());

				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.LoadXml(response.ReturnStr);
				List<UserGroupRelation> ret = new List<UserGroupRelation>();
				foreach (XmlNode child in xmlDoc.DocumentElement.ChildNodes)
				{
					ret.Add(UserGroupRelationConverter.FromXml(child));
				}
				return ret;
			}

			/// <summary>
			/// Writes nothing; relations have no follow flags.
			/// </summary>
			public void WriteFollow(XmlTextWriter xmlWriter)
			{
			}
		}
	}
}
