using cSearchConverter.Common;
using static Common.Data.Database;
using Search = IxsaLix.Types.Search;

namespace cSearchConverter
{
	/// <summary>
	/// Converts a stored search of the old format (v1.0/v2.0: SrchIdx and the SrchFld* tables of
	/// the local search database) into a search object of the current format, with one field per
	/// condition that holds the condition's search XML and the operator before it.
	/// </summary>
	public class Itf
	{
		private string dbPath = "";

		public void Init(string searchDbPath)
		{
			dbPath = searchDbPath;
		}

		/// <summary>
		/// srchId is the idx of the search in SrchIdx; the object keeps the negated id under which
		/// the old searches are listed. Fields without a condition maker are not converted.
		/// </summary>
		public Search.Object ConvertSearch(long srchId)
		{
			string[] tables = { "SrchFld3", "SrchFld4", "SrchFld5", "SrchFld6", "SrchFld8", "SrchFld13" };
			ConditionMaker[] makers = { new CMInventor(), new CMApplicant(), new CMEval(), new CMCountry(), new CMComment(), new CMAdditionalField() };
			Search.Object sObj = new Search.Object();
			sObj.id = -srchId;
			sObj.version = Search.Format.Version30;
			sObj.type = Search.Location.localOLD;

			Connector dbCon = new Connector();
			if (dbCon.Connect(dbPath))
			{
				RecordSet rs = dbCon.GetRecordSet("select * from SrchIdx where idx = " + srchId);
				if (rs.ReadNext())
				{
					sObj.name = rs.get_ValStr("Name");
					sObj.crTme = rs.get_ValDate("crTme");
				}
				rs.Close();

				int pos = 0;
				for (int i = 0; i < tables.Length; i++)
				{
					rs = dbCon.GetRecordSet("select idx from " + tables[i] + " where idx = " + srchId);
					bool hasField = rs.HasRows;
					rs.Close();
					if (!hasField)
					{
						continue;
					}
					pos++;
					ConditionMaker cm = makers[i];
					cm.dbPath = dbPath;
					cm.srchId = srchId;
					Parse prs = new Parse();
					prs.CreateXmlEty("Cnd");
					cm.CreateXML(ref prs, pos);

					// The first field has no operator before it.
					Search.Field fld = new Search.Field();
					fld.pos = pos;
					fld.op = pos == 1 ? "" : cm.op;
					fld.xmlCond = prs.GetFirstFieldXml();
					sObj.fields.Add(fld.pos, fld);
				}
				dbCon.Close();
			}
			return sObj;
		}
	}
}
