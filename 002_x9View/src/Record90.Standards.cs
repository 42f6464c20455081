/*
 * Describes record type 90 under each supported standards version. IsVersionSupported picks, per
 * version, a field layout, a map from the shared logical field ids to slots in that layout, and a
 * row of per-field validation settings. ResetStandardsLevel then applies version-specific
 * validators after the base setup. Validate adds a bundle-count limit for UCD_FRB after the base
 * checks. The properties read fields by logical id, so the same properties serve every layout.
 */
using System;

namespace x9View
{
	public class Record90 : BaseRecord
	{
		/// <summary>
		/// Layout for Normal_937, with eight fields in record order; fieldidx937 maps ids 0 to 7
		/// straight onto these slots.
		/// </summary>
		private static Field[] fieldParameters937 = new Field[]{
																		  new Field("Record Type",2, Field.Numeric),
																		  new Field("Bundle Count", 6, Field.Numeric, true),
																		  new Field("Items Within Cash Letter Count", 8, Field.Numeric, true), 
																		  new Field("Cash Letter Total Amount", 14, Field.Numeric, true),
																		  new Field("Images Within Cash Letter Count", 9, Field.Numeric, true), 
																		  new Field("ECE Institution Name", 18, Field.Alpha, 18, Field.AlphaNumeric), 
																		  new Field("Settlement Date", 8, Field.Numeric), 
																		  new ReservedField("Reserved",15, Field.Blank),
																	  };
		/// <summary>
		/// Same types and sizes as fieldParameters937, only with different names; both Wachovia
		/// versions use it together with fieldidx937.
		/// </summary>
		private static Field[] fieldParametersWachovia = new Field[]{
																		new Field("Record Type",2, Field.Numeric),
																		new Field("Bundle Count", 6, Field.Numeric, true),
																		new Field("Cash Letter Item Count", 8, Field.Numeric, true), 
																		new Field("Cash Letter Total Debit Amount", 14, Field.Numeric, true),
																		new Field("Cash Letter Image View Count", 9, Field.Numeric, true), 
																		new Field("ECE Institution Name", 18, Field.Alpha, 18, Field.AlphaNumeric), 
																		new Field("Settlement Date", 8, Field.Numeric), 
																		new ReservedField("Reserved",15, Field.Blank),
																	};
		/// <summary>
		/// Logical field ids used by every layout. Each fieldidx array has one entry per id, Count
		/// (12) in all, giving the slot in the active layout or -1 where that layout has no such
		/// field. A new id therefore needs an entry in every fieldidx array.
		/// </summary>
		public enum fieldPositionLookup
		{
			RecordType,                      // eg 0
			BundleCount,                     // eg 1
			ItemsWithinCashLetterCount,      // eg 2,
			CashLetterTotalAmount,           // eg 3
			ImagesWithinCashLetterCount,     // eg 4
			ECEInstitutionName,              // eg 5
			SettlementDate,                  // eg 6
			Reserved,                        // eg 7
			// two possible fields for debit total item count, debit total amount; but not according to 937d, see v 3.2, page 109: OPTIONAL: Cash Letter Debit Total Amount (8)--(14) Not Required
			CashLetterDebitItemCount,        // eg 8
			CashLetterDebitTotalAmount,      // eg 9
			// two possible fields for credit total item count, credit total amount; but not according to 937d, see v 3.2, page 109: Cash Letter Credit Total Amount (15)--(22) Not Required
			CashLetterCreditItemCount,       // eg 10
			CashLetterCreditTotalAmount,     // eg 11
			Count
		}
		/// <summary>
		/// Ids 8 to 11, the separate debit and credit fields, are -1 because the 937 layouts have
		/// none of them.
		/// </summary>
		private static int[] fieldidx937 = new int[]{0,1,2,3,4,5,6,7,-1,-1,-1,-1};
		/// <summary>
		/// Layout for both 180 versions: nine fields, no reserved field, and separate debit and
		/// credit counts and totals.
		/// </summary>
		private static Field[] fieldParameters180 = new Field []{
																		new Field("Record Type",2, Field.Numeric),
																		new Field("Bundle Count", 6, Field.Numeric, true),
																		new Field("Cash Letter Debit Item Count", 8, Field.Numeric, true), 
																		new Field("Cash Letter Debit Total Amount", 14, Field.Numeric, true),
																		new Field("Cash Letter Image View Record Count", 9, Field.Numeric, true), 
																		new Field("ECE Institution Name", 16, Field.AlphaNumericSpecial), 
																		new Field("Settlement Date", 8, Field.NumericBlank), 
																		new Field("Cash Letter Credit Item Count", 8, Field.Numeric, true), 
																		new Field("Cash Letter Credit Total Amount", 14, Field.Numeric, true), 
																  };
		/// <summary>
		/// Example: CashLetterDebitItemCount (id 8) maps to slot 2, "Cash Letter Debit Item Count",
		/// and CashLetterCreditTotalAmount (id 11) maps to slot 8, while ids 2, 3 and 7 map to -1.
		/// </summary>
		private static int[] fieldidx180 = new int[]{0,1,-1,-1,4,5,6,-1,2,3,7,8};
		/// <summary>
		/// Used by all five UCD versions; unlike fieldParameters937, its ECE Institution Name has a
		/// single size and type.
		/// </summary>
		private static Field[] fieldParametersUCD = new Field[]{
																	   new Field("Record Type",2, Field.Numeric),
																	   new Field("Bundle Count", 6, Field.Numeric, true),
																	   new Field("Items Within Cash Letter Count", 8, Field.Numeric, true), 
																	   new Field("Cash Letter Total Amount", 14, Field.Numeric, true),
																	   new Field("Images Within Cash Letter Count", 9, Field.Numeric, true), 
																	   new Field("ECE Institution Name", 18, Field.Alpha), 
																	   new Field("Settlement Date", 8, Field.Numeric), 
																	   new ReservedField("Reserved",15, Field.Blank),
																   };
		private static int[] fieldidxUCD = new int[]{0,1,2,3,4,5,6,7,-1,-1,-1,-1};
		/// <summary>
		/// A row is picked by (int)version in IsVersionSupported, so rows must stay in the numeric
		/// order of StandardsVersion. Each row holds one entry per field of that version's layout,
		/// in layout order: eight for 937 and UCD, nine for 180, and none for Unsupported.
		/// </summary>
		private static int[][] isValidated = new int[][]
					{
						/* Unsupported            */ new int[]{},
						/* Normal_937             */ new int[]{2,2,2,2,1,1,1,1},
						/* Canadian_180           */ new int[]{2,2,2,2,2,1,1,2,2},
						/* Normal_180             */ new int[]{2,2,2,2,2,1,1,2,2},
						/* Wachovia_937_with61    */ new int[]{2,2,2,2,1,1,1,1},
						/* Wachovia_937_without61 */ new int[]{2,2,2,2,1,1,1,1},
						/* UCD                    */ new int[]{2,2,2,2,2,0,0,0},
						/* UCD_FRB                */ new int[]{2,2,2,2,0,0,0,0},
						/* UCD_Viewpointe         */ new int[]{2,2,2,2,2,0,0,0},
						/* UCD_Endpoint           */ new int[]{2,2,2,2,2,0,0,0},
						/* UCD_SVPCO              */ new int[]{0,2,2,2,2,0,0,0},
					};

