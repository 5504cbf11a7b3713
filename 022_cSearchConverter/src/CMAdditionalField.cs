/*
 * Turns the additional-field rows stored for the current search into an "addFld" bracket. Each row
 * with text becomes a sub-bracket that matches the text, by like or equal according to OptLke,
 * together with the row's field number. The sub-brackets are joined by "or".
 */
using System;
using cSearchConverter.Common;
using INavOptions;
using static Common.Data.Database;

namespace cSearchConverter
{	
	public class CMAdditionalField : ConditionMaker
	{		
		// new con
		public CMAdditionalField()
		{
		}
		
		public override void CreateXML(ref Parse prs, long pos)
		{
			xmlSearch.compareType operType;
			long valCnt;
			Connector dbCon = new Connector();
			long fldNo;
			string fldVal = "";
			valCnt = 0;
			fldNo = 0;
			
			// db connection
			if (dbCon.Connect(dbPath))
			{   // query cnd vars
				RecordSet recSet = dbCon.GetRecordSet("select * from SrchFld13 where idx = " + srchId);
				
				if (!(recSet == null))
				{
					// The first row is read only so SetOperator can take its settings; the loop
					// then relies on Reset to let ReadNext visit every row, the first included.
					recSet.ReadNext();
					SetOperator(ref recSet);
					prs.xmlSrch.AddBrk(pos, "addFld");
					recSet.Reset();
					while (recSet.ReadNext())
					{
						if (recSet.get_ValNum("OptLke") != 0L)
						{
							operType = xmlSearch.compareType.xsLike;
						}
						else
						{
							operType = xmlSearch.compareType.xsEqual;
						}
						fldVal = recSet.get_ValStr("txt");
						fldNo = recSet.get_ValNum("fldNo");
						if (fldVal.Length > 0)
						{
							valCnt = valCnt + 1;
							// Only rows with text are counted, so a row with empty text adds no
							// operator: with rows A, empty, B, a single "or" is written, between A
							// and B.
							if (valCnt > 1)
							{
								prs.xmlSrch.AddOp("or", 0L);
							}
							prs.xmlSrch.AddBrk(0L, "");
							// AppFldVal
							prs.xmlSrch.AddCol("AddFld", 0L, operType);
							prs.xmlSrch.AddVal(fldVal.Trim(), 0L, operType);
							prs.xmlSrch.CloseCol();
							prs.xmlSrch.AddOp("and", 0L);
							// AppFldNo
							prs.xmlSrch.AddCol("AddFldNo", 0L, operType);
							prs.xmlSrch.AddVal(fldNo.ToString(), 0L, xmlSearch.compareType.xsEqual);
							prs.xmlSrch.CloseCol();
							prs.xmlSrch.CloseBrk();
						}
					}
					prs.xmlSrch.CloseBrk();
					recSet.Close();
				}
				// disconnect from db
				dbCon.Close();
			}
		}
	}
}
