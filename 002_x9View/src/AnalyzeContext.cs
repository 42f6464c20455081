using System;
using System.Collections.Generic;

namespace x9View
{
	/// <summary>
	/// Collects the messages of an analysis as AnalyzeLogItems, each with the positions of the
	/// object and record it concerns.
	/// </summary>
	public class AnalyzeContext
	{
		private x9Obj m_currentObject = null;
		private List<AnalyzeLogItem> m_logItems = new List<AnalyzeLogItem>();

		public AnalyzeContext()
		{
		}

		/// <summary>
		/// The object whose records are being validated; their field errors are logged against it.
		/// </summary>
		public x9Obj CurrentObject
		{
			get { return m_currentObject; }
			set { m_currentObject = value; }
		}

		public List<AnalyzeLogItem> LogItems
		{
			get { return m_logItems; }
		}

		/// <summary>
		/// Logs a message about the object as a whole, placed at its header record.
		/// </summary>
		public void LogObjectAnalyzeError(x9Obj obj, LogMessage msg, bool isWarning)
		{
			LogObjectAnalyzeError(obj, (obj != null) ? obj.Header : null, 0, msg, "", isWarning);
		}

		/// <summary>
		/// Logs a message about a field of a record; text (field text, calculated value) follows the
		/// message name. fieldIndex is 0-based.
		/// </summary>
		public void LogObjectAnalyzeError(x9Obj obj, BaseRecord rec, int fieldIndex, LogMessage msg, string text, bool isWarning)
		{
			AnalyzeLogItem logItem = new AnalyzeLogItem();

			x9File file = null;
			for (x9Obj o = obj; o != null; o = o.Parent)
			{
				x9Item it = o as x9Item;
				if (it != null && logItem.ItemIndex == 0)
				{
					logItem.ItemIndex = it.Index;
					logItem.CBI = it.AbsoluteIndex;
					logItem.ECE = it.ID;
					logItem.szAmount = it.Amount;
				}
				else if (o is x9Bundle && logItem.BundleIndex == 0)
				{
					logItem.BundleIndex = o.Index;
				}
				else if (o is x9CashLetter)
				{
					logItem.CashLetterIndex = o.Index;
				}
				file = o as x9File;
			}

			if (rec != null)
			{
				logItem.RecordNumber = rec.RecordNumber;
				if (file != null)
				{
					logItem.RecordIndex = file.RecordPosition(rec);
				}
			}
			logItem.FieldIndex = fieldIndex;
			logItem.Message = (text == null || text.Length == 0) ? msg.ToString() : msg.ToString() + ": " + text;

			m_logItems.Add(logItem);
		}
	}
}
