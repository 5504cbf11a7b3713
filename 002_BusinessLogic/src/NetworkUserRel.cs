/*
 * Represents the link between one user and one network, identified by that pair rather than by an
 * ID, with an IsSuperAdmin setting tracked for changes. Both XML forms write the user and the
 * network as nested reference elements inside User and Network wrappers. The full form adds
 * IsSuperAdmin only when its setter has run. Reading hands each wrapper's content to the user and
 * network converters, and NetworkUserRelQuery asks for one link by its user and network, or for
 * every link.
 */
using System;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using VelneZa;
using VelneZa.MessageCompClient;

namespace BusinessLogic
{
    public class NetworkUserRel
    {
        protected bool m_IsSuperAdmin;
        protected bool m_IsSuperAdmin_changed; 
        /// <summary>
        /// Here the property has the same name as its type, so User.UserConverter below still
        /// resolves to the User type's nested converter.
        /// </summary>
        public User User { get; set; }

        /// <summary>
        /// This only assigns the property; setting User or Network never makes Changed true.
        /// </summary>
        public void SetUser(User value,bool changed = true)
        {
            this.User = value;
        }

        public Network Network { get; set; }

        public void SetNetwork(Network value,bool changed = true)
        {
            this.Network = value;
        }

        public bool isReference { get; set; }

        public bool IsSuperAdmin
        { 
            get 
            {
                return m_IsSuperAdmin;
            }
            // As with the other tracked fields, any assignment sets the flag, including one that
            // writes the same value.
            set 	
            { 
                this.m_IsSuperAdmin = value;
                m_IsSuperAdmin_changed = true;
            } 
        }
        public NetworkUserRel()
        {
        }

        /// <summary>
        /// Depends only on IsSuperAdmin, so replacing the user or the network is not reported.
        /// </summary>
        public virtual bool Changed 
        { 
            get 
            {
return m_IsSuperAdmin_changed;
            }
        }

        /// <summary>
        /// The reference copy shares the same User and Network objects rather than copies, so
        /// changes made through either object show in both.
        /// </summary>
        public virtual NetworkUserRel GetReference()
        {
            return new NetworkUserRel { User = this.User, Network = this.Network, isReference = true };
        }

        public static bool ListChanged(SList<NetworkUserRel> list)
        {
            if (list.Changed())
                return true;
            foreach (NetworkUserRel r in list.GetItems())
            {
                if (r.Changed)
                    return true;
            }
            return false;
        }

        public class NetworkUserRelConverter
        {
            /// <summary>
            /// Writes &lt;NetworkUserRelReference&gt;&lt;User&gt;(user
            /// reference)&lt;/User&gt;&lt;Network&gt;(network
            /// reference)&lt;/Network&gt;&lt;/NetworkUserRelReference&gt;; a null Network leaves an
            /// empty Network wrapper, because the network converter writes nothing for null.
            /// </summary>
            public static bool ToReferenceXml(NetworkUserRel u, XmlWriter x)
            {

                if (u == null)
                {
                    return true;
                }
                x.WriteStartElement("NetworkUserRelReference");
                x.WriteStartElement("User");
                        BusinessLogic.User.UserConverter.ToReferenceXml(u.User, x);
                x.WriteEndElement();

                x.WriteStartElement("Network");
                        BusinessLogic.Network.NetworkConverter.ToReferenceXml(u.Network, x);
                x.WriteEndElement();

                x.WriteEndElement();

                return true;
            }

            /// <summary>
            /// The pair is always written as references; only IsSuperAdmin is optional, and it is
            /// written as 1 or 0. Example: after IsSuperAdmin = true the element ends with
            /// &lt;IsSuperAdmin&gt;1&lt;/IsSuperAdmin&gt; and the result is true; otherwise it has
            /// just the two wrappers and returns false.
            /// </summary>
            public static bool ToXml(NetworkUserRel u, XmlWriter x, string omitAttribute = null)
            {
                if (u == null)
                {
                    return true;
                }

                if (u.isReference)
                    return ToReferenceXml(u,x);

                bool anyChanged = false;

                x.WriteStartElement("NetworkUserRel");
                x.WriteStartElement("User");
                BusinessLogic.User.UserConverter.ToReferenceXml(u.User, x);
                x.WriteEndElement();

                x.WriteStartElement("Network");
                BusinessLogic.Network.NetworkConverter.ToReferenceXml(u.Network, x);
                x.WriteEndElement();
                if (u.m_IsSuperAdmin_changed)
                {
                    anyChanged = true;
                    x.WriteStartElement("IsSuperAdmin");
                    x.WriteValue((u.IsSuperAdmin ? "1" : "0"));
                    x.WriteEndElement();
                }




                x.WriteEndElement();
                return anyChanged;
            }

