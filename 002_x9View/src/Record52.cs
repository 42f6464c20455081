using System;

namespace x9View
{
	/// <summary>
	/// Type 52 image view data: 105 fixed characters, then the image reference key, the digital
	/// signature and the image data, each after the field giving its length. The image data is
	/// binary and stays in the file (ImageData). One layout serves every standard.
	/// </summary>
	public class Record52 : BaseRecord
	{
		private static Field[] fieldParameters = new Field[]{
			new Field("Record Type", 2, Field.Numeric),
			new Field("ECE Institution Routing Number", 9, Field.Numeric),
			new Field("Bundle Business Date", 8, Field.Numeric),
			new Field("Cycle Number", 2, Field.AlphaNumeric),
			new Field("ECE Institution Item Sequence Number", 15, Field.NumericBlank),
			new Field("Security Originator Name", 16, Field.AlphaNumericSpecial),
			new Field("Security Authenticator Name", 16, Field.AlphaNumericSpecial),
			new Field("Security Key Name", 16, Field.AlphaNumericSpecial),
			new Field("Clipping Origin", 1, Field.NumericBlank),
			new Field("Clipping Coordinate h1", 4, Field.NumericBlank),
			new Field("Clipping Coordinate h2", 4, Field.NumericBlank),
			new Field("Clipping Coordinate v1", 4, Field.NumericBlank),
			new Field("Clipping Coordinate v2", 4, Field.NumericBlank),
			new Field("Length of Image Reference Key", 4, Field.Numeric, true),
			new Field("Image Reference Key", 0, Field.AlphaNumericSpecial),
			new Field("Length of Digital Signature", 5, Field.Numeric, true),
			new Field("Digital Signature", 0, Field.AlphaNumericSpecial),
			new Field("Length of Image Data", 7, Field.Numeric, true),
			new Field("Image Data", 0, Field.Binary),
		};
		private static int[] isValidated = new int[]{ 2, 2, 2, 1, 2, 1, 1, 1, 1, 1, 1, 1, 1, 2, 1, 2, 0, 2, 0 };

		public enum fieldPositionLookup
		{
			RecordType,
			ECEInstitutionRoutingNumber,
			BundleBusinessDate,
			CycleNumber,
			ECEInstitutionItemSequenceNumber,
			SecurityOriginatorName,
			SecurityAuthenticatorName,
			SecurityKeyName,
			ClippingOrigin,
			ClippingCoordinateH1,
			ClippingCoordinateH2,
			ClippingCoordinateV1,
			ClippingCoordinateV2,
			LengthOfImageReferenceKey,
			ImageReferenceKey,
			LengthOfDigitalSignature,
			DigitalSignature,
			LengthOfImageData,
			ImageData
		}

		private VariableFieldData imageData;

		/// <summary>
		/// The image: embedded in the file (Offset) or, once moved, a file of its own.
		/// </summary>
		public VariableFieldData ImageData
		{
			get { return imageData; }
		}

		public Record52(StandardsVersion _version)
			: base(_version, 52)
		{
			imageData = new VariableFieldData(GetFieldData((int)fieldPositionLookup.ImageData), GetFieldData((int)fieldPositionLookup.LengthOfImageData), ".tif");
		}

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
			SetValidator((int)fieldPositionLookup.BundleBusinessDate, Validator.IsValid_Date);
		}

		/// <summary>
		/// The image data offset is where it starts in the file, after the fields before it.
		/// </summary>
		public override void Load(byte[] recordBytes, bool ebcdic, long baseOffset, x9File file)
		{
			base.Load(recordBytes, ebcdic, baseOffset, file);
			long pos = baseOffset;
			for (int i = 0; i < (int)fieldPositionLookup.ImageData; i++)
				pos += this[i].Text.Length;
			imageData.Offset = pos;
		}
	}
}
