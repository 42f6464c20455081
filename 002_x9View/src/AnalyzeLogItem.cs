namespace x9View
{
	/// <summary>
	/// One message logged by the parse or the analysis, with the positions LogColumn shows.
	/// Positions are 1-based and 0 where they do not apply; FieldIndex is 0-based.
	/// </summary>
	public class AnalyzeLogItem
	{
		public int CashLetterIndex;
		public int BundleIndex;
		public int ItemIndex;
		/// <summary>Absolute item number in the file.</summary>
		public int CBI;
		/// <summary>Record position in the file.</summary>
		public int RecordIndex;
		/// <summary>Record type, e.g. 25.</summary>
		public int RecordNumber;
		public int FieldIndex;
		public string Message;
		/// <summary>The item's ECE institution item sequence number.</summary>
		public string ECE;
		public string szAmount;
	}
}