            /// <summary>
            /// For a full node, the wrapper's first child is parsed, which is the inner reference
            /// element. The reference branch likewise parses the first child of the User and
            /// Network wrappers.
            /// </summary>
            public static NetworkUserRel FromXml(XmlNode x)
            {
                if (x == null)
                {
                    return null;
                }

                // A full element must carry IsSuperAdmin, whose text goes through
                // Helper.ParseBool. The flag is cleared, so a freshly read link reports no
                // changes.
                if (x.Name.Equals("NetworkUserRel"))
                {


                    return new NetworkUserRel
                    {
    					User = User.UserConverter.FromXml(x["User"].FirstChild),
						Network = Network.NetworkConverter.FromXml(x["Network"].FirstChild),
					    m_IsSuperAdmin = Helper.ParseBool(x["IsSuperAdmin"].InnerText),
					    m_IsSuperAdmin_changed = false,
					    isReference = false


                    };
                }
                else
                if (x.Name.Equals("NetworkUserRelReference"))
                {
                    return new NetworkUserRel { User = User.UserConverter.FromXml(x["User"].FirstChild), Network = Network.NetworkConverter.FromXml(x["Network"].FirstChild), isReference = true };
                }

                throw new Exception("XML Error");
            }

            /// <summary>
            /// Loads into an existing link. A null target falls back to the one-argument overload,
            /// and a null node returns null.
            /// </summary>
            public static NetworkUserRel FromXml(NetworkUserRel u, XmlNode x)
            {
                if (x == null)
                {
                    return null;
                }

                if (u == null)
                {
                    return FromXml(x);
                }

                if (x.Name.Equals("NetworkUserRel"))
                {
    				// The full branch updates the link's current User and Network objects in place
    				// through the two-argument converters, so other holders of those objects see
    				// the new values.
    				User.UserConverter.FromXml(u.User, x["User"].FirstChild);
					Network.NetworkConverter.FromXml(u.Network, x["Network"].FirstChild);
					u.m_IsSuperAdmin = Helper.ParseBool(x["IsSuperAdmin"].InnerText);
					u.m_IsSuperAdmin_changed = false;
					u.isReference = false;

                    return u;
                }
                else
                if (x.Name.Equals("NetworkUserRelReference"))
                {
                    // The reference branch instead replaces User and Network with newly parsed
                    // objects and leaves IsSuperAdmin and its flag untouched.
                    u.User = User.UserConverter.FromXml(x["User"].FirstChild);
                    u.Network = Network.NetworkConverter.FromXml(x["Network"].FirstChild);
                    u.isReference = true;
                    return u;
                }

                throw new Exception(x.InnerText);
            }
        }
        public class NetworkUserRelQuery
        {
            /// <summary>
            /// The parameters share their type names, so User.UserConverter here still names the
            /// type. The request is
            /// &lt;Get&gt;&lt;NetworkUserRelReference&gt;&lt;User&gt;…&lt;/User&gt;&lt;Network&gt;…&lt;/Network&gt;&lt;/NetworkUserRelReference&gt;&lt;/Get&gt;,
            /// and an empty reply root yields null.
            /// </summary>
            public NetworkUserRel Execute(User User , Network Network)
            {
                TextWriter tw = new StringWriter();

                XmlTextWriter xmlWriter = new XmlTextWriter(tw);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");

                xmlWriter.WriteStartElement("NetworkUserRelReference");

                WriteFollow(xmlWriter);

                xmlWriter.WriteStartElement("User");
                User.UserConverter.ToReferenceXml(User, xmlWriter);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Network");
                Network.NetworkConverter.ToReferenceXml(Network, xmlWriter);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();


                xmlWriter.WriteEndElement();

                MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                XmlDocument row = new XmlDocument();
                row.LoadXml(response.ReturnStr);

                return NetworkUserRelConverter.FromXml(row.DocumentElement.FirstChild);
            }

            /// <summary>
            /// Sends an empty NetworkUserRel element under Get and parses each child of the reply
            /// root, so the list comes back empty when the root has no children.
            /// </summary>
            public List<NetworkUserRel> Execute()
            {
                TextWriter tw = new StringWriter();

                XmlTextWriter xmlWriter = new XmlTextWriter(tw);

                xmlWriter.WriteStartDocument();
                xmlWriter.WriteStartElement("Get");

                xmlWriter.WriteStartElement("NetworkUserRel");

                WriteFollow(xmlWriter);


                xmlWriter.WriteEndElement();


                xmlWriter.WriteEndElement();

                MessageCompResponse response = SimpleInterface.GetMessageCompObject().ExecuteProcess(TypeCommandId.COMMAND_ID_GET_OBJECT, tw.ToString());
                XmlDocument row = new XmlDocument();
                row.LoadXml(response.ReturnStr);

                List<NetworkUserRel> arr = new List<NetworkUserRel>();

                foreach (XmlNode node in row.DocumentElement.ChildNodes)
                {
                    arr.Add(NetworkUserRelConverter.FromXml(node));
                }

                return arr;

            }
            public void WriteFollow(XmlTextWriter xmlWriter)
	        {

	        }
        }

    }
}
