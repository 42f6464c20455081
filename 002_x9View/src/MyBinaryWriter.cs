using System;
using System.IO;
using System.Text;

namespace x9View
{
	/// <summary>
	/// Writes records to an X9 file: each record as its 4-byte big-endian length and its fields in
	/// the file's code page (EBCDIC code page 037 or ASCII), image data copied from the source.
	/// </summary>
	public class MyBinaryWriter : BinaryWriter
	{
		// Both are one byte a character over all 256 values, so any data reads back unchanged.
		private static Encoding ebcdicEncoding = Encoding.GetEncoding(37);
		private static Encoding asciiEncoding = Encoding.GetEncoding(28591);

		private bool ebcdic;

		public MyBinaryWriter(Stream output, bool _ebcdic)
			: base(output)
		{
			ebcdic = _ebcdic;
		}

		public static string DecodeText(byte[] b, int start, int len, bool ebcdic)
		{
			return (ebcdic ? ebcdicEncoding : asciiEncoding).GetString(b, start, len);
		}

		public static byte[] EncodeText(string s, bool ebcdic)
		{
			return (ebcdic ? ebcdicEncoding : asciiEncoding).GetBytes(s);
		}

		/// <summary>
		/// Writes one record. The image data of a 52 comes from fsRead when it is embedded in the
		/// source file, else from the file its field names.
		/// </summary>
		public void WriteRecord(BaseRecord rec, Stream fsRead)
		{
			MemoryStream body = new MemoryStream();
			Record52 r52 = rec as Record52;
			for (int i = 0; i < rec.FieldCount; i++)
			{
				byte[] b;
				if (r52 != null && i == (int)Record52.fieldPositionLookup.ImageData)
					b = ReadImage(r52.ImageData, fsRead);
				else
					b = EncodeText(rec[i].Text, ebcdic);
				body.Write(b, 0, b.Length);
			}

			int n = (int)body.Length;
			Write(new byte[] { (byte)(n >> 24), (byte)(n >> 16), (byte)(n >> 8), (byte)n });
			Write(body.GetBuffer(), 0, n);
		}

		private static byte[] ReadImage(VariableFieldData image, Stream fsRead)
		{
			if (!image.IsValid)
				return new byte[0];
			if (!image.IsEmbedded)
				return image.Data ?? new byte[0];

			byte[] data = new byte[image.Length];
			fsRead.Position = image.Offset;
			int got = 0;
			while (got < data.Length)
			{
				int cb = fsRead.Read(data, got, data.Length - got);
				if (cb <= 0)
					break;
				got += cb;
			}
			return data;
		}
	}
}
