/*
 * Defines the type 99 file control record as eight fixed fields totalling 80 characters. Its four
 * count and amount fields are exposed as FieldData, so calculated values can be bound to them, as
 * x9Box does with its 75 record. Layout and validation flags are the same for every standard.
 */
using System;

namespace x9View
{
	/// <summary>
	/// Type 99 file control. One layout serves every standard.
	/// </summary>
	public class Record99 : BaseRecord
	{
		/// <summary>
		/// File Total Amount is 16 characters. The validation array holds eight flags in this field
		/// order.
		/// </summary>
		private static Field[] fieldParameters = new Field[]{
			new Field("Record Type", 2, Field.Numeric),
			new Field("Cash Letter Count", 6, Field.Numeric, true),
			new Field("Total Record Count", 8, Field.Numeric, true),
			new Field("Total Item Count", 8, Field.Numeric, true),
			new Field("File Total Amount", 16, Field.Numeric, true),
			new Field("Immediate Origin Contact Name", 14, Field.AlphaNumericSpecial),
			new Field("Immediate Origin Contact Phone Number", 10, Field.Numeric),
			new ReservedField("Reserved", 16, Field.Blank),
		};
		private static int[] isValidated = new int[]{ 2, 2, 2, 2, 2, 1, 1, 1 };

		public enum fieldPositionLookup
		{
			RecordType,
			CashLetterCount,
			TotalRecordCount,
			TotalItemCount,
			FileTotalAmount,
			ImmediateOriginContactName,
			ImmediateOriginContactPhoneNumber,
			Reserved
		}

		#region fields
		/// <summary>
		/// These return field objects rather than text; which calculated totals get bound to them
		/// is left to the caller.
		/// </summary>
		public FieldData CashLetterCountField
		{
			get { return GetFieldData((int)fieldPositionLookup.CashLetterCount); }
		}
		public FieldData TotalRecordCountField
		{
			get { return GetFieldData((int)fieldPositionLookup.TotalRecordCount); }
		}
		public FieldData TotalItemCountField
		{
			get { return GetFieldData((int)fieldPositionLookup.TotalItemCount); }
		}
		public FieldData FileTotalAmountField
		{
			get { return GetFieldData((int)fieldPositionLookup.FileTotalAmount); }
		}
		#endregion

		public Record99(StandardsVersion _version)
			: base(_version, 99)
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
