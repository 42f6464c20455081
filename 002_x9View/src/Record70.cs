/*
 * Describes the type 70 record, which totals a bundle's items, amounts and images, for every
 * standards version: which fields it holds, their widths and character classes, where each logical
 * field sits, and how each is validated. The static constructor builds the field tables, the maps
 * from logical position to table slot, and a per-version validation list once. IsVersionSupported
 * hands the base class the table, map and list for a version. The typed properties read fields by
 * fieldPositionLookup position through GetFieldData. ResetStandardsLevel runs after the base setup
 * and adds stricter validators for non-UCD versions.
 */
using System;

namespace x9View
{
    public class Record70 : BaseRecord
    {
        private static Field[] fieldParameters937;
        private static Field[] fieldParametersWachovia;
        private static int[] fieldidx937;
        private static Field[] fieldParameters180;
        private static int[] fieldidx180;
        private static Field[] fieldParametersUCD;
        private static int[] fieldidxUCD;
        private static int[][] isValidated;

        /// <summary>
        /// Position 1 maps to slot 1 in the 937 and UCD maps, but to -1 in fieldidx180, because 180
        /// records split this count into debit and credit fields.
        /// </summary>
        public FieldData ItemsWithinBundleCountField
        {
            get
            {
                return GetFieldData((int)fieldPositionLookup.ItemsWithinBundleCount);
            }
        }

        public FieldData ImagesWithinBundleCountField
        {
            get
            {
                return GetFieldData((int)fieldPositionLookup.ImagesWithinBundleCount);
            }
        }

        public FieldData BundleTotalAmountField
        {
            get
            {
                return GetFieldData((int)fieldPositionLookup.BundleTotalAmount);
            }
        }

        //
        // 180 only
        //
        public FieldData CreditItemsInBundleAmountField
        {
            // The four debit and credit properties use positions 7 to 10. Only fieldidx180 maps
            // these positions to real slots; the 937 and UCD maps hold -1 there.
            get
            {
                return GetFieldData((int)fieldPositionLookup.BundleCreditTotalAmount);
            }
        }

        public FieldData CreditItemsInBundleCountField
        {
            get
            {
                return GetFieldData((int)fieldPositionLookup.BundleCreditItemCount);
            }
        }

        public FieldData DebitItemsInBundleAmountField
        {
            get
            {
                return GetFieldData((int)fieldPositionLookup.BundleDebitTotalAmount);
            }
        }

        public FieldData DebitItemsInBundleCountField
        {
            get
            {
                return GetFieldData((int)fieldPositionLookup.BundleDebitItemCount);
            }
        }

        /// <summary>
        /// Position 3 maps to slot 3 in every map, so this field is present in all layouts.
        /// </summary>
        public FieldData MICRValidTotalAmountField
        {
            get
            {
                return GetFieldData((int)fieldPositionLookup.MICRValidTotalAmount);
            }
        }


        /// <summary>
        /// Values are logical positions, not offsets into a field table. Each fieldidx map
        /// translates a position into the slot of the chosen table, or -1 when the layout lacks
        /// that field.
        /// </summary>
        public enum fieldPositionLookup : int
        {
            RecordType = 0,
            ItemsWithinBundleCount = 1,
            BundleTotalAmount = 2,
            MICRValidTotalAmount = 3,
            ImagesWithinBundleCount = 4,
            UserField = 5,
            Reserved = 6,

            // 180 only
            BundleDebitItemCount = 7,
            BundleDebitTotalAmount = 8,
            BundleCreditItemCount = 9,
            BundleCreditTotalAmount = 10,
            /// <summary>
            /// Count is 11, the length of each fieldidx map.
            /// </summary>
            Count
        };


