/*
 * Describes one column of the log list (its GUID identity, display position, title, visibility,
 * width and sort settings) and turns an AnalyzeLogItem into the text that column shows. The static
 * GUIDs identify ten known columns. GetText switches on them, and their count bounds the display
 * and sort indices accepted when loading. Read fills a column from an AppRegistry through
 * protected setters that parse and range-check each value, and Write stores the fields under the
 * same key names. Small message-only exception types follow.
 */
using System;
using System.Windows.Forms;

namespace x9View
{
	public class LogColumn
	{
		public static Guid m_guidType = new Guid("ddf1b7a6-867f-48ae-993d-458b1bcd38c2");
		public static Guid m_guidCashLetter = new Guid("e820e5ce-d476-442d-b67a-d0a7064a3364");
		public static Guid m_guidBundle = new Guid("307ce1fb-7c88-4451-8056-7b2fbb1c5fdf");
		public static Guid m_guidItem = new Guid("9a55c2e3-8364-4c76-bfde-4cbd38744cd4");
		public static Guid m_guidRecIndex = new Guid("16cb08fa-592f-482d-8e39-3d918fd1132a");
		public static Guid m_guidRecType = new Guid("d7915ece-6157-4f1a-b81c-f47053e0bd0b");
		public static Guid m_guidDetails = new Guid("f73a58c9-d8a1-4889-b139-5436e2a6cd00");
		public static Guid m_guidField = new Guid("17dccdc0-b46e-4e88-94f1-9cb4a9766645");
		public static Guid m_guidECE = new Guid("e06e6fba-0c37-44ba-ae96-4c967379bc64");
		public static Guid m_guidAmount = new Guid("c632a534-00c3-481f-bdf0-f798d2504f03");

		/// <summary>
		/// Within this class the array is used only for its Length, 10, which caps DisplayIndex and
		/// SortIndex when a column is read back.
		/// </summary>
		private static Guid[] m_guids = 
		{
			m_guidType,
			m_guidCashLetter,
			m_guidBundle,
			m_guidItem,
			m_guidRecIndex,
			m_guidRecType,
			m_guidDetails,
			m_guidField,
			m_guidECE,
			m_guidAmount
		};

		public Guid m_guid;
		/// <summary>
		/// The setters accept -1 as well as 0 to 9, so -1 is a legal stored value for both this
		/// field and m_sortIndex.
		/// </summary>
		public int m_displayIndex;
		public string m_title;
		public bool m_visible;
		public int m_width;
		public int m_sortIndex;
		public SortOrder m_sortOrder;

		public LogColumn()
		{
		}

		public LogColumn(Guid guid, int displayIndex, string title, bool visible, int width, int sortIndex, SortOrder sortOrder)
		{
			m_guid = guid;
			m_displayIndex = displayIndex;
			m_title = title;
			m_visible = visible;
			m_width = width;
			m_sortIndex = sortIndex;
			m_sortOrder = sortOrder;
		}

		/// <summary>
		/// Index values are shown only when greater than zero, so 0 or a negative index gives an
		/// empty cell. The Type column and any unknown GUID also give empty text.
		/// </summary>
		public static string GetText(AnalyzeLogItem logItem, Guid guid, bool useAbsolute)
		{
			string s = "";

			if (guid == m_guidType)
			{
			}
			else if (guid == m_guidCashLetter)
			{
				if (logItem.CashLetterIndex > 0)
					s = logItem.CashLetterIndex.ToString();
			}
			else if (guid == m_guidBundle)
			{
				if (logItem.BundleIndex > 0)
					s = logItem.BundleIndex.ToString();
			}
			else if (guid == m_guidItem)
			{
				s = "";
				// With ItemIndex 5 and useAbsolute true, the text is "5  (" followed by CBI and
				// ")". Without useAbsolute it is just "5".
				if (logItem.ItemIndex > 0)
				{
					s = logItem.ItemIndex.ToString();

					if (useAbsolute)
					{
						s += "  (" + logItem.CBI + ")";
					}
				}
			}
			else if (guid == m_guidRecIndex)
			{
				if (logItem.RecordIndex > 0)
					s =  logItem.RecordIndex.ToString();
			}
			else if (guid == m_guidRecType)
			{
				if (logItem.RecordNumber > 0)
					s = logItem.RecordNumber.ToString();
			}
			else if (guid == m_guidDetails)
			{
				s =  logItem.Message;
			}
			else if (guid == m_guidField)
			{
				// The stored index is shown one higher, so FieldIndex 2 displays as "3", while 0
				// shows nothing.
				if (logItem.FieldIndex > 0)
					s = (logItem.FieldIndex + 1).ToString();
			}
			else if (guid == m_guidECE)
			{
				s = logItem.ECE;
			}
			else if (guid == m_guidAmount)
			{
				s = logItem.szAmount;
			}
			else
			{
				s = "";
			}

			return (s);
		}
		 
