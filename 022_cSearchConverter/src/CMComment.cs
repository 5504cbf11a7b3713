/*
 * Writes the comment condition of a stored search as a "cmt" bracket. CreateSrchXml builds its
 * content from the saved text using easy search and like comparison, against "cmt" when OptLcl is
 * set and against "netCmt" otherwise.
 */
using cSearchConverter.Common;
using static Common.Data.Database;

namespace cSearchConverter
{	
	public class CMComment : ConditionMaker
	{
		// new con
		public CMComment()
		{
		}
		
		public override void CreateXML(ref Parse prs, long pos)
		{
			Connector dbCon = new Connector();
			RecordSet rs;
			string fName = "";
			
			// db connection
			
			if (dbCon.Connect(dbPath))
			{
				// query cnd vars
				rs = dbCon.GetRecordSet("select * from SrchFld8 where idx = " + srchId);
				
				if (!(rs == null))
				{
					rs.ReadNext();
					SetOperator(ref rs);
					prs.xmlSrch.AddBrk(pos, "cmt");
					if (rs.get_ValNum("OptLcl") != 0L)
					{
						fName = "cmt";
					}
					else
					{
						fName = "netCmt";
					}
					prs.CreateSrchXml(rs.get_ValStr("txt"), fName, Parse.SearchType.srchEasy, xmlSearch.compareType.xsLike);
					prs.xmlSrch.CloseBrk();
					
					rs.Close();
				}
				
				// disconnect from db
				dbCon.Close();
			}
		}
	}
}
