/*
 * Models a network with a name and a tracked list of users, and converts it to and from the XML
 * used by the message component. The Name setter flags a change, and Changed also reports changes
 * in the user list, so ToXml sends a network when either part moved. ToXml nests users under a
 * User element split into Removed, Items and Added groups, while FromXml rebuilds the list from
 * the User element's children. NetworkQuery builds Get requests for one network or for all, adding
 * an empty marker element for each of its three flags that is true.
 */
using System;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using VelneZa;
using VelneZa.MessageCompClient;

namespace BusinessLogic
{

    public class Network
    {
        protected string m_Name;
        protected bool m_Name_changed; 

		/// <summary>
		/// The setter is protected, so the ID is assigned only by the converter when it reads XML.
		/// </summary>
		public int ID { get; protected set; }

        public bool isReference { get; set; }

        public string Name
        { 
            get 
            {
                return m_Name;
            }
            set 	
            { 
                this.m_Name = value;
                m_Name_changed = true;
            } 
        }

        /// <summary>
        /// Inside this class the name User means this property, so the User type and its converter
        /// are reached as BusinessLogic.User below.
        /// </summary>
        public SList<User> User { get; protected set; }

        /// <summary>
        /// The list starts empty, so a network built here, or read by the one-argument FromXml
        /// without a User element, has a non-null list.
        /// </summary>
        public Network()
        {
            this.User = new SList<User>();
        }

        public virtual bool Changed 
        { 
            get 
            {
// True when Name was set or when the User type's ListChanged returns true for the user list.
return m_Name_changed || BusinessLogic.User.ListChanged(this.User);
            }
        }

        /// <summary>
        /// The reference copy has only the ID and the empty user list from the constructor.
        /// </summary>
        public virtual Network GetReference()
        {
            return new Network { ID = ID, isReference = true };
        }

        /// <summary>
        /// Short-circuits on the list's own Changed() first, then on the first current network
        /// whose Changed is true, which includes changes among its users.
        /// </summary>
        public static bool ListChanged(SList<Network> list)
        {
            if (list.Changed())
                return true;
            foreach (Network r in list.GetItems())
            {
                if (r.Changed)
                    return true;
            }
            return false;
        }

        public class NetworkConverter
        {
            public static bool ToReferenceXml(Network u, XmlWriter x)
            {

                if (u == null)
                {
                    return true;
                }
                x.WriteStartElement("NetworkReference");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();

                x.WriteEndElement();

                return true;
            }

            public static bool ToXml(Network u, XmlWriter x, string omitAttribute = null)
            {
                if (u == null)
                {
                    return true;
                }

                // A reference writes just NetworkReference with the ID, and the user list is not
                // sent.
                if (u.isReference)
                    return ToReferenceXml(u, x);

                bool anyChanged = false;

                x.WriteStartElement("Network");
                x.WriteStartElement("ID");
                x.WriteValue(u.ID);
                x.WriteEndElement();
                if (u.m_Name_changed)
                {
                    anyChanged = true;
                    x.WriteStartElement("Name");
                    x.WriteValue(u.Name);
                    x.WriteEndElement();
                }

                // The User wrapper is written every time, even when all three groups below are
                // empty.
                x.WriteStartElement("User");

                // Removed users go out as references only, and each one marks the network changed.
                List<User> removed = u.User.GetRemovedItems();
                if (removed.Count > 0)
                {
                    x.WriteStartElement("Removed");
                    foreach (User w in removed)
                    {
                        anyChanged = true;
                        BusinessLogic.User.UserConverter.ToReferenceXml(w, x);
                    }
                    x.WriteEndElement();
                }

                // The Items wrapper appears whenever the list has items, but only users whose
                // Changed is true are written inside it; unchanged items do not set anyChanged.
                List<User> items = u.User.GetItems();
                if (items.Count > 0)
                {
                    x.WriteStartElement("Items");
                    foreach (User w in items)
                    {
                        if (w.Changed)
                        {
                            anyChanged = true;
                            BusinessLogic.User.UserConverter.ToXml(w, x, null);
                        }
                    }
                    x.WriteEndElement();
                }

                // Added users are written in full and each one sets anyChanged. Example: with Name
                // unchanged, removing one user still returns true because of the Removed group.
                List<User> added = u.User.GetAddedItems();
                if (added.Count > 0)
                {
                    x.WriteStartElement("Added");
                    foreach (User w in added)
                    {
                        anyChanged = true;
                        BusinessLogic.User.UserConverter.ToXml(w, x, null);
                    }
                    x.WriteEndElement();
                }

                x.WriteEndElement();


                x.WriteEndElement();
                return anyChanged;
            }

