/*
 * Builds the evaluation condition of a stored search inside an "ev" bracket. Flags in the first
 * SrchFld5 row add a not-relevant test and a list of evaluation statuses. Then, for each
 * evaluation id in SrchFld5_1, a sub-bracket tests that id together with its chosen values and its
 * comment from SrchFld5_2. CreateEvalList gathers these per-id entries before any of them are
 * written, and each helper opens its own connection.
 */
using System;
using System.Collections;
using Microsoft.VisualBasic;
using cSearchConverter.Common;
using static Common.Data.Database;
using static Common.Data.XML;

namespace cSearchConverter
{	
	public class CMEval : ConditionMaker
	{
		/// <summary>
		/// One evaluation entry: its id, the comma list of chosen values already shifted down by
		/// one, and its comment, which is empty when none is stored.
		/// </summary>
		private class TypeEval
		{
			public long id;
			public string val;
			public string cmt;
		}
		
		// new con
		public CMEval()
		{
		}
		
		public override void CreateXML(ref Parse prs, long pos)
		{
			string evStatList;
			Connector dbCon = new Connector();
			ArrayList evArr = null;
			
			// db connection
			
			if (dbCon.Connect(dbPath))
			{
				// create eval par list
				RecordSet rs = dbCon.GetRecordSet("select * from SrchFld5 where idx = " + srchId);
				
				if (!(rs == null))
				{
					rs.ReadNext();
					SetOperator(ref rs);
					evArr = CreateEvalList();
					evStatList = "";
					// es0 maps to status 0 and es2 to 16; with both set the list is ",0,16" and,
					// after the leading comma is cut, "0,16".
					if (rs.get_ValNum("es0") != 0L)
					{
						evStatList = evStatList + ",0";
					}
					if (rs.get_ValNum("es2") != 0L)
					{
						evStatList = evStatList + ",16";
					}
					if (evStatList.Length > 0)
					{
						evStatList = evStatList.Substring(1);
					}
					
					prs.xmlSrch.AddBrk(pos, "ev");
					
					if (rs.get_ValNum("es1") != 0L)
					{
						prs.xmlSrch.AddCol("notrel", 0L, xmlSearch.compareType.xsDefault);
						prs.xmlSrch.AddVal("1", 0L, xmlSearch.compareType.xsEqual);
						prs.xmlSrch.CloseCol();
					}
					
					if (evStatList.Length > 0)
					{
						// An "or" is needed only when the not-relevant column was written just
						// before, so that the two tests form one alternative.
						if (rs.get_ValNum("es1") != 0L)
						{
							prs.xmlSrch.AddOp("or", 0L);
						}
						
						prs.xmlSrch.AddCol("evstat", 0L, xmlSearch.compareType.xsDefault);
						// official status could be null
						if (evStatList.IndexOf("0") > -1)
						{
							prs.xmlSrch.AddVal(evStatList, 0L, xmlSearch.compareType.xsInIs);
						}
						else
						{
							prs.xmlSrch.AddVal(evStatList, 0L, xmlSearch.compareType.xsIs);
						}
						prs.xmlSrch.CloseCol();
					}
					
					// check to put 'and' between eval status and val-comment
					if (((rs.get_ValNum("es1") != 0L) | Strings.Len(evStatList) > 0) && evArr.Count > 0)
					{
						prs.xmlSrch.AddOp("and", 0L);
					}

                    if (evArr.Count > 0) {                    
                        prs.xmlSrch.AddBrk(0L, "");
                        foreach (TypeEval tEval in evArr) {

                            // Evaluations with neither values nor a comment are skipped, so the
                            // enclosing bracket can end up empty.
                            if (Strings.Len(tEval.val) > 0 | Strings.Len(tEval.cmt) > 0) {                                
                                // Two brackets open here: the inner one groups id, values and
                                // comment with "and", and the outer one lets an "or evid is null"
                                // alternative sit beside it.
                                prs.xmlSrch.AddBrk(0L, "");
                                prs.xmlSrch.AddBrk(0L, "");
                                // EvID
                                prs.xmlSrch.AddCol("evid", 0L, xmlSearch.compareType.xsMultiTab);
                                prs.xmlSrch.AddVal(tEval.id.ToString(), 0L, xmlSearch.compareType.xsEqual);
                                prs.xmlSrch.CloseCol();
                                if ((tEval.val.Length > 0)) {
                                    prs.xmlSrch.AddOp("and", 0L);
                                    prs.xmlSrch.AddCol("evval", 0L, xmlSearch.compareType.xsNoTab);
                                    prs.xmlSrch.AddVal(tEval.val, 0L, xmlSearch.compareType.xsIn);
                                    prs.xmlSrch.CloseCol();
                                }

                                if (tEval.cmt.Length > 0) {
                                    prs.xmlSrch.AddOp("and", 0L);
                                    prs.xmlSrch.AddCol("evcmt", 0L, xmlSearch.compareType.xsNoTab);
                                    prs.xmlSrch.AddVal(tEval.cmt, 0L, xmlSearch.compareType.xsLike);
                                    prs.xmlSrch.CloseCol();
                                }
                                prs.xmlSrch.CloseBrk();

                                // A value list containing a 0 character, e.g. "0,2" from stored
                                // values 1 and 3, also accepts rows whose evid is null.
                                if (tEval.val.IndexOf("0") > -1) {
                                    prs.xmlSrch.AddOp("or", 0L);
                                    // EvID
                                    prs.xmlSrch.AddCol("evid", 0L, xmlSearch.compareType.xsMultiTab);
                                    prs.xmlSrch.AddVal("null", 0L, xmlSearch.compareType.xsIs);
                                    prs.xmlSrch.CloseCol();
                                }
                                prs.xmlSrch.CloseBrk();
                            }
                        }
                        prs.xmlSrch.CloseBrk();
                    }
                    prs.xmlSrch.CloseBrk();
					
					rs.Close();
				}				
				// disconnect from db
				dbCon.Close();
			}
		}
		// create a list of evals from all records grouped by evId
		private ArrayList CreateEvalList()
		{
			ArrayList res = new ArrayList();
            Connector dbCon = new Connector();
			if (dbCon.Connect(dbPath))
			{// connected to db, ok
				// Grouping by evId gives one entry per evaluation even when several value rows
				// share it. Each entry then triggers two more queries on fresh connections while
				// this one is still open.
				RecordSet rs = dbCon.GetRecordSet("select evId from SrchFld5_1 where idx = " + srchId + " group by evId");
				if (rs != null)
				{
					while (rs.ReadNext())
					{
						TypeEval tE = new TypeEval();
                        tE.id = rs.get_ValNum("evid");
                        tE.val = GetEvVal(tE.id);
                        tE.cmt = GetEvCmt(tE.id);
                        res.Add(tE);
                    }
				}
				dbCon.Close();
			}
			return res;
		}
		
