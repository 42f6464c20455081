using System;
using System.Text.RegularExpressions;

namespace x9View
{
	/// <summary>
	/// One field of a record layout: its title, width and data format. A width of 0 means the
	/// field before it gives the width (variable data); the last field of a layout also takes
	/// whatever the record holds past it.
	/// </summary>
	public class Field
	{
		// formats
		public const int Numeric = 0;
		public const int NumericBlank = 1;
		public const int Alpha = 2;
		public const int AlphaNumeric = 3;
		public const int AlphaNumericSpecial = 4;
		public const int Blank = 5;
		public const int Binary = 6;

		// validation levels, the values of ValidationCriteria
		public const int MANDATORY = (int)ValidationCriteria.Required;
		public const int OPTIONAL = (int)ValidationCriteria.RequiredIfPresent;
		public const int CONDITIONAL_NOT_USED = (int)ValidationCriteria.None;

		private static Regex[] formatPatterns = new Regex[]{
			new Regex("^[0-9]*$", RegexOptions.Compiled),
			new Regex("^[0-9 ]*$", RegexOptions.Compiled),
			new Regex("^[A-Za-z ]*$", RegexOptions.Compiled),
			new Regex("^[A-Za-z0-9 ]*$", RegexOptions.Compiled),
			new Regex("^[^\\x00-\\x1F\\x7F-\\x9F]*$", RegexOptions.Compiled),
			new Regex("^ *$", RegexOptions.Compiled),
			new Regex("", RegexOptions.Compiled),
		};

		private string title;
		private int length;
		private int format;
		private bool rightJustified;
		private int length2;
		private int format2 = -1;

		public Field(string _title, int _length, int _format)
		{
			title = _title;
			length = _length;
			format = _format;
		}

		/// <summary>
		/// _rightJustified marks counts and amounts: right-justified and zero-filled.
		/// </summary>
		public Field(string _title, int _length, int _format, bool _rightJustified)
			: this(_title, _length, _format)
		{
			rightJustified = _rightJustified;
		}

		/// <summary>
		/// The second width and format are tolerated with a warning.
		/// </summary>
		public Field(string _title, int _length, int _format, int _length2, int _format2)
			: this(_title, _length, _format)
		{
			length2 = _length2;
			format2 = _format2;
		}

		public string Title
		{
			get { return title; }
		}

		internal int Length
		{
			get { return length; }
		}

		internal int Format
		{
			get { return format; }
		}

		internal bool RightJustified
		{
			get { return rightJustified; }
		}

		/// <summary>
		/// Valid when the text has the field's format, Warning when it has the second format.
		/// </summary>
		internal eObjectState Check(string s)
		{
			if (formatPatterns[format].IsMatch(s))
				return eObjectState.Valid;
			if (format2 >= 0 && s.Length <= length2 && formatPatterns[format2].IsMatch(s))
				return eObjectState.Warning;
			return eObjectState.Error;
		}
	}
}