		#region fields
		/// <summary>
		/// The FieldData properties return the whole field for a logical id, while the two string
		/// properties return only its value. An id mapped to -1 in the active layout, such as the
		/// debit fields under 937, names a field that layout lacks.
		/// </summary>
		public FieldData BundleCountField
		{
			get { return GetFieldData((int)fieldPositionLookup.BundleCount); }
		}
		public FieldData CashLetterCreditItemCountField
		{
			get { return GetFieldData((int)fieldPositionLookup.CashLetterCreditItemCount); }
		}
		public string ECEInstitutionName
		{
			get { return GetValue((int)fieldPositionLookup.ECEInstitutionName); }
		}
		public FieldData CashLetterTotalAmountField
		{
			get { return GetFieldData((int)fieldPositionLookup.CashLetterTotalAmount); }
		}
		public FieldData CashLetterCreditTotalAmountField
		{
			get { return GetFieldData((int)fieldPositionLookup.CashLetterCreditTotalAmount); }
		}
		public FieldData CashLetterDebitItemCountField
		{
			get { return GetFieldData((int)fieldPositionLookup.CashLetterDebitItemCount); }
		}
		public FieldData CashLetterDebitTotalAmountField
		{
			get { return GetFieldData((int)fieldPositionLookup.CashLetterDebitTotalAmount); }
		}
		public FieldData ItemsWithinCashLetterCountField
		{
			get { return GetFieldData((int)fieldPositionLookup.ItemsWithinCashLetterCount); }
		}
		public FieldData ImagesWithinCashLetterCountField
		{
			get { return GetFieldData((int)fieldPositionLookup.ImagesWithinCashLetterCount); }
		}
		public string SettlementDate
		{
			get {return GetValue((int)fieldPositionLookup.SettlementDate);}
		}
		#endregion