            /// <summary>
            /// A full network element needs ID and Name children, since Name is read through the
            /// indexer. Each child of User is passed to the user converter in document order.
            /// </summary>
            public static Network FromXml(XmlNode x)
            {
                if (x == null)
                {
                    return null;
                }

                if (x.Name.Equals("Network"))
                {
                    Network u = new Network();
    				u.ID = int.Parse(x["ID"].InnerText);
	   				u.m_Name = x["Name"].InnerText;
		   			u.m_Name_changed = false;
    				if (x["User"] != null)
	    			{
		    			List<User> extnd = new List<User>();
			    		foreach (XmlNode child in x["User"].ChildNodes)
			    		{
				    			extnd.Add(BusinessLogic.User.UserConverter.FromXml(child));
					    }
					    // The parsed users are wrapped in a new SList, which replaces the empty
					    // list from the constructor.
					    u.User = new SList<User>(extnd);
                    }
				    u.isReference = false;

                    return u;
                }
                else
                if (x.Name.Equals("NetworkReference"))
                {
                    return new Network { ID = int.Parse(x["ID"].InnerText), isReference = true };
                }

                throw new Exception("XML Error");
            }

            /// <summary>
            /// Loads into an existing network in place. When the reply has no User element, the
            /// network keeps its current user list instead of being emptied.
            /// </summary>
            public static Network FromXml(Network u, XmlNode x)
            {
                if (x == null)
                {
                    return null;
                }

                if (u == null)
                {
                    return FromXml(x);
                }

                if (x.Name.Equals("Network"))
                {
  				    u.ID = int.Parse(x["ID"].InnerText);
				    u.m_Name = x["Name"].InnerText;
			        u.m_Name_changed = false;
    				if (x["User"] != null)
	    			{
		    			List<User> extnd = new List<User>();
			    		foreach (XmlNode child in x["User"].ChildNodes)
			    		{
				    			extnd.Add(BusinessLogic.User.UserConverter.FromXml(child));
					    }
					    u.User = new SList<User>(extnd);
                    }
				    u.isReference = false;

                    return u;
                }
                else
                if (x.Name.Equals("NetworkReference"))
                {
                    // Only ID and the reference mark change; the name, its flag and the users stay
                    // as they were.
                    u.ID = int.Parse(x["ID"].InnerText);
                    u.isReference = true;
                    return u;
                }

                throw new Exception(x.InnerText);
            }
        }

        public class NetworkQuery
        {
            /// <summary>
            /// Each flag that is true adds an empty element of the same name to the request; all
            /// three default to false.
            /// </summary>
            public bool Network_User = false;
            public bool User_Company = false;
            public bool User_Networks = false;

            /// <summary>
            /// Example: with Network_User true, Execute(7) sends
            /// &lt;Get&gt;&lt;NetworkReference&gt;&lt;Network_User/&gt;&lt;ID&gt;7&lt;/ID&gt;&lt;/NetworkReference&gt;&lt;/Get&gt;,
            /// with the markers placed before the ID. Returns null when the reply root is empty.
            /// </summary>
            public Network Execute(int ID)
            {
                TextWriter tw = new StringWriter();

                XmlTextWriter xmlWriter = new XmlTextWriter(tw);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");

                xmlWriter.WriteStartElement("NetworkReference");

                WriteFollow(xmlWriter);

                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteValue(ID);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();


                xmlWriter.WriteEndElement();

                MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                XmlDocument row = new XmlDocument();
                row.LoadXml(response.ReturnStr);

                return NetworkConverter.FromXml(row.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Any marker elements become the only children of the Network element in the request;
            /// each child of the reply root becomes one network.
            /// </summary>
            public List<Network> Execute()
            {
                TextWriter tw = new StringWriter();

                XmlTextWriter xmlWriter = new XmlTextWriter(tw);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");

                xmlWriter.WriteStartElement("Network");

                WriteFollow(xmlWriter);


                xmlWriter.WriteEndElement();


                xmlWriter.WriteEndElement();

                MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                XmlDocument row = new XmlDocument();
                row.LoadXml(response.ReturnStr);

                List<Network> arr = new List<Network>();

                foreach (XmlNode node in row.DocumentElement.ChildNodes)
                {
                    arr.Add(NetworkConverter.FromXml(node));
                }

                return arr;

            }

            /// <summary>
            /// Writes the markers in a fixed order, Network_User, User_Company, then User_Networks,
            /// into whatever element is open at the time.
            /// </summary>
            public void WriteFollow(XmlTextWriter xmlWriter)

            {

                if (Network_User)
                {
                    xmlWriter.WriteStartElement("Network_User");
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
            }
        }

    }
}
