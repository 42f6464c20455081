/*
 * Defines the type 50 record as seventeen fixed fields totalling 80 characters and exposes the
 * view side indicator as text. Every standard gets the same layout. ResetStandardsLevel, after the
 * base reset, attaches a date check to the image creator date and a view-side check to the view
 * side indicator.
 */
using System;

namespace x9View
{
	/// <summary>
	/// Type 50 image view detail. One layout serves every standard.
	/// </summary>
	public class Record50 : BaseRecord
	{
		/// <summary>
		/// Positions here are the field indexes used by fieldPositionLookup and isValidated; all
		/// three list seventeen entries in the same order.
		/// </summary>
		private static Field[] fieldParameters = new Field[]{
			new Field("Record Type", 2, Field.Numeric),
			new Field("Image Indicator", 1, Field.Numeric),
			new Field("Image Creator Routing Number", 9, Field.Numeric),
			new Field("Image Creator Date", 8, Field.Numeric),
			new Field("Image View Format Indicator", 2, Field.Numeric),
			new Field("Image View Compression Algorithm Identifier", 2, Field.Numeric),
			new Field("Image View Data Size", 7, Field.NumericBlank),
			new Field("View Side Indicator", 1, Field.Numeric),
			new Field("View Descriptor", 2, Field.Numeric),
			new Field("Digital Signature Indicator", 1, Field.Numeric),
			new Field("Digital Signature Method", 2, Field.NumericBlank),
			new Field("Security Key Size", 5, Field.NumericBlank),
			new Field("Start of Protected Data", 7, Field.NumericBlank),
			new Field("Length of Protected Data", 7, Field.NumericBlank),
			new Field("Image Recreate Indicator", 1, Field.Numeric),
			new Field("User Field", 8, Field.AlphaNumericSpecial),
			new ReservedField("Reserved", 15, Field.Blank),
		};
		private static int[] isValidated = new int[]{ 2, 2, 2, 2, 2, 2, 1, 2, 2, 2, 1, 1, 1, 1, 1, 1, 1 };

		public enum fieldPositionLookup
		{
			RecordType,
			ImageIndicator,
			ImageCreatorRoutingNumber,
			ImageCreatorDate,
			ImageViewFormatIndicator,
			ImageViewCompressionAlgorithmIdentifier,
			ImageViewDataSize,
			ViewSideIndicator,
			ViewDescriptor,
			DigitalSignatureIndicator,
			DigitalSignatureMethod,
			SecurityKeySize,
			StartOfProtectedData,
			LengthOfProtectedData,
			ImageRecreateIndicator,
			UserField,
			Reserved
		}

		/// <summary>
		/// "0" front, "1" back.
		/// </summary>
		public string ViewSideIndicator
		{
			get { return GetValue((int)fieldPositionLookup.ViewSideIndicator); }
		}

		public Record50(StandardsVersion _version)
			: base(_version, 50)
		{
		}

		protected override bool IsVersionSupported(StandardsVersion _version, out int[] fieldLocations, out Field[] parameters, out int[] validation)
		{
			// The version is not consulted: the result is true for all standards, with no field
			// location table.
			fieldLocations = null;
			parameters = fieldParameters;
			validation = isValidated;
			return true;
		}

		protected override void ResetStandardsLevel()
		{
			base.ResetStandardsLevel();
			// Both validators are keyed by enum position, so reordering fields without reordering
			// the enum would attach them to a different field.
			SetValidator((int)fieldPositionLookup.ImageCreatorDate, Validator.IsValid_Date);
			SetValidator((int)fieldPositionLookup.ViewSideIndicator, Validator.IsValid_ViewSideIndicator);
		}
	}
}
