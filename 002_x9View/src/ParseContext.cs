using System;

namespace x9View
{
	/// <summary>
	/// State of a parse: hands out the positions of cash letters, bundles, boxes and items, counts
	/// the records, reports progress and logs parse errors as AnalyzeLogItems.
	/// </summary>
	public class ParseContext : AnalyzeContext
	{
		private int m_cashLetterIndex = 0;
		private int m_bundleIndex = 0;
		private int m_boxIndex = 0;
		private int m_itemIndex = 0;
		private int m_absoluteItemIndex = 0;
		private int m_totalRecords = 0;
		private int m_recordsProcessed = 0;

		private ProgressCallback m_callback = null;
		private bool m_cancelled = false;
		private object m_userContext = null;

		public ParseContext()
		{
		}

		/// <summary>
		/// The callback is called each time an object has parsed; it may cancel the parse.
		/// </summary>
		public ParseContext(ProgressCallback callback, object userContext)
		{
			m_callback = callback;
			m_userContext = userContext;
		}

		/// <summary>
		/// Each read gives the next cash letter's 1-based position and restarts the bundle, box and
		/// item counts.
		/// </summary>
		public int CashLetterIndex
		{
			get
			{
				m_bundleIndex = 0;
				m_boxIndex = 0;
				m_itemIndex = 0;
				return ++m_cashLetterIndex;
			}
		}

		/// <summary>
		/// Each read gives the next bundle's position in its cash letter and restarts the item count.
		/// </summary>
		public int BundleIndex
		{
			get
			{
				m_itemIndex = 0;
				return ++m_bundleIndex;
			}
		}

		public int BoxIndex
		{
			get { return ++m_boxIndex; }
		}

		/// <summary>
		/// Each read gives the next item's position in its bundle and advances AbsoluteItemIndex.
		/// </summary>
		public int ItemIndex
		{
			get
			{
				m_absoluteItemIndex++;
				return ++m_itemIndex;
			}
		}

		/// <summary>
		/// The position in the file of the item last given an ItemIndex.
		/// </summary>
		public int AbsoluteItemIndex
		{
			get { return m_absoluteItemIndex; }
		}

		/// <summary>
		/// Records in the file, generated ones included.
		/// </summary>
		public int TotalRecords
		{
			get { return m_totalRecords; }
			set { m_totalRecords = value; }
		}

		/// <summary>
		/// Reports progress; throws CancelException when the callback cancels, and again at every
		/// later report, so that a cancel caught on the way still ends the parse.
		/// </summary>
		public int RecordsProcessed
		{
			get { return m_recordsProcessed; }
			set
			{
				m_recordsProcessed = value;
				if (m_callback != null && !m_cancelled)
				{
					int percent = (m_totalRecords > 0) ? (int)Math.Min(100, (long)value * 100 / m_totalRecords) : 100;
					m_callback(percent, value, m_userContext, out m_cancelled);
				}
				if (m_cancelled)
				{
					throw new CancelException("Parsing cancelled");
				}
			}
		}

		public void LogParseError(x9Obj obj, BaseRecord rec, int fieldIndex, LogMessage msg, bool isWarning)
		{
			LogObjectAnalyzeError(obj, rec, fieldIndex, msg, "", isWarning);
		}
	}
}