        static Record70()
        {
            // The widths sum to 2+4+12+12+5+20+25 = 80 characters. Every table here adds up to 80.
            Field[] f937 = {
				   new Field("Record Type",2,Field.Numeric),
				   new Field("Items Within Bundle Count",4,Field.Numeric,true),
				   new Field("Bundle Total Amount",12,Field.Numeric,true),
				   new Field("MICR Valid Total Amount",12,Field.Numeric,true),
				   new Field("Images Within Bundle Count",5,Field.Numeric,true),
				   new Field("User Field",20,Field.AlphaNumericSpecial),
				   new ReservedField("Reserved",25,Field.Blank)
			   };
            fieldParameters937 = f937;

            // Same widths and character classes as f937, in the same order. Only the titles
            // differ, which is why both 937 variants can share fieldidx937.
            Field[] fwachovia = {
				   new Field("Record Type",2,Field.Numeric),
				   new Field("Items in Bundle",4,Field.Numeric,true),
				   new Field("Bundle Debit Total Amount",12,Field.Numeric,true),
				   new Field("MICR Valid Debit Total Amount",12,Field.Numeric,true),
				   new Field("Bundle Image View Count",5,Field.Numeric,true),
				   new Field("User Field",20,Field.AlphaNumericSpecial),
				   new ReservedField("Reserved",25,Field.Blank)
			   };
            fieldParametersWachovia = fwachovia;


            // Identity mapping for the first seven positions, with -1 for the four positions that
            // exist only in 180 records.
            int[] fieldidx = {
								 (int)fieldPositionLookup.RecordType,
								 (int)fieldPositionLookup.ItemsWithinBundleCount,
								 (int)fieldPositionLookup.BundleTotalAmount,
								 (int)fieldPositionLookup.MICRValidTotalAmount,
								 (int)fieldPositionLookup.ImagesWithinBundleCount,
								 (int)fieldPositionLookup.UserField,
								 (int)fieldPositionLookup.Reserved,
								 // Only applies to 180
								 -1,
								 -1,
								 -1,
								 -1
							 };
            fieldidx937 = fieldidx;

            // Two credit fields are inserted after the image count. The User Field shrinks to 9
            // and Reserved to 20 to keep the total at 80 (2+4+12+12+5+4+12+9+20), and the MICR
            // amount uses NumericBlank instead of Numeric.
            Field[] f180 = {
				   new Field("Record Type",2,Field.Numeric),
				   new Field("Bundle Debit Item Count",4,Field.Numeric,true),
				   new Field("Bundle Debit Total Amount",12,Field.Numeric,true),
				   new Field("MICR Valid Debit Total Amount",12,Field.NumericBlank,true),
				   new Field("Bundle Image View Record Count",5,Field.Numeric,true),
				   new Field("Bundle Credit Item Count",4,Field.Numeric,true),
				   new Field("Bundle Credit Total Amount",12,Field.Numeric,true),
				   new Field("User Field",9,Field.AlphaNumericSpecial),
				   new ReservedField("Reserved",20,Field.Blank)
			   };
            fieldParameters180 = f180;

            // Read by position: ItemsWithinBundleCount and BundleTotalAmount (1, 2) map to -1,
            // UserField and Reserved (5, 6) map to slots 7 and 8, and the debit and credit
            // positions 7 to 10 map to slots 1, 2, 5 and 6. For example, BundleCreditItemCount (9)
            // maps to slot 5.
            int[] fieldidxFor180 = { 0, -1, -1, 3, 4, 7, 8, 1, 2, 5, 6 };
            fieldidx180 = fieldidxFor180;

            // Identical in titles, widths and classes to f937 but held as a separate array for the
            // UCD versions.
            Field[] fucd = {
				   new Field("Record Type",2,Field.Numeric),
				   new Field("Items Within Bundle Count",4,Field.Numeric,true),
				   new Field("Bundle Total Amount",12,Field.Numeric,true),
				   new Field("MICR Valid Total Amount",12,Field.Numeric,true),
				   new Field("Images Within Bundle Count",5,Field.Numeric,true),
				   new Field("User Field",20,Field.AlphaNumericSpecial),
				   new ReservedField("Reserved",25,Field.Blank)
			   };
            fieldParametersUCD = fucd;

            // No 180-only fields, so positions 7 to 10 are -1, as in fieldidx937.
            int[] fieldidxForUCD = { 0, 1, 2, 3, 4, 5, 6, -1, -1, -1, -1 };
            fieldidxUCD = fieldidxForUCD;


            // One slot per StandardsVersion value. Each entry has the same length as the table
            // IsVersionSupported pairs with that version: seven for 937 and UCD, nine for 180, and
            // zero for Unsupported.
            isValidated = new int[(int)StandardsVersion.Count][];

            // Null validations
            isValidated[(int)StandardsVersion.Unsupported] = new int[0];

            // Normal
            isValidated[(int)StandardsVersion.Normal_937] = new int[7] { Field.MANDATORY,
                                                       Field.MANDATORY,
                                                       Field.MANDATORY,
                                                       Field.OPTIONAL,
                                                       Field.OPTIONAL,
                                                       Field.OPTIONAL,
                                                       Field.OPTIONAL };

            // Wachovia with 61
            isValidated[(int)StandardsVersion.Wachovia_937_with61] = new int[7] { Field.MANDATORY,
											  Field.MANDATORY, 
											  Field.MANDATORY, 
											  Field.OPTIONAL,
											  Field.MANDATORY, 
											  Field.OPTIONAL, 
											  Field.OPTIONAL };
            // Wachovia without 61
            isValidated[(int)StandardsVersion.Wachovia_937_without61] = new int[7] { Field.MANDATORY,
											  Field.MANDATORY, 
											  Field.MANDATORY, 
											  Field.OPTIONAL,
											  Field.MANDATORY, 
											  Field.OPTIONAL, 
											  Field.OPTIONAL };

            // 180
            isValidated[(int)StandardsVersion.Normal_180] = new int[9] {Field.MANDATORY,
                                                  Field.MANDATORY,
                                                  Field.MANDATORY,
                                                  Field.OPTIONAL,
                                                  Field.MANDATORY,
                                                  Field.MANDATORY,
                                                  Field.MANDATORY,
                                                  Field.OPTIONAL,
                                                  Field.OPTIONAL};

            // Canadian
            isValidated[(int)StandardsVersion.Canadian_180] = new int[9] { Field.MANDATORY,
                Field.MANDATORY, 
                Field.MANDATORY, 
                Field.OPTIONAL,
                Field.MANDATORY,
                Field.MANDATORY, 
                Field.MANDATORY, 
                Field.OPTIONAL, 
                Field.OPTIONAL};

            // UCD Basic
            isValidated[(int)StandardsVersion.UCD] = new int[7] { Field.MANDATORY,
											  Field.MANDATORY, 
											  Field.MANDATORY, 
											  Field.CONDITIONAL_NOT_USED,
											  Field.MANDATORY, 
											  Field.CONDITIONAL_NOT_USED, 
											  Field.CONDITIONAL_NOT_USED };

            // UCD FRB Certified
            isValidated[(int)StandardsVersion.UCD_FRB] = new int[7] { Field.MANDATORY,
											  Field.MANDATORY, 
											  Field.MANDATORY, 
											  Field.CONDITIONAL_NOT_USED,
											  Field.CONDITIONAL_NOT_USED, 
											  Field.CONDITIONAL_NOT_USED, 
											  Field.CONDITIONAL_NOT_USED };

            // UCD Viewpointe Certified
            isValidated[(int)StandardsVersion.UCD_Viewpointe] = new int[7] { Field.MANDATORY,
											  Field.MANDATORY, 
											  Field.CONDITIONAL_NOT_USED, 
											  Field.CONDITIONAL_NOT_USED,
											  Field.MANDATORY, 
											  Field.CONDITIONAL_NOT_USED, 
											  Field.CONDITIONAL_NOT_USED };

            // UCD Endpoint Certified
            isValidated[(int)StandardsVersion.UCD_Endpoint] = new int[7] { Field.MANDATORY,
                                                          Field.MANDATORY, 
											  Field.MANDATORY, 
											  Field.CONDITIONAL_NOT_USED,
											  Field.MANDATORY, 
											  Field.CONDITIONAL_NOT_USED, 
											  Field.CONDITIONAL_NOT_USED };

            // UCD SVPCO Certified
            isValidated[(int)StandardsVersion.UCD_SVPCO] = new int[7];
        }