		public Record90(StandardsVersion _version)
			: base(_version, 90)
		{
		}
		
		/// <summary>
		/// Hands the base class the layout, id map and validation row for a version. Any version
		/// not listed, such as Unsupported, returns false with a null layout and map. The
		/// validation row is still set in that case, because it is read before the switch.
		/// </summary>
		protected override bool IsVersionSupported(StandardsVersion _version, out int[] fieldLocations, out Field[] parameters, out int[] validation)
		{
			validation = isValidated[(int)_version];
			switch (_version)
			{
				case StandardsVersion.Normal_937:
					parameters = fieldParameters937;
					fieldLocations = fieldidx937;
					break;
				case StandardsVersion.Wachovia_937_with61:
				case StandardsVersion.Wachovia_937_without61:
					parameters = fieldParametersWachovia;
					fieldLocations = fieldidx937;
					break;
				case StandardsVersion.Canadian_180:
				case StandardsVersion.Normal_180:
					parameters = fieldParameters180;
					fieldLocations = fieldidx180;
					break;
				case StandardsVersion.UCD:
				case StandardsVersion.UCD_FRB:
				case StandardsVersion.UCD_Viewpointe:
				case StandardsVersion.UCD_Endpoint:
				case StandardsVersion.UCD_SVPCO:
					parameters = fieldParametersUCD;
					fieldLocations = fieldidxUCD;
					break;
				default:
					fieldLocations = null;
					parameters = null;
					break;
			}
			return (parameters != null);
		}
		
		/// <summary>
		/// The base setup runs first so that the validators set below are the last ones applied;
		/// UCD versions keep the base validators.
		/// </summary>
		protected override void ResetStandardsLevel()
		{
			base.ResetStandardsLevel();
			if (Standards.IsUCD(StandardsLevelToUse))
				return;
			switch (StandardsLevelToUse)
			{
				case StandardsVersion.Normal_937:
					SetValidator((int)fieldPositionLookup.SettlementDate, Validator.IsValid_Date);
					SetValidator((int)fieldPositionLookup.Reserved, Validator.IsValid_Blank);
					break;
				case StandardsVersion.Wachovia_937_with61:
				case StandardsVersion.Wachovia_937_without61:
					SetValidator((int)fieldPositionLookup.SettlementDate, Validator.IsValid_Date);
					SetValidator((int)fieldPositionLookup.Reserved, Validator.IsValid_Blank);
					break;
				case StandardsVersion.Normal_180:
					SetValidator((int)fieldPositionLookup.SettlementDate, Validator.IsValid_Date);
					break;
				// Canadian 180 requires the institution name and settlement date to be blank and
				// both credit fields to be zero-filled and right-justified.
				case StandardsVersion.Canadian_180:
					SetValidator((int)fieldPositionLookup.ECEInstitutionName, Validator.IsValid_Blank);
					SetValidator((int)fieldPositionLookup.SettlementDate, Validator.IsValid_Blank);
					SetValidator((int)fieldPositionLookup.CashLetterCreditItemCount, Validator.IsValid_ZeroFilled_RJ);
					SetValidator((int)fieldPositionLookup.CashLetterCreditTotalAmount, Validator.IsValid_ZeroFilled_RJ);
					break;
			}
		}

		/// <summary>
		/// After the base checks, only UCD_FRB limits the bundle count. Text that is not an integer
		/// counts as 0 and never reports: "133001" logs TooManyBundles as an error, while "133000"
		/// does not.
		/// </summary>
		protected override void Validate(AnalyzeContext analyzeContext)
		{
			base.Validate(analyzeContext);
			if (StandardsLevelToUse == StandardsVersion.UCD_FRB)
			{
				string bcount = (string)BundleCountField;
				int bundles;
				if (!(int.TryParse(bcount, out bundles))) bundles = 0;
				if (bundles > 133000) ReportFieldError(analyzeContext, (int)fieldPositionLookup.BundleCount, LogMessage.TooManyBundles, eObjectState.Error);
			}
		}
	}
}
