/*
 * Defines the type 61 credit record as fourteen fixed fields totalling 100 characters and exposes
 * eleven of them as text. Source of Work Code ends at character 80 (2+1+15+1+9+20+14+15+1+1+1),
 * which is where the short form stops. IsPartOfSpec is false only for Wachovia_937_without61.
 * x9Bundle still parses and totals a 61 in that case, but logs it as unsupported.
 */
using System;

namespace x9View
{
	/// <summary>
	/// Type 61 credit. One layout of 100 characters serves every standard; an 80-character
	/// record ends after Source of Work Code and leaves the last three fields empty.
	/// </summary>
	public class Record61 : BaseRecord
	{
		/// <summary>
		/// Item Amount is 14 characters here, against 10 in the type 25 record. The enum below
		/// matches this order by index even where its names differ from the titles, e.g.
		/// PostingAccountNumber is the On-Us field.
		/// </summary>
		private static Field[] fieldParameters = new Field[]{
			new Field("Record Type", 2, Field.Numeric),
			new Field("Record Usage Indicator", 1, Field.AlphaNumeric),
			new Field("Auxiliary On-Us", 15, Field.AlphaNumericSpecial),
			new Field("External Processing Code", 1, Field.AlphaNumericSpecial),
			new Field("Posting Bank Routing Number", 9, Field.Numeric),
			new Field("On-Us", 20, Field.AlphaNumericSpecial),
			new Field("Item Amount", 14, Field.Numeric, true),
			new Field("Credit Item Sequence Number", 15, Field.NumericBlank),
			new Field("Documentation Type Indicator", 1, Field.AlphaNumeric),
			new Field("Type of Account Code", 1, Field.AlphaNumeric),
			new Field("Source of Work Code", 1, Field.AlphaNumeric),
			new Field("Work Type", 1, Field.AlphaNumeric),
			new Field("Debit Credit Indicator", 1, Field.AlphaNumeric),
			new ReservedField("Reserved", 18, Field.Blank),
		};
		/// <summary>
		/// Fourteen flags, one per field in the order above.
		/// </summary>
		private static int[] isValidated = new int[]{ 2, 2, 1, 1, 2, 2, 2, 2, 1, 1, 1, 1, 1, 1 };

		public enum fieldPositionLookup
		{
			RecordType,
			RecordUsageIndicator,
			AuxOnUs,
			ExternalProcessingCode,
			PostingBankRoutingNumber,
			PostingAccountNumber,
			ItemAmount,
			InstitutionItemSequenceNumber,
			DocTypeIndicator,
			TypeOfAccountCode,
			SourceOfWorkCode,
			WorkType,
			DebitCreditIndicator,
			Reserved
		}

		#region fields
		public string RecordUsageIndicator
		{
			get { return GetValue((int)fieldPositionLookup.RecordUsageIndicator); }
		}
		public string AuxOnUs
		{
			get { return GetValue((int)fieldPositionLookup.AuxOnUs); }
		}
		public string ExternalProcessingCode
		{
			get { return GetValue((int)fieldPositionLookup.ExternalProcessingCode); }
		}
		public string PostingBankRoutingNumber
		{
			get { return GetValue((int)fieldPositionLookup.PostingBankRoutingNumber); }
		}
		public string PostingAccountNumber
		{
			get { return GetValue((int)fieldPositionLookup.PostingAccountNumber); }
		}
		public string ItemAmount
		{
			get { return GetValue((int)fieldPositionLookup.ItemAmount); }
		}
		public string InstitutionItemSequenceNumber
		{
			get { return GetValue((int)fieldPositionLookup.InstitutionItemSequenceNumber); }
		}
		public string DocTypeIndicator
		{
			get { return GetValue((int)fieldPositionLookup.DocTypeIndicator); }
		}
		public string TypeOfAccountCode
		{
			get { return GetValue((int)fieldPositionLookup.TypeOfAccountCode); }
		}
		public string SourceOfWorkCode
		{
			get { return GetValue((int)fieldPositionLookup.SourceOfWorkCode); }
		}
		public string WorkType
		{
			get { return GetValue((int)fieldPositionLookup.WorkType); }
		}
		#endregion

		public Record61(StandardsVersion _version)
			: base(_version, 61)
		{
		}

		/// <summary>
		/// The Wachovia form without 61 does not have this record.
		/// </summary>
		public override bool IsPartOfSpec
		{
			// x9Bundle reads this after parsing a 61 item. When it is false, the item's counts and
			// amounts are still added and an UnsupportedRecordType error is logged.
			get { return StandardsLevelToUse != StandardsVersion.Wachovia_937_without61; }
		}

		protected override bool IsVersionSupported(StandardsVersion _version, out int[] fieldLocations, out Field[] parameters, out int[] validation)
		{
			// One layout for every version, including the one for which IsPartOfSpec is false.
			fieldLocations = null;
			parameters = fieldParameters;
			validation = isValidated;
			return true;
		}
	}
}
