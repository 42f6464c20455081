/*
 * Describes the type 10 cash letter header: a 16-field layout used for every standards version,
 * read-only accessors returning field text by logical position, and date and time validators added
 * to the format checks. As with Record01, BaseRecord's constructor calls ResetStandardsLevel,
 * which takes the layout from IsVersionSupported before the validators are placed.
 */
using System;

namespace x9View
{
	/// <summary>
	/// Type 10 cash letter header (the X9.100-187 form, with the Returns Indicator). One layout
	/// serves every standard.
	/// </summary>
	public class Record10 : BaseRecord
	{
		/// <summary>
		/// The widths total 80 (2+2+9+9+8+8+4+1+1+8+14+10+1+1+1+1). Load gives Reserved whatever
		/// the record holds beyond its first 79 bytes, and fields past a short record's end get cut
		/// or empty text.
		/// </summary>
		private static Field[] fieldParameters = new Field[]{
			new Field("Record Type", 2, Field.Numeric),
			new Field("Collection Type Indicator", 2, Field.Numeric),
			new Field("Destination Routing Number", 9, Field.Numeric),
			new Field("ECE Institution Routing Number", 9, Field.Numeric),
			new Field("Cash Letter Business Date", 8, Field.Numeric),
			new Field("Cash Letter Creation Date", 8, Field.Numeric),
			new Field("Cash Letter Creation Time", 4, Field.Numeric),
			new Field("Cash Letter Record Type Indicator", 1, Field.Alpha),
			new Field("Cash Letter Documentation Type Indicator", 1, Field.AlphaNumeric),
			new Field("Cash Letter ID", 8, Field.AlphaNumeric),
			new Field("Originator Contact Name", 14, Field.AlphaNumericSpecial),
			new Field("Originator Contact Phone Number", 10, Field.Numeric),
			new Field("Fed Work Type", 1, Field.AlphaNumeric),
			new Field("Returns Indicator", 1, Field.Alpha),
			new Field("User Field", 1, Field.AlphaNumericSpecial),
			new ReservedField("Reserved", 1, Field.Blank),
		};
		/// <summary>
		/// These are the levels by physical index: 1 for Documentation Type Indicator (index 8) and
		/// for indexes 10 to 15, and 2 elsewhere. There must be one entry per field, or CheckField
		/// reads past the end.
		/// </summary>
		private static int[] isValidated = new int[]{ 2, 2, 2, 2, 2, 2, 2, 2, 1, 2, 1, 1, 1, 1, 1, 1 };

		/// <summary>
		/// DocumentationType is the logical name of the Cash Letter Documentation Type Indicator
		/// field. The order must stay that of fieldParameters, because no location map is used.
		/// </summary>
		public enum fieldPositionLookup
		{
			RecordType,
			CollectionTypeIndicator,
			DestinationRoutingNumber,
			ECEInstitutionRoutingNumber,
			CashLetterBusinessDate,
			CashLetterCreationDate,
			CashLetterCreationTime,
			CashLetterRecordTypeIndicator,
			DocumentationType,
			CashLetterID,
			OriginatorContactName,
			OriginatorContactPhoneNumber,
			FedWorkType,
			ReturnsIndicator,
			UserField,
			Reserved
		}

		#region fields
		/// <summary>
		/// Each accessor returns the text as loaded, padding included. GetValue gives an empty
		/// string only for a position the layout lacks, which never happens with this single
		/// layout.
		/// </summary>
		public string CollectionTypeIndicator
		{
			get { return GetValue((int)fieldPositionLookup.CollectionTypeIndicator); }
		}
		public string DestinationRoutingNumber
		{
			get { return GetValue((int)fieldPositionLookup.DestinationRoutingNumber); }
		}
		public string ECEInstitutionRoutingNumber
		{
			get { return GetValue((int)fieldPositionLookup.ECEInstitutionRoutingNumber); }
		}
		public string CashLetterBusinessDate
		{
			get { return GetValue((int)fieldPositionLookup.CashLetterBusinessDate); }
		}
		public string CashLetterCreationDate
		{
			get { return GetValue((int)fieldPositionLookup.CashLetterCreationDate); }
		}
		public string CashLetterCreationTime
		{
			get { return GetValue((int)fieldPositionLookup.CashLetterCreationTime); }
		}
		public string CashLetterRecordTypeIndicator
		{
			get { return GetValue((int)fieldPositionLookup.CashLetterRecordTypeIndicator); }
		}
		public string DocumentationType
		{
			get { return GetValue((int)fieldPositionLookup.DocumentationType); }
		}
		public string CashLetterID
		{
			get { return GetValue((int)fieldPositionLookup.CashLetterID); }
		}
		public string OriginatorContactName
		{
			get { return GetValue((int)fieldPositionLookup.OriginatorContactName); }
		}
		public string OriginatorContactPhoneNumber
		{
			get { return GetValue((int)fieldPositionLookup.OriginatorContactPhoneNumber); }
		}
		public string FedWorkType
		{
			get { return GetValue((int)fieldPositionLookup.FedWorkType); }
		}
		public string ReturnsIndicator
		{
			get { return GetValue((int)fieldPositionLookup.ReturnsIndicator); }
		}
		#endregion

		public Record10(StandardsVersion _version)
			: base(_version, 10)
		{
		}

		protected override bool IsVersionSupported(StandardsVersion _version, out int[] fieldLocations, out Field[] parameters, out int[] validation)
		{
			// Null keeps logical and physical indexes equal for every version.
			fieldLocations = null;
			parameters = fieldParameters;
			validation = isValidated;
			return true;
		}

		protected override void ResetStandardsLevel()
		{
			// This builds the fresh validator array, with the blank check on Reserved, before the
			// date and time validators are placed. Fields without a validator get only their
			// Field's format check.
			base.ResetStandardsLevel();
			SetValidator((int)fieldPositionLookup.CashLetterBusinessDate, Validator.IsValid_Date);
			SetValidator((int)fieldPositionLookup.CashLetterCreationDate, Validator.IsValid_Date);
			SetValidator((int)fieldPositionLookup.CashLetterCreationTime, Validator.IsValid_Time);
		}
	}
}