        public Record70(StandardsVersion _version)
            : base(_version, 70)
        {
        }

        /// <summary>
        /// Fills all three out parameters for every version, with null layouts in the default case.
        /// This lets the caller test only the return value.
        /// </summary>
        protected override bool IsVersionSupported(StandardsVersion _version, out int[] fieldLocations, out Field[] parameters, out int[] validation)
        {
            // Looked up before the switch, so Unsupported still receives its empty array. A
            // version value at or beyond StandardsVersion.Count would throw here rather than reach
            // the default branch.
            validation = isValidated[(int)_version];

            switch (_version)
            {
                case StandardsVersion.Normal_937:
                    parameters = fieldParameters937;
                    fieldLocations = fieldidx937;
                    break;

                case StandardsVersion.Wachovia_937_with61:
                case StandardsVersion.Wachovia_937_without61:
                    // Wachovia parameters use different parameters
                    parameters = fieldParametersWachovia;
                    // Both variants reuse the 937 map because their alternate table keeps the same
                    // field order.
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
                    // All five UCD versions share one table and map. They differ only through
                    // their entries in isValidated.
                    parameters = fieldParametersUCD;
                    fieldLocations = fieldidxUCD;
                    break;

                default:
                    fieldLocations = null;
                    parameters = null;
                    break;
            }

            // Support is decided only by whether a layout was chosen; Unsupported and any other
            // value fall to the default branch and report unsupported.
            return (parameters != null);
        }
        
        /// <summary>
        /// The base reset runs first so the adjustments below override whatever validators it
        /// installed. UCD versions return early and keep the base setup unchanged.
        /// </summary>
        protected override void ResetStandardsLevel()
        {
            base.ResetStandardsLevel();

            if (Standards.IsUCD(StandardsLevelToUse))
                return;

            // Applies to every non-UCD version. Reserved is position 6, which each map points at
            // its own slot: 6 in the 937 table and 8 in the 180 table.
            SetValidator((int)fieldPositionLookup.Reserved, new InvalidStrategy(Validator.IsValid_Blank));

            switch (StandardsLevelToUse)
            {
                case StandardsVersion.Wachovia_937_with61:
                case StandardsVersion.Wachovia_937_without61:
                    // In both alternate 937 variants the User Field must be blank.
                    SetValidator((int)fieldPositionLookup.UserField, new InvalidStrategy(Validator.IsValid_Blank));
                    break;

                case StandardsVersion.Canadian_180:
                    // Canadian 180 requires the MICR amount to be blank, and both credit fields to
                    // be zero-filled and right-justified.
                    SetValidator((int)fieldPositionLookup.MICRValidTotalAmount, new InvalidStrategy(Validator.IsValid_Blank));
                    SetValidator((int)fieldPositionLookup.BundleCreditItemCount, new InvalidStrategy(Validator.IsValid_ZeroFilled_RJ));
                    SetValidator((int)fieldPositionLookup.BundleCreditTotalAmount, new InvalidStrategy(Validator.IsValid_ZeroFilled_RJ));
                    break;
            }
        }
    }
}
