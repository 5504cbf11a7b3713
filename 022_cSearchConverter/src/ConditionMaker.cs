using cSearchConverter.Common;
using static Common.Data.Database;

namespace cSearchConverter
{
	/// <summary>
	/// Base of the condition makers. Each one reads one field of a stored search of the old
	/// format (tables SrchFld* of the search database, rows of search srchId) and writes that
	/// field's condition into the search XML.
	/// </summary>
	public abstract class ConditionMaker
	{
		public string dbPath = "";
		public long srchId;
		/// <summary>
		/// The operator that joins this condition to the one before it ("and", "or", "not").
		/// </summary>
		public string op = "and";

		public abstract void CreateXML(ref Parse prs, long pos);

		/// <summary>
		/// Takes the operator from the column "op" of the field's row; an empty one stays "and".
		/// </summary>
		protected void SetOperator(ref RecordSet rs)
		{
			string val = rs.get_ValStr("op").Trim().ToLower();
			if (val.Length > 0)
			{
				op = val;
			}
		}
	}
}
