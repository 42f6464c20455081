using System;

namespace x9View
{
	/// <summary>
	/// A record of an X9 file. Its fields follow the layout that IsVersionSupported gives for the
	/// standards version; a record type without a class of its own (or a version without a
	/// layout) is a plain record: its type and the rest of its data.
	/// Logical positions (each class's fieldPositionLookup) map to physical fields through the
	/// layout's field locations; this[] and FieldIndex use physical indexes.
	/// </summary>
	public class BaseRecord : x9EnumerableObject
	{
		private static Field[] plainParameters = new Field[]{
			new Field("Record Type", 2, Field.Numeric),
			new Field("Record Data", 0, Field.AlphaNumericSpecial),
		};
		private static int[] plainValidation = new int[]{ Field.MANDATORY, Field.CONDITIONAL_NOT_USED };
		// a plain record has the record type alone at a logical position
		private static int[] plainLocations = new int[]{ 0 };

		/// <summary>
		/// The record types the standards define.
		/// </summary>
		private static int[] specRecordTypes = new int[]{ 1, 10, 20, 25, 26, 27, 28, 31, 32, 33, 34, 35, 40, 41, 50, 52, 54, 61, 68, 70, 75, 85, 90, 99 };

		private StandardsVersion standardsLevel;
		private int recordNumber;
		private int[] fieldLocations;
		private Field[] parameters;
		private int[] validation;
		private InvalidStrategy[] validators;
		private FieldData[] fields;
		private long baseOffset;
		private int actualRecordLength;
		private bool isDirty;
		private bool isGenerated;
		private ObjectState state = new ObjectState(eObjectState.Valid);

		public BaseRecord(StandardsVersion _version, int _recordNumber)
		{
			standardsLevel = _version;
			recordNumber = _recordNumber;
			ResetStandardsLevel();
		}

		/// <summary>
		/// Makes the record class for the type. A generated record (one the parse adds for a
		/// missing record) holds its type, zeros in counts and amounts and blanks elsewhere.
		/// </summary>
		public static BaseRecord GetRecord(string recordType, StandardsVersion version, bool generated)
		{
			int type;
			int.TryParse(recordType, out type);
			BaseRecord rec;
			switch (type)
			{
				case 1: rec = new Record01(version); break;
				case 10: rec = new Record10(version); break;
				case 20: rec = new Record20(version); break;
				case 25: rec = new Record25(version); break;
				case 50: rec = new Record50(version); break;
				case 52: rec = new Record52(version); break;
				case 61: rec = new Record61(version); break;
				case 70: rec = new Record70(version); break;
				case 75: rec = new Record75(version); break;
				case 90: rec = new Record90(version); break;
				case 99: rec = new Record99(version); break;
				default: rec = new BaseRecord(version, type); break;
			}

			if (generated)
			{
				rec.isGenerated = true;
				for (int i = 0; i < rec.fields.Length; i++)
				{
					Field f = rec.parameters[i];
					string s = (i == 0) ? type.ToString("00") : "";
					if (f.Length > s.Length)
						s = s.PadRight(f.Length, f.RightJustified ? '0' : ' ');
					rec.fields[i].text = s;
					rec.actualRecordLength += s.Length;
				}
			}
			return rec;
		}

		public int RecordNumber
		{
			get { return recordNumber; }
		}

		public int FieldCount
		{
			get { return fields.Length; }
		}

		public FieldData this[int index]
		{
			get { return fields[index]; }
		}

		/// <summary>
		/// File offset of the record's first byte after its length word.
		/// </summary>
		public long BaseOffset
		{
			get { return baseOffset; }
		}

		public int ActualRecordLength
		{
			get { return actualRecordLength; }
		}

		public bool IsDirty
		{
			get { return isDirty; }
			set { isDirty = value; }
		}

		public bool IsModified
		{
			get
			{
				if (isDirty)
					return true;
				foreach (FieldData fd in fields)
				{
					if (fd.IsModified)
						return true;
				}
				return false;
			}
		}

		public bool IsGenerated
		{
			get { return isGenerated; }
		}

		/// <summary>
		/// Whether the standards define this record type.
		/// </summary>
		public virtual bool IsPartOfSpec
		{
			get { return Array.IndexOf(specRecordTypes, recordNumber) >= 0; }
		}

		/// <summary>
		/// Setting only makes the state worse; Analyze starts it afresh.
		/// </summary>
		public eObjectState AnalyzeState
		{
			get { return state; }
			set { state.Set(value); }
		}

		public int FieldIndex(FieldData fd)
		{
			return Array.IndexOf(fields, fd);
		}

		protected StandardsVersion StandardsLevelToUse
		{
			get { return standardsLevel; }
		}

