using System;

namespace x9View
{
	/// <summary>
	/// The text of one field of a record, with its modified flag and analyze state.
	/// </summary>
	public class FieldData
	{
		private BaseRecord parent;
		private Field field;
		private ObjectState state = new ObjectState(eObjectState.Valid);
		internal string text = "";
		internal x9File file;
		private bool isModified;

		internal FieldData(BaseRecord _parent, Field _field)
		{
			parent = _parent;
			field = _field;
		}

		/// <summary>
		/// Setting fits the text to the field's width: counts and amounts right-justified and
		/// zero-filled, other text left-justified and blank-filled. Variable fields keep it as is.
		/// </summary>
		public string Text
		{
			get { return text; }
			set
			{
				string s = (value == null) ? "" : value;
				int len = field.Length;
				if (len > 0)
				{
					if (s.Length > len)
						s = field.RightJustified ? s.Substring(s.Length - len) : s.Substring(0, len);
					else
						s = field.RightJustified ? s.PadLeft(len, '0') : s.PadRight(len);
				}
				if (s != text)
				{
					text = s;
					isModified = true;
				}
			}
		}

		/// <summary>
		/// The file the record was read from (null for a generated record).
		/// </summary>
		public x9File TheFile
		{
			get { return file; }
		}

		public BaseRecord Parent
		{
			get { return parent; }
		}

		public bool IsModified
		{
			get { return isModified; }
			set { isModified = value; }
		}

		/// <summary>
		/// Setting only makes the state worse; Analyze starts it afresh.
		/// </summary>
		public eObjectState AnalyzeState
		{
			get { return state; }
			set { state.Set(value); }
		}

		internal void ResetState()
		{
			state.Reset();
		}

		/// <summary>
		/// Checks this field alone against its record's layout, level and validator.
		/// </summary>
		public eObjectState Analyze()
		{
			LogMessage msg;
			state.Reset();
			state.Set(parent.CheckField(parent.FieldIndex(this), out msg));
			return state;
		}

		public static explicit operator string(FieldData fd)
		{
			return (fd == null) ? null : fd.Text;
		}
	}
}