		/// <summary>
		/// Read assigns through these setters. A malformed string (GUID, bool or SortOrder name) or
		/// an index outside -1 to 9 throws, and Read turns that into a false result.
		/// </summary>
		protected string Guid { set { m_guid = new Guid(value); } }
		protected int DisplayIndex { set { if ((value < -1) || (value >= LogColumn.m_guids.Length)) throw new ArgumentOutOfRangeException(); m_displayIndex = value; } }
		protected string Title { set { m_title = value; } }
		protected string Visible { set { m_visible = bool.Parse(value); } }
		protected int Width { set { m_width = value; } }
		protected int SortIndex { set { if ((value < -1) || (value >= LogColumn.m_guids.Length)) throw new ArgumentOutOfRangeException(); m_sortIndex = value; } }
		protected string Order { set { m_sortOrder = (SortOrder)(Enum.Parse(typeof(SortOrder),value)); } }
		
		/// <summary>
		/// Values are loaded in a fixed order and the first failure stops the rest. Fields assigned
		/// before it keep their new values, so a false result can leave the column partly updated.
		/// </summary>
		public bool Read(AppRegistry appReg)
		{
			bool bResult = false;
			try
			{
					Guid = (string)appReg.GetValue("Guid");
					DisplayIndex = (int)appReg.GetValue("DisplayIndex");
					Title = (string)appReg.GetValue("Title");
					Visible = (string)appReg.GetValue("Visible");
					Width = (int)appReg.GetValue("Width");
					SortIndex = (int)appReg.GetValue("SortIndex");
					Order = (string)appReg.GetValue("SortOrder");

					bResult = true;
			}
			catch (Exception)
			{
			}

			return (bResult);
		}
		
		/// <summary>
		/// Uses the seven key names Read looks up. Any exception is swallowed, so a failure
		/// part-way skips the remaining keys without telling the caller.
		/// </summary>
		public void Write(AppRegistry appReg)
		{
			try
			{
				appReg.SetValue("Guid", m_guid);
				appReg.SetValue("DisplayIndex", m_displayIndex);
				appReg.SetValue("Title", m_title);
				appReg.SetValue("Visible", m_visible);
				appReg.SetValue("Width", m_width);
				appReg.SetValue("SortIndex", m_sortIndex);
				appReg.SetValue("SortOrder",m_sortOrder);
			}
			catch (Exception)
			{
			}
		}
	}

	/// <summary>
	/// Each of these exception types only passes its message to System.Exception, letting callers
	/// catch each case by type.
	/// </summary>
	public class CancelException : System.Exception
	{
		public CancelException(string message)
			:
			base(message)
		{ }
	}

	public class InvalidVersionException : System.Exception
	{
		public InvalidVersionException(string message)
			:
			base(message)
		{ }
	}

	public class InvalidLicenseException : System.Exception
	{
		public InvalidLicenseException(string message)
			:
			base(message)
		{ }
	}

	public class NoRuleSetException : System.Exception
	{
		public NoRuleSetException(string message)
			:
			base(message)
		{ }
	}

}
