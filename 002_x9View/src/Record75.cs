/*
 * Defines the type 75 box summary as seven fixed fields totalling 80 characters (2+9+3+4+8+14+40).
 * x9Box binds its calculated bundle count to the Box Bundle Count field through
 * BoxBundleCountField.
 */
using System;

namespace x9View
{
	/// <summary>
	/// Type 75 box summary. One layout serves every standard.
	/// </summary>
	public class Record75 : BaseRecord
	{
		private static Field[] fieldParameters = new Field[]{
			new Field("Record Type", 2, Field.Numeric),
			new Field("Destination Routing Number", 9, Field.Numeric),
			new Field("Box Sequence Number", 3, Field.Numeric),
			new Field("Box Bundle Count", 4, Field.Numeric, true),
			new Field("Box Number ID", 8, Field.AlphaNumericSpecial),
			new Field("Box Total Amount", 14, Field.Numeric, true),
			new ReservedField("Reserved", 40, Field.Blank),
		};
		private static int[] isValidated = new int[]{ 2, 2, 2, 2, 1, 2, 1 };

		public enum fieldPositionLookup
		{
			RecordType,
			DestinationRoutingNumber,
			BoxSequenceNumber,
			BoxBundleCount,
			BoxNumberID,
			BoxTotalAmount,
			Reserved
		}

		/// <summary>
		/// Returns the field object rather than its text, so x9Box can compare its own count with
		/// the field and update the field on save.
		/// </summary>
		public FieldData BoxBundleCountField
		{
			get { return GetFieldData((int)fieldPositionLookup.BoxBundleCount); }
		}

		public Record75(StandardsVersion _version)
			: base(_version, 75)
		{
		}

		protected override bool IsVersionSupported(StandardsVersion _version, out int[] fieldLocations, out Field[] parameters, out int[] validation)
		{
			fieldLocations = null;
			parameters = fieldParameters;
			validation = isValidated;
			return true;
		}
	}
}
