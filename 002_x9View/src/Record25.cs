/*
 * Defines the type 25 record as fifteen fixed fields totalling 80 characters and exposes the
 * amount and sequence number as text. Validate adds a record-level test on top of the field
 * checks. The routing number is held as an 8-digit field plus a 1-digit check digit, and Validate
 * joins them back together to test them.
 */
using System;

namespace x9View
{
	/// <summary>
	/// Type 25 check detail. One layout serves every standard.
	/// </summary>
	public class Record25 : BaseRecord
	{
		/// <summary>
		/// Index order matters: fieldPositionLookup casts to these positions, and isValidated holds
		/// one flag per field, fifteen in each.
		/// </summary>
		private static Field[] fieldParameters = new Field[]{
			new Field("Record Type", 2, Field.Numeric),
			new Field("Auxiliary On-Us", 15, Field.AlphaNumericSpecial),
			new Field("External Processing Code", 1, Field.AlphaNumericSpecial),
			new Field("Payor Bank Routing Number", 8, Field.Numeric),
			new Field("Payor Bank Routing Number Check Digit", 1, Field.Numeric),
			new Field("On-Us", 20, Field.AlphaNumericSpecial),
			new Field("Item Amount", 10, Field.Numeric, true),
			new Field("ECE Institution Item Sequence Number", 15, Field.NumericBlank),
			new Field("Documentation Type Indicator", 1, Field.AlphaNumeric),
			new Field("Return Acceptance Indicator", 1, Field.AlphaNumeric),
			new Field("MICR Valid Indicator", 1, Field.Numeric),
			new Field("BOFD Indicator", 1, Field.Alpha),
			new Field("Check Detail Record Addendum Count", 2, Field.Numeric, true),
			new Field("Correction Indicator", 1, Field.Numeric),
			new Field("Archive Type Indicator", 1, Field.AlphaNumeric),
		};
		private static int[] isValidated = new int[]{ 2, 1, 1, 2, 2, 2, 2, 2, 1, 1, 1, 2, 2, 1, 1 };

		public enum fieldPositionLookup
		{
			RecordType,
			AuxiliaryOnUs,
			ExternalProcessingCode,
			PayorBankRoutingNumber,
			PayorBankRoutingNumberCheckDigit,
			OnUs,
			ItemAmount,
			ECEInstitutionItemSequenceNumber,
			DocumentationTypeIndicator,
			ReturnAcceptanceIndicator,
			MICRValidIndicator,
			BOFDIndicator,
			CheckDetailRecordAddendumCount,
			CorrectionIndicator,
			ArchiveTypeIndicator
		}

		#region fields
		public string ItemAmount
		{
			get { return GetValue((int)fieldPositionLookup.ItemAmount); }
		}
		public string ECEInstitutionItemSequenceNumber
		{
			get { return GetValue((int)fieldPositionLookup.ECEInstitutionItemSequenceNumber); }
		}
		#endregion

		public Record25(StandardsVersion _version)
			: base(_version, 25)
		{
		}

		/// <summary>
		/// Same layout and flags for every version; fieldLocations stays null.
		/// </summary>
		protected override bool IsVersionSupported(StandardsVersion _version, out int[] fieldLocations, out Field[] parameters, out int[] validation)
		{
			fieldLocations = null;
			parameters = fieldParameters;
			validation = isValidated;
			return true;
		}

		/// <summary>
		/// Beside the fields, a numeric routing number and check digit must pass the mod-10 test;
		/// Canadian routing numbers have no such digit.
		/// </summary>
		protected override void Validate(AnalyzeContext analyzeContext)
		{
			// The field checks run first, for every standard; only the check-digit test below is
			// skipped for Canadian_180.
			base.Validate(analyzeContext);
			if (StandardsLevelToUse == StandardsVersion.Canadian_180)
				return;
			// Joins the two fields, e.g. "12345678" and "9" give "123456789", the 9-digit string
			// the mod check takes.
			string routing = GetValue((int)fieldPositionLookup.PayorBankRoutingNumber) + GetValue((int)fieldPositionLookup.PayorBankRoutingNumberCheckDigit);
			// Only a 9-character all-digit string is tested, so a short or non-numeric value gets
			// no check-digit error here. A failure is logged against the check-digit field, not
			// the routing number field.
			if (routing.Length == 9 && Array.TrueForAll(routing.ToCharArray(), char.IsDigit) && Validator.IsModChecked(routing) != eObjectState.Valid)
				ReportFieldError(analyzeContext, (int)fieldPositionLookup.PayorBankRoutingNumberCheckDigit, LogMessage.BadCheckDigit, eObjectState.Error);
		}
	}
}
