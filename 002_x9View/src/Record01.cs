/*
 * Describes the type 01 file header: a fixed 14-field layout accepted for any standards version,
 * plus the validators that BaseRecord's CheckField applies on top of each field's format.
 * BaseRecord's constructor calls ResetStandardsLevel, which takes the layout through
 * IsVersionSupported before the validators below are set for the given version.
 */
using System;

namespace x9View
{
	/// <summary>
	/// Type 01 file header. One layout serves every standard; the standard level it must state
	/// depends on the version.
	/// </summary>
	public class Record01 : BaseRecord
	{
		/// <summary>
		/// The widths total 80. The two name fields carry a second width and format, so text that
		/// fails Alpha but matches AlphaNumericSpecial within 18 characters is a Warning in
		/// Field.Check rather than an Error.
		/// </summary>
		private static Field[] fieldParameters = new Field[]{
			new Field("Record Type", 2, Field.Numeric),
			new Field("Standard Level", 2, Field.Numeric),
			new Field("Test File Indicator", 1, Field.Alpha),
			new Field("Immediate Destination Routing Number", 9, Field.Numeric),
			new Field("Immediate Origin Routing Number", 9, Field.Numeric),
			new Field("File Creation Date", 8, Field.Numeric),
			new Field("File Creation Time", 4, Field.Numeric),
			new Field("Resend Indicator", 1, Field.Alpha),
			new Field("Immediate Destination Name", 18, Field.Alpha, 18, Field.AlphaNumericSpecial),
			new Field("Immediate Origin Name", 18, Field.Alpha, 18, Field.AlphaNumericSpecial),
			new Field("File ID Modifier", 1, Field.AlphaNumeric),
			new Field("Country Code", 2, Field.Alpha),
			new Field("User Field", 4, Field.AlphaNumericSpecial),
			new ReservedField("Reserved", 1, Field.Blank),
		};
		/// <summary>
		/// These are the validation levels by physical index: level 2 for the first eight fields
		/// and level 1 for the rest. There must be one entry per field, or CheckField reads past
		/// the end.
		/// </summary>
		private static int[] isValidated = new int[]{ 2, 2, 2, 2, 2, 2, 2, 2, 1, 1, 1, 1, 1, 1 };

		/// <summary>
		/// With no location map, logical positions equal physical indexes, so this order must stay
		/// that of fieldParameters.
		/// </summary>
		public enum fieldPositionLookup
		{
			RecordType,
			StandardLevel,
			TestFileIndicator,
			ImmediateDestinationRoutingNumber,
			ImmediateOriginRoutingNumber,
			FileCreationDate,
			FileCreationTime,
			ResendIndicator,
			ImmediateDestinationName,
			ImmediateOriginName,
			FileIDModifier,
			CountryCode,
			UserField,
			Reserved
		}

		public Record01(StandardsVersion _version)
			: base(_version, 1)
		{
		}

		protected override bool IsVersionSupported(StandardsVersion _version, out int[] fieldLocations, out Field[] parameters, out int[] validation)
		{
			// Null maps each logical position to the same physical field.
			fieldLocations = null;
			parameters = fieldParameters;
			validation = isValidated;
			return true;
		}

		protected override void ResetStandardsLevel()
		{
			// This must run first, because it builds the fresh validator array (with the blank
			// check on Reserved) that the calls below fill in.
			base.ResetStandardsLevel();
			SetValidator((int)fieldPositionLookup.TestFileIndicator, Validator.IsValid_TestFileIndicator);
			SetValidator((int)fieldPositionLookup.FileCreationDate, Validator.IsValid_Date);
			SetValidator((int)fieldPositionLookup.FileCreationTime, Validator.IsValid_Time);
			SetValidator((int)fieldPositionLookup.ResendIndicator, Validator.IsValid_YN);
			switch (StandardsLevelToUse)
			{
				case StandardsVersion.Normal_937:
					SetValidator((int)fieldPositionLookup.StandardLevel, Validator.IsValid_Version_937);
					break;
				case StandardsVersion.Wachovia_937_with61:
				case StandardsVersion.Wachovia_937_without61:
					SetValidator((int)fieldPositionLookup.StandardLevel, Validator.IsValid_Version_Wachovia);
					break;
				case StandardsVersion.Normal_180:
				case StandardsVersion.Canadian_180:
					SetValidator((int)fieldPositionLookup.StandardLevel, Validator.IsValid_Version_180);
					// This runs after the generic test-file validator set above and replaces it
					// for both 180 versions.
					SetValidator((int)fieldPositionLookup.TestFileIndicator, Validator.IsValid_TestFileIndicator_180);
					break;
				default:
					// Any other version that is not UCD gets no Standard Level validator, so that
					// field gets only its numeric format check.
					if (Standards.IsUCD(StandardsLevelToUse))
						SetValidator((int)fieldPositionLookup.StandardLevel, Validator.IsValid_Version_UCD);
					break;
			}
		}
	}
}
