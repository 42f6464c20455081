using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using x9View;

namespace x9View.Tests
{
	/// <summary>
	/// Writes small X9 files for the tests: 01, one cash letter (10 ... 90) holding one bundle
	/// (20 ... 70) of checks (25) and credits (61), each with a front and a back view (50 + 52), and 99.
	/// The control records state the right totals; a test changes record text before writing.
	/// </summary>
	static class X9Writer
	{
		public const string Date = "20240115";
		public static readonly byte[] Image = { (byte)'I', (byte)'I', 42, 0, 8, 0, 0, 0, 0xF0, 0x40 };
		static readonly string dir = Path.Combine(Path.GetTempPath(), "x9View.Tests");

		/// <summary>
		/// The files of the previous run are removed.
		/// </summary>
		static X9Writer()
		{
			if (Directory.Exists(dir))
				Directory.Delete(dir, true);
			Directory.CreateDirectory(dir);
		}

		/// <summary>
		/// A new file name in the tests' temporary folder.
		/// </summary>
		public static string NewPath()
		{
			return Path.Combine(dir, Guid.NewGuid().ToString("N") + ".x9");
		}

		static string N(long v, int w) { return v.ToString().PadLeft(w, '0'); }
		static string A(string s, int w) { return s.PadRight(w); }

		/// <summary>
		/// The records of a file with checks of the given amounts and credits of the given
		/// amounts; the 01, 70 and 90 in the X9.180 layout when for180.
		/// </summary>
		public static List<string> Build(long[] checks, long[] credits = null, bool for180 = false)
		{
			credits = credits ?? new long[0];
			long debit = 0, credit = 0;
			var r = new List<string>();
			r.Add("01" + (for180 ? "20" : "03") + "T123456780011000015" + Date + "1200N" + A("DEST BANK", 18) + A("ORIGIN BANK", 18) + "AUS     ");
			r.Add("1001123456780011000015" + Date + Date + "1200IGCL000001" + A("JOHN DOE", 14) + "5551234567C   ");
			r.Add("2001123456780011000015" + Date + Date + A("B1", 10) + "000101011000015" + A("", 17));
			int seq = 0;
			foreach (long amount in checks)
			{
				r.Add("25" + A("", 16) + "123456780" + A("1234567890", 20) + N(amount, 10) + N(++seq, 15) + "G01Y000B");
				AddViews(r, seq);
				debit += amount;
			}
			foreach (long amount in credits)
			{
				r.Add("615" + A("", 16) + "123456780" + A("9876543210", 20) + N(amount, 14) + N(++seq, 15) + "G13  " + A("", 18));
				AddViews(r, seq);
				credit += amount;
			}
			int items = seq, images = 2 * seq;
			if (for180)
			{
				r.Add("70" + N(checks.Length, 4) + N(debit, 12) + N(debit, 12) + N(images, 5) + N(credits.Length, 4) + N(credit, 12) + A("", 29));
				r.Add("90" + N(1, 6) + N(checks.Length, 8) + N(debit, 14) + N(images, 9) + A("", 16) + Date + N(credits.Length, 8) + N(credit, 14));
			}
			else
			{
				r.Add("70" + N(items, 4) + N(debit, 12) + N(debit, 12) + N(images, 5) + A("", 45));
				r.Add("90" + N(1, 6) + N(items, 8) + N(debit, 14) + N(images, 9) + A("ECE BANK", 18) + Date + A("", 15));
			}
			r.Add("99" + N(1, 6) + N(r.Count + 1, 8) + N(items, 8) + N(debit, 16) + A("JOHN DOE", 14) + "5551234567" + A("", 16));
			return r;
		}

		static void AddViews(List<string> r, int seq)
		{
			for (int side = 0; side < 2; side++)
			{
				r.Add("501011000015" + Date + "0000" + N(Image.Length, 7) + side + "000" + A("", 21) + "0" + A("", 23));
				r.Add("52011000015" + Date + "01" + N(seq, 15) + A("", 65) + "000000000" + N(Image.Length, 7));
			}
		}

		/// <summary>
		/// Index in records of the n-th (1-based) record of the type.
		/// </summary>
		public static int Find(List<string> records, string type, int n = 1)
		{
			for (int i = 0; i < records.Count; i++)
				if (records[i].StartsWith(type) && --n == 0)
					return i;
			throw new ArgumentException("no record " + type);
		}

		/// <summary>
		/// Overwrites the text at the 0-based position of the n-th record of the type.
		/// </summary>
		public static List<string> Set(List<string> records, string type, int pos, string value, int n = 1)
		{
			int i = Find(records, type, n);
			records[i] = records[i].Substring(0, pos) + value + records[i].Substring(pos + value.Length);
			return records;
		}

		/// <summary>
		/// Writes the records to a new temporary file, each with its 4-byte big-endian length,
		/// in ASCII or EBCDIC; a 52 record is followed by the image bytes.
		/// </summary>
		public static string Write(List<string> records, bool ebcdic = false)
		{
			Encoding enc = ebcdic ? Encoding.GetEncoding(37) : Encoding.ASCII;
			string path = NewPath();
			using (var w = new BinaryWriter(File.Create(path)))
			{
				foreach (string rec in records)
				{
					byte[] b = enc.GetBytes(rec);
					int len = b.Length + (rec.StartsWith("52") ? Image.Length : 0);
					w.Write(new byte[] { (byte)(len >> 24), (byte)(len >> 16), (byte)(len >> 8), (byte)len });
					w.Write(b);
					if (rec.StartsWith("52"))
						w.Write(Image);
				}
			}
			return path;
		}

		/// <summary>
		/// Opens the file as the example does and analyzes it; the parse log is in pc.LogItems.
		/// </summary>
		public static x9File Open(string path, out ParseContext pc, out AnalyzeContext ac, StandardsVersion version = StandardsVersion.Normal_937)
		{
			var file = new x9File(version);
			pc = new ParseContext();
			file.Open(path, pc);
			ac = new AnalyzeContext();
			file.Analyze(ac, true);
			return file;
		}
	}
}
