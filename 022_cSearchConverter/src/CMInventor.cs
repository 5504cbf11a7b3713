/*
 * Writes the inventor condition of a stored search as an "inv" bracket with one column. The
 * column's attributes hold the comma list of chosen inventor ids and an "id#name##" list of their
 * names, both read from SrchFld3_1 joined to SrchFld3.
 */
using System;
using cSearchConverter.Common;
using static Common.Data.Database;
using System.Text;
using static Common.Data.XML;

namespace cSearchConverter
{	
	public class CMInventor : ConditionMaker
	{
		// new con
        public CMInventor()
		{
		}
		
		public override void CreateXML(ref Parse prs, long pos)
		{           
			Connector dbCon = new Connector();
            StringBuilder tmpList = new StringBuilder();
            StringBuilder lNames;
            lNames = new StringBuilder();
			
			// db connection
			
			if (dbCon.Connect(dbPath))
			{
				// query cnd vars
				RecordSet rs = dbCon.GetRecordSet("select * from SrchFld3_1 s1, SrchFld3 s2 where s1.idx = s2.idx and s1.idx = " + srchId);
				
				if (!(rs == null))
				{
					// The first joined row feeds SetOperator; Reset lets the loop collect ids from
					// every row, the first included.
					rs.ReadNext();
					SetOperator(ref rs);
					rs.Reset();
					while (rs.ReadNext())
					{						
                        tmpList.Append("," + rs.get_ValStr("invidx"));
                        // A "#" inside a converted name is replaced by "&$35;" so it cannot be
                        // mistaken for the "#" and "##" separators.
                        lNames.Append(rs.get_ValStr("invidx") + "#" + EntityConverter.Convert(rs.get_ValStr("invtxt")).Replace("#", "&$35;") + "##");
					}
                    
                    string res;
                    string resNames;
                    res = tmpList.ToString();
                    resNames = lNames.ToString();
                    // Cuts the leading comma, so ",4,9" becomes "4,9"; with no rows both lists
                    // stay empty and are still written.
                    if (res.Length > 0) {
                        res = res.Substring(1);
                    }

                    prs.xmlSrch.AddBrk(pos, "inv");
                    // InvID
                    prs.xmlSrch.AddCol("invlst", 0L, xmlSearch.compareType.xsIn);
                    prs.xmlSrch.AddMoreAttribute("invlst", res);
                    prs.xmlSrch.AddMoreAttribute("invnamelst", resNames);
                    prs.xmlSrch.CloseCol();
                    prs.xmlSrch.CloseBrk();
                    rs.Close();
                }
                // disconnect from db
                dbCon.Close();
            }
        }
    }
}
