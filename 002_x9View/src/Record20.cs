/*
 * Defines the type 20 record as twelve fixed fields totalling 80 characters
 * (2+2+9+9+8+8+10+4+2+9+5+12) and exposes five of them as text. BaseRecord takes the layout
 * through IsVersionSupported, and ResetStandardsLevel then attaches date checks. Both work on
 * fields by their index in fieldParameters.
 */
using System;

namespace x9View
{
	/// <summary>
	/// Type 20 bundle header. One layout serves every standard.
	/// </summary>
	public class Record20 : BaseRecord
	{
		/// <summary>
		/// Array order sets each field's index. fieldPositionLookup and isValidated follow the same
		/// order and count, twelve entries each, so adding or moving a field means changing all
		/// three.
		/// </summary>
		private static Field[] fieldParameters = new Field[]{
			new Field("Record Type", 2, Field.Numeric),
			new Field("Collection Type Indicator", 2, Field.Numeric),
			new Field("Destination Routing Number", 9, Field.Numeric),
			new Field("ECE Institution Routing Number", 9, Field.Numeric),
			new Field("Bundle Business Date", 8, Field.Numeric),
			new Field("Bundle Creation Date", 8, Field.Numeric),
			new Field("Bundle ID", 10, Field.AlphaNumeric),
			new Field("Bundle Sequence Number", 4, Field.NumericBlank),
			new Field("Cycle Number", 2, Field.AlphaNumeric),
			new Field("Return Location Routing Number", 9, Field.Numeric),
			new Field("User Field", 5, Field.AlphaNumericSpecial),
			new ReservedField("Reserved", 12, Field.Blank),
		};
		private static int[] isValidated = new int[]{ 2, 2, 2, 2, 2, 2, 1, 1, 1, 1, 1, 1 };

		/// <summary>
		/// Each member's integer value is its field's index in fieldParameters; the getters below
		/// cast members to int to read that position.
		/// </summary>
		public enum fieldPositionLookup
		{
			RecordType,
			CollectionTypeIndicator,
			DestinationRoutingNumber,
			ECEInstitutionRoutingNumber,
			BundleBusinessDate,
			BundleCreationDate,
			BundleID,
			BundleSequenceNumber,
			CycleNumber,
			ReturnLocationRoutingNumber,
			UserField,
			Reserved
		}

		#region fields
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
		public string BundleID
		{
			get { return GetValue((int)fieldPositionLookup.BundleID); }
		}
		public string BundleSequenceNumber
		{
			get { return GetValue((int)fieldPositionLookup.BundleSequenceNumber); }
		}
		#endregion

		public Record20(StandardsVersion _version)
			: base(_version, 20)
		{
		}

		/// <summary>
		/// The version is not consulted and the result is always true, so every standard gets this
		/// layout and flag array; fieldLocations is null in every case.
		/// </summary>
		protected override bool IsVersionSupported(StandardsVersion _version, out int[] fieldLocations, out Field[] parameters, out int[] validation)
		{
			fieldLocations = null;
			parameters = fieldParameters;
			validation = isValidated;
			return true;
		}

		protected override void ResetStandardsLevel()
		{
			base.ResetStandardsLevel();
			// Runs after the base reset and keys each validator by enum position, here the two
			// 8-digit date fields.
			SetValidator((int)fieldPositionLookup.BundleBusinessDate, Validator.IsValid_Date);
			SetValidator((int)fieldPositionLookup.BundleCreationDate, Validator.IsValid_Date);
		}
	}
}