		/// <summary>
		/// Sets the fields from the record's bytes (without the length word), decoded as ASCII or
		/// EBCDIC. Binary fields are left in the file.
		/// </summary>
		public virtual void Load(byte[] recordBytes, bool ebcdic, long _baseOffset, x9File file)
		{
			baseOffset = _baseOffset;
			actualRecordLength = recordBytes.Length;
			int pos = 0;
			for (int i = 0; i < fields.Length; i++)
			{
				int len = parameters[i].Length;
				if (len == 0 && i > 0)
					int.TryParse(fields[i - 1].text, out len);
				int rest = Math.Max(0, recordBytes.Length - pos);
				if (len > rest || len < 0 || i == fields.Length - 1)
					len = rest;
				fields[i].file = file;
				fields[i].text = (parameters[i].Format == Field.Binary) ? "" : MyBinaryWriter.DecodeText(recordBytes, pos, len, ebcdic);
				pos += len;
			}
		}

		/// <summary>
		/// Starts the record's and its fields' states afresh and validates the record.
		/// </summary>
		public void Analyze(AnalyzeContext analyzeContext)
		{
			state.Reset();
			foreach (FieldData fd in fields)
				fd.ResetState();
			Validate(analyzeContext);
		}

		private int ToPhysical(int position)
		{
			if (fieldLocations == null)
				return position;
			return (position < fieldLocations.Length) ? fieldLocations[position] : -1;
		}

		/// <summary>
		/// The field at a logical position; null when the active layout does not have it.
		/// </summary>
		protected FieldData GetFieldData(int position)
		{
			int i = ToPhysical(position);
			return (i < 0) ? null : fields[i];
		}

		/// <summary>
		/// The text at a logical position; empty when the active layout does not have it.
		/// </summary>
		protected string GetValue(int position)
		{
			FieldData fd = GetFieldData(position);
			return (fd == null) ? "" : fd.Text;
		}

		protected void SetValidator(int position, InvalidStrategy validator)
		{
			int i = ToPhysical(position);
			if (i >= 0)
				validators[i] = validator;
		}

		protected void ReportFieldError(AnalyzeContext analyzeContext, int position, LogMessage message, eObjectState errorState)
		{
			int i = ToPhysical(position);
			if (i >= 0)
				ReportError(analyzeContext, i, message, errorState);
		}

		private void ReportError(AnalyzeContext analyzeContext, int i, LogMessage message, eObjectState errorState)
		{
			fields[i].AnalyzeState = errorState;
			state.Set(errorState);
			analyzeContext.LogObjectAnalyzeError(analyzeContext.CurrentObject, this, i, message, fields[i].Text, errorState == eObjectState.Warning);
		}

		/// <summary>
		/// The layout for a version: physical field for each logical position (null when they are
		/// the same), the fields, and each field's validation level. False when the record class
		/// has no layout for the version.
		/// </summary>
		protected virtual bool IsVersionSupported(StandardsVersion _version, out int[] fieldLocations, out Field[] parameters, out int[] validation)
		{
			fieldLocations = null;
			parameters = null;
			validation = null;
			return false;
		}

		/// <summary>
		/// Takes the version's layout and levels; reserved fields get the blank validator.
		/// </summary>
		protected virtual void ResetStandardsLevel()
		{
			if (!IsVersionSupported(standardsLevel, out fieldLocations, out parameters, out validation))
			{
				fieldLocations = plainLocations;
				parameters = plainParameters;
				validation = plainValidation;
			}
			if (fields == null)
			{
				fields = new FieldData[parameters.Length];
				for (int i = 0; i < fields.Length; i++)
					fields[i] = new FieldData(this, parameters[i]);
			}
			validators = new InvalidStrategy[parameters.Length];
			for (int i = 0; i < parameters.Length; i++)
			{
				if (parameters[i] is ReservedField)
					validators[i] = Validator.IsValid_Blank;
			}
		}

		/// <summary>
		/// Checks a field: skipped at CONDITIONAL_NOT_USED; a blank field is an error when
		/// MANDATORY and passes when OPTIONAL; then the format (unless the validator overrides
		/// it) and the validator.
		/// </summary>
		internal eObjectState CheckField(int i, out LogMessage message)
		{
			message = LogMessage.IncorrectDataType;
			int level = validation[i];
			string s = fields[i].Text;
			Field f = parameters[i];
			if (level == Field.CONDITIONAL_NOT_USED)
				return eObjectState.Valid;
			if (s.Trim().Length == 0)
			{
				if (f.Format == Field.Blank || level == Field.OPTIONAL)
					return eObjectState.Valid;
				return (level == (int)ValidationCriteria.WarnIfNotPresent) ? eObjectState.Warning : eObjectState.Error;
			}
			InvalidStrategy v = validators[i];
			eObjectState result = eObjectState.Valid;
			if (v == null || !v.OverrideType)
				result = f.Check(s);
			if (result != eObjectState.Error && v != null)
			{
				eObjectState e = v.Check(fields[i], s);
				if (e != eObjectState.Valid)
				{
					message = LogMessage.UnexpectedData;
					result = e;
				}
			}
			return result;
		}

		/// <summary>
		/// Checks every field and reports each failure.
		/// </summary>
		protected virtual void Validate(AnalyzeContext analyzeContext)
		{
			for (int i = 0; i < fields.Length; i++)
			{
				LogMessage message;
				eObjectState e = CheckField(i, out message);
				if (e != eObjectState.Valid)
					ReportError(analyzeContext, i, message, e);
			}
		}
	}
}
