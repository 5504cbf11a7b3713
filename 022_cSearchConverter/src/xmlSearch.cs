/*
 * Builds and walks a condition tree held in an XmlDocument under a "search" element. A cursor,
 * actNde, marks where new nodes go: AddBrk, AddCol and AddFct append a node and move into it,
 * their Close methods move back to the parent, and AddOp, AddComp, AddVal and AddSelect only
 * append. Every opened node must be closed in order, or later nodes nest in the wrong place. The
 * Move methods, SetTable and the Get methods read the tree back through the same cursor.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Xml;

namespace cSearchConverter
{
	public class xmlSearch
	{
		public enum compareType:int
		{
			xsDefault,
			xsEqual,
			xsLowerThan,
			xsGreaterThan,
			xsLowerEqual,
			xsGreaterEqual,
			xsBetween,
			xsLike,
            xsIn,
            xsMultiTab,
            xsNoTab,
            xsAsIsFtSrch,
            xsIs,
            xsInIs
		}
		
		public XmlDocument xDoc;
		public bool EOF;
		/// <summary>
		/// Running counter shared by all nodes of this instance; the first node written gets idx 1.
		/// </summary>
		private int idx;
		private XmlNode mainNde;
		private XmlNode rootNde;
		public XmlNode actNde;
		/// <summary>
		/// The most recently created node; AddVal checks it to decide whether to merge values, and
		/// the Close methods reset it to the new cursor.
		/// </summary>
		private XmlNode lastNde;
		
		public xmlSearch()
		{
            xDoc = new XmlDocument();
            mainNde = xDoc.CreateNode(XmlNodeType.Element, "search", "");
            xDoc.AppendChild(mainNde);
		}
		
		public void CreateRootEntry(string etyName)
		{
			rootNde = xDoc.CreateNode(XmlNodeType.Element, etyName, "");
			mainNde.AppendChild(rootNde);
			// Until this method, SetSource or Clear runs, actNde is null and the Add methods fail;
			// the new entry becomes the cursor, so building starts inside it.
			actNde = rootNde;
			lastNde = actNde;
		}
		
		public void AddCol(string colName, long pos, compareType cmp = compareType.xsDefault)
		{
			lastNde = xDoc.CreateNode(XmlNodeType.Element, "col", "");
			AddAttribute(lastNde, colName, pos, cmp);
			actNde.AppendChild(lastNde);
			actNde = lastNde;
		}
		
		public void AddMoreAttribute(string attrName, string attrVal)
		{
			// Names are lowercased, and SetNamedItem replaces any attribute of the same name, so a
			// second call with "AssLst" overwrites "asslst".
			attrName = Strings.LCase(attrName);
			XmlAttribute a = (XmlAttribute) xDoc.CreateNode(XmlNodeType.Attribute, attrName, "");
			a.InnerText = attrVal;
			actNde.Attributes.SetNamedItem(a);
		}
		
		public XmlNode CloseCol()
		{
			actNde = actNde.ParentNode;
			lastNde = actNde;
            return actNde;
		}
		
		public void AddBrk(long pos, string val = "")
		{
			lastNde = xDoc.CreateNode(XmlNodeType.Element, "brk", "");
			AddAttribute(lastNde, val, pos, xmlSearch.compareType.xsDefault);
			actNde.AppendChild(lastNde);
			actNde = lastNde;
		}
		
		public XmlNode CloseBrk()
		{
			actNde = actNde.ParentNode;
			lastNde = actNde;
			return actNde;
		}
		
		public XmlNode AddSelect(string attName)
		{
			lastNde = xDoc.CreateNode(XmlNodeType.Element, "col", "");
			AddAttribute(lastNde, attName, 0L, compareType.xsDefault);
			actNde.AppendChild(lastNde);
			// Unlike AddCol, the cursor stays where it is, so no CloseCol is needed afterwards.
			return lastNde;
		}
		
		public XmlNode AddOrder(string attName)
		{
			return AddSelect(attName);
		}
		
		public void AddVal(string val, long pos, compareType cmp = compareType.xsDefault)
		{
			// Consecutive values merge: AddVal("a") then AddVal("b") leaves one val node whose val
			// is "a b", and the second call's pos and cmp are dropped. After AddCol or AddOp the
			// last node is not a val, so a new node starts.
			if (IsVal(lastNde))
			{
				ConcatVal(val);
			}
			else
			{
				lastNde = xDoc.CreateNode(XmlNodeType.Element, "val", "");
				AddAttribute(lastNde, val, pos, cmp);
				actNde.AppendChild(lastNde);
			}
		}
		
		private void ConcatVal(string val)
		{
			string tmpVal = lastNde.Attributes.GetNamedItem("val").InnerText + " " + val;
			lastNde.Attributes.GetNamedItem("val").InnerText = tmpVal;
		}
		
		public void AddOp(string opName, long pos)
		{
			lastNde = xDoc.CreateNode(XmlNodeType.Element, "op", "");
			AddAttribute(lastNde, opName, pos, compareType.xsDefault);
			actNde.AppendChild(lastNde);
		}
		
		public void AddComp(string compName, long pos)
		{
			lastNde = xDoc.CreateNode(XmlNodeType.Element, "comp", "");
			AddAttribute(lastNde, compName, pos, compareType.xsDefault);
			actNde.AppendChild(lastNde);
		}
		
		public void AddFct(string fctName, long pos)
		{
			lastNde = xDoc.CreateNode(XmlNodeType.Element, "fct", "");
			AddAttribute(lastNde, fctName, pos, compareType.xsDefault);
			actNde.AppendChild(lastNde);
			actNde = lastNde;
		}
		
		public XmlNode CloseFct()
		{
			actNde = actNde.ParentNode;
			lastNde = actNde;
			return actNde;
		}
		
		private void AddAttribute(XmlNode nde, string val, long pos, compareType cmp = compareType.xsDefault)
		{
			// Every node gets four attributes: val, idx from the counter, pos, and cmp as the
			// enum's integer, e.g. xsLike is written as "7".
			idx++;
            XmlAttribute a = (XmlAttribute) xDoc.CreateNode(XmlNodeType.Attribute, "val", "");
			a.Value = val;
            nde.Attributes.SetNamedItem(a);

            a = (XmlAttribute) xDoc.CreateNode(XmlNodeType.Attribute, "idx", "");
			a.Value = Conversions.ToString(idx);
            nde.Attributes.SetNamedItem(a);

            a = (XmlAttribute)xDoc.CreateNode(XmlNodeType.Attribute, "pos", "");
			a.Value = Conversions.ToString(pos);
            nde.Attributes.SetNamedItem(a);

            a = (XmlAttribute) xDoc.CreateNode(XmlNodeType.Attribute, "cmp", "");
			a.Value = Conversions.ToString((int) cmp);
            nde.Attributes.SetNamedItem(a);

        }
		
		public void MoveFirst()
		{
			actNde = rootNde.FirstChild;
			// EOF becomes true once the cursor moves past the last sibling, e.g. MoveNext on the
			// last child.
			ChkEof();
		}
		
		public void MoveNext()
		{
			actNde = actNde.NextSibling;
			ChkEof();
		}
		
		public void MoveChild()
		{
			actNde = actNde.FirstChild;
		}
		
		public void MoveParent()
		{
			actNde = actNde.ParentNode;
		}
		
		public string GetTyp()
		{
			return actNde.Name;
		}
		
		public string GetPos()
		{			
			return actNde.Attributes.GetNamedItem("pos").InnerText;
		}
		
		public string GetVal()
		{
			return actNde.Attributes.GetNamedItem("val").InnerText;
		}
		
		public compareType GetCmp()
		{
			return (compareType) (Conversions.ToInteger(actNde.Attributes.GetNamedItem("cmp").InnerText));
		}
		
		public string GetId()
		{
			return actNde.Attributes.GetNamedItem("id").InnerText;
		}
		
		public bool IsVal(XmlNode nde)
		{
            
			if (Operators.CompareString(nde.Name, "val", false) == 0)
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		
		public bool IsOp()
		{
			if (Operators.CompareString(actNde.Name, "or", false) == 0 | Operators.CompareString(actNde.Name, "and", false) == 0 | Operators.CompareString(actNde.Name, "not", false) == 0 | Operators.CompareString(actNde.Name, ",", false) == 0)
			{
				return true;
			}
			else
			{
				return false;
			}
		}
		
		public string GetSource()
		{			
			return xDoc.InnerXml;
		}

        public string GetFirstFieldXml()
		{
			// Returns the inner XML of the first child of the document element, e.g. the content
			// of the entry made by CreateRootEntry.
			return xDoc.FirstChild.FirstChild.InnerXml;
		}
		
		public void SetSource(string xmlSrc)
		{
			xDoc.LoadXml(xmlSrc);
			rootNde = xDoc.FirstChild;
			actNde = rootNde;
		}
		
		public void SaveToFile(string fName)
		{
			xDoc.Save(fName);
		}
		
		public void Clear()
		{
			// Replaces the whole document content with an empty "cnd" element that becomes both
			// root and cursor.
			xDoc.RemoveChild(xDoc.DocumentElement);
			rootNde = xDoc.CreateNode(XmlNodeType.Element, "cnd", "");
			xDoc.AppendChild(rootNde);
			actNde = rootNde;
			lastNde = actNde;
		}
		
		private void ChkEof()
		{
            if ((actNde == null))
			{
				EOF = true;
			}
			else
			{
				EOF = false;
			}
		}
		
		public XmlNode SetTable(string tblName)
		{
			actNde = rootNde.FirstChild;
            while (actNde != null)
			{
				// Table names match case-insensitively. On a match the cursor moves to that
				// table's first child, and EOF shows whether it has any; with no match the cursor
				// ends null and null is returned.
				if (Operators.CompareString(Strings.LCase(actNde.Name), Strings.LCase(tblName), false) == 0)
				{
					actNde = actNde.FirstChild;
					lastNde = actNde;
					ChkEof();
                    return actNde;
				}
				actNde = actNde.NextSibling;
			}
            return null;
		}
	}
}
