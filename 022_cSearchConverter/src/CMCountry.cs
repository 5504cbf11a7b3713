using System;
using INavOptions;
using cSearchConverter.Common;
using static Common.Data.Database;

namespace cSearchConverter
{	
	// class used to add country code conditions
	public class CMCountry : ConditionMaker
	{		
		// new con
		public CMCountry()
		{
		}
		
		public override void CreateXML(ref Parse prs, long pos)
		{
			string[] ccArr = new string[0];
			string ccStr = "";
			
			// db connection			
			Connector dbCon = new Connector();
			
			// db connection
			
			if (dbCon.Connect(dbPath))
			{
				// query cnd vars
				RecordSet recSet = dbCon.GetRecordSet("select * from SrchFld6 where idx = " + srchId);
				
				if (!(recSet == null))
				{
					recSet.ReadNext();
					SetOperator(ref recSet);
					ccStr = recSet.get_ValStr("txt");
					ccArr = ccStr.Split(';');
					prs.xmlSrch.AddBrk(pos, "cc");
					// make list of ids
					prs.xmlSrch.AddCol("cc", 0L, xmlSearch.compareType.xsIn);
                    // The codes are looked up against the configured country list, and codes with
                    // no match are left out.
                    prs.xmlSrch.AddMoreAttribute("cclst", Convert.ToString(MakeIdListFromCCList(ccStr)));
                    prs.xmlSrch.CloseCol();
                    prs.xmlSrch.CloseBrk();
                    recSet.Close();
                }
                // disconnect from db
                dbCon.Close();
            }
		}
		// Make id list from passed string of country codes
		private object MakeIdListFromCCList(string inCCStr)
		{
            string[] arr;
            System.Collections.Generic.List<INavOptions.SIPConst.CountryCode> ccList;
            string outIdList = "";
            ccList = INavOptions.ExtendedInterface.Default.ConstXml.CountryCodeList;

            arr = inCCStr.Split(';');
            string tstr;
            foreach (var s in arr) {
                foreach (var item in ccList) {
                    // trying to find id for input string
                    tstr = s;
                    // The match is ordinal and exact, so case and surrounding spaces must agree
                    // with the stored code.
                    if (String.CompareOrdinal(tstr, item.Cc) == 0) {
                        // cc is matched, add id to list
                        outIdList = outIdList + ", " + item.CcId;
                    }
                }
            }
            if (outIdList.Length > 0) {
                // Only the leading comma is dropped, so the result keeps a space before the first
                // id, e.g. ", 3, 7" becomes " 3, 7".
                outIdList = outIdList.Substring(1);
            }

            return outIdList;
        }
	}
}