		private string GetEvVal(long evId)
		{
			Connector dbCon = new Connector();
            string res = "";
			if (dbCon.Connect(dbPath))
			{
				RecordSet rs = dbCon.GetRecordSet("select val from SrchFld5_1 where idx = " + srchId + " and evId = " + evId);
                if (rs != null) {
                    while (rs.ReadNext()) {
                        // Stored values are shifted down by one: rows with 1 and 3 give "0,2".
                        res = res + ("," + (rs.get_ValNum("val") - 1).ToString());
                    }
                }
                dbCon.Close();
            }
            if (res.Length > 0)
            {
                res = res.Substring(1);
            }
			return res;
		}
		
		private string GetEvCmt(long evId)
		{
			RecordSet rs;
			Connector srv = new Connector();
            string res = "";
			if (srv.Connect(dbPath))
			{
				rs = srv.GetRecordSet("select cmt from SrchFld5_2 where idx = " + srchId + " and evId = " + evId);
				if (rs != null)
				{					
					// Only the first comment row is used; with no rows, or no connection, the
					// comment is empty.
					if (rs.HasRows)
					{						
						rs.ReadNext();
                        res = rs.get_ValStr("cmt");
					}
					else
					{
                        res = "";
					}
				}
				srv.Close();
			}
			return res;
		}
	}
}
