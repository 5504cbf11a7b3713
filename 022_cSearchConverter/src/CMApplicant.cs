/*
 * Builds the applicant condition of a stored search as an "ass" bracket. The first SrchFld4 row
 * picks the mode, which is recorded in a "type" attribute on the bracket: either free text parsed
 * as a boolean search, or the applicant ids chosen in SrchFld4_1 together with their names. In
 * translator mode the chosen ids are replaced by the applicant ids that AssRelOrg marks as related
 * to them.
 */
using System;
using System.Linq;
using cSearchConverter.Common;
using INavOptions;
using IxsaLix;
using static Common.Data.Database;
using static Common.Data.XML;
using System.Xml;
using System.Text;

namespace cSearchConverter
{
	public class CMApplicant : ConditionMaker
	{
		// new con
		public CMApplicant()
		{
		}
		
		public override void CreateXML(ref Parse prs, long pos)
		{
			string lst;
			Connector dbCon = new Connector();

            lst = "";
			string lstName = "";
            if (dbCon.Connect(dbPath)) {
                RecordSet rs = dbCon.GetRecordSet("select * from SrchFld4 where idx = " + srchId);
                if (rs != null) {
                    rs.ReadNext();
                    SetOperator(ref rs);
                    prs.xmlSrch.AddBrk(pos, "ass");

                    // After AddBrk the cursor is the new bracket, so the type attribute lands on
                    // it; its value is assigned only in the branches below and stays unassigned
                    // when neither option flag is set.
                    XmlNode nd = prs.xmlSrch.actNde;
                    XmlAttribute atr = nd.OwnerDocument.CreateAttribute("type");
                    nd.Attributes.Append(atr);

                    lst = GetSrchDbAppList(ref lstName);

                    if (rs.get_ValBool("org"))
                    {
                        atr.Value = "3";
                        prs.CreateSrchXml(rs.get_ValStr("txt"), "ass", Parse.SearchType.srchBool);
                    }
                    else
                    {
                        if (rs.get_ValNum("OptOAss") != 0L)
                        { //only applicants
                            atr.Value = "1";
                        }
                        else if (rs.get_ValNum("OptTAss") != 0L)
                        { // translators
                            atr.Value = "2";
                            // termList keeps the chosen ids; lst is then replaced by the related
                            // applicant ids, so asslst below carries those while assnamelst still
                            // names the chosen entries.
                            XmlAttribute atrList = nd.OwnerDocument.CreateAttribute("termList");
                            atrList.Value = lst;
                            nd.Attributes.Append(atrList);
                            lst = GetAppList(lst);
                        }
                        // AddMoreAttribute writes onto the cursor node, which after AddCol is this
                        // new column, so both lists become attributes of the column.
                        prs.xmlSrch.AddCol("asslst", 0L, xmlSearch.compareType.xsIn);
                        prs.xmlSrch.AddMoreAttribute("asslst", lst);
                        prs.xmlSrch.AddMoreAttribute("assnamelst", lstName);
                        prs.xmlSrch.CloseCol();
                    }
                    prs.xmlSrch.CloseBrk();
                }
                
                dbCon.Close();
			}
		}
		// get list of applicants related to current focused organizations
		private string GetAppList(string idList)
		{
			Connector dbCon = new Connector();
			string res = "";
            if (dbCon.Connect(INavOptions.ExtendedInterface.Default.ApplicantPath))
            {
                // Keeps only the comma-separated parts that parse as a long, trimmed: "12, x,7"
                // becomes "12,7". When none remain, no query runs and the result is empty.
                string safeList = string.Join(",", idList.Split(',').Select(s => s.Trim()).Where(s => { long n; return long.TryParse(s, out n); }));
                if (safeList.Length > 0)
                {
                    RecordSet rs = dbCon.GetRecordSet("SELECT AuId from AssRelOrg where AssRelOrg.AtId in (" + safeList + ") and isRel = true");
                    if (rs != null)
                    {
                        while (rs.ReadNext())
                        {
                            // Each id gets a leading comma and the first comma is cut afterwards:
                            // rows 3 and 8 give ",3,8" and then "3,8".
                            res = res + "," + rs.get_ValStr("auid");
                        }
                        rs.Close();
                    }
                }
                dbCon.Close();
            }
            // remove first ","
            if (res.Length > 0)
            {
                res = res.Substring(1);
            }
			return res;
		}
        private String GetSrchDbAppList(ref String idNameList)
        {
            Connector srv = new Connector();
            StringBuilder tmpList = new StringBuilder();
            RecordSet rs;
            string resList;
            StringBuilder lNames = new StringBuilder();

            if (srv.Connect(dbPath)) {
                rs = srv.GetRecordSet("select * from SrchFld4_1 where idx = " + srchId);
                if (rs != null) {
                    while (rs.ReadNext()) {
                        tmpList.Append("," + rs.get_ValStr("assIdx"));
                        // Names are stored as "id#name##" entries. A "#" inside a converted name
                        // becomes "&$35;" so the separators stay unambiguous, e.g. id 5 named A#B
                        // gives "5#A&$35;B##".
                        lNames.Append(rs.get_ValStr("assIdx") + "#" + EntityConverter.Convert(rs.get_ValStr("asstxt")).Replace("#", "&$35;") + "##");
                    }
                }
                srv.Close();
            }

            resList = tmpList.ToString();
            idNameList = lNames.ToString();
            if (resList.Length > 0)
            {
                return resList.Substring(1);
            }
            else
            {
                return resList;
            }
        }
        #region connections
        /// <summary>
        /// Returns an open connection to the init database, or null when connecting fails; the
        /// caller must close it.
        /// </summary>
        private Connector ConnectToInit() {
            Connector dbCon;
			string errTxt = "";
			// connect to init
			dbCon = new Connector();
            if (dbCon.Connect(INavOptions.ExtendedInterface.Default.InitDbPath)) {
                return dbCon;
            } else {
                return null;
            }
		}

        public string InitPar(string par, bool noMsg = false) {
            Connector dbCon = null;
			RecordSet rec= null;
			dbCon = ConnectToInit();
			if (dbCon == null) {
                return "";
            } else {
                // A null parameter counts as empty, and single quotes are doubled so the name fits
                // inside the quoted SQL literal.
                rec = dbCon.GetRecordSet("select * from init where Par = '" + (par ?? "").Replace("'", "''") + "'");
                
                // Each path that got a connection closes it before returning. A failed connection,
                // a null record set and no matching row all give an empty string; otherwise the
                // value column of the first row is returned.
                if (rec == null) { dbCon.Close(); return ""; }
                if (rec.HasRows) {
                    rec.ReadNext();
                    string val = rec.get_ValStr("value");
                    rec.Close();
                    dbCon.Close();
                    return val;
                } else {
                    rec.Close();
                    dbCon.Close();
                    return "";
                }
            }
		}
        #endregion connections
    }
}
