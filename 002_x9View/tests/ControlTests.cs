/*
 * Builds small files with X9Writer, overwrites one field, then opens and analyzes each under a
 * chosen standards version. It checks which analyze log items name a 70, 90 or 99 record and which
 * field index. The parse log is dropped and only the analyze log is read, after the file is
 * closed.
 */
using System;
using System.Linq;
using x9View;
using Xunit;

namespace x9View.Tests
{
	/// <summary>
	/// Totals against the control records, the standards' layouts and validators of the 70 and 90
	/// records, and the validation levels.
	/// </summary>
	public class ControlTests
	{
		/// <summary>
		/// Writes the records to a new temporary file, opens and analyzes it, then closes it before
		/// returning. The analyze log stays readable after Close.
		/// </summary>
		static AnalyzeContext Analyze(System.Collections.Generic.List<string> recs, StandardsVersion version)
		{
			ParseContext pc;
			AnalyzeContext ac;
			X9Writer.Open(X9Writer.Write(recs), out pc, out ac, version).Close();
			return ac;
		}

		/// <summary>
		/// Positions are 0-based character offsets. In the first row, the 70 holds a 4-digit item
		/// count at offset 2, so "0009" states 9 where the two checks give 2, and this is logged at
		/// field index 1. The 99 record count at offset 8 should be 16, and its amount at offset 24
		/// should be 3500. Under UCD_Viewpointe a wrong 90 bundle count logs nothing.
		/// </summary>
		[Theory]
		[InlineData(StandardsVersion.Normal_937, "70", 2, "0009", "CalculatedValue_ItemsInBundle: 2", 1)]
		[InlineData(StandardsVersion.Normal_937, "90", 2, "000009", "CalculatedValue_BundlesInCashLetter: 1", 1)]
		[InlineData(StandardsVersion.Normal_937, "99", 8, "00000099", "CalculatedValue_RecordsInFile: 16", 2)]
		[InlineData(StandardsVersion.Normal_937, "99", 24, "0000000000000001", "CalculatedValue_TotalAmountInFile: 3500", 4)]
		[InlineData(StandardsVersion.UCD_Viewpointe, "90", 2, "000009", null, 0)]
		public void Totals_ControlFieldThatDisagrees_IsLogged(StandardsVersion version, string type, int pos, string value, string message, int field)
		{
			var ac = Analyze(X9Writer.Set(X9Writer.Build(new long[] { 1000, 2500 }), type, pos, value), version);

			// Single requires exactly one total message, so a second mismatch would fail the row
			// too.
			var logged = ac.LogItems.Where(l => l.Message.StartsWith("CalculatedValue")).ToList();
			if (message == null)
				Assert.Empty(logged);
			else
				Assert.Equal(message + " @ " + type + "/" + field, logged.Select(l => l.Message + " @ " + l.RecordNumber + "/" + l.FieldIndex).Single());
		}

		/// <summary>
		/// When for180 is set, the 01, 70 and 90 are written in the X9.180 layout; the 70 and 90
		/// log nothing only when the layout matches the version.
		/// </summary>
		[Theory]
		[InlineData(false, StandardsVersion.Normal_937, true)]
		[InlineData(true, StandardsVersion.Normal_180, true)]
		[InlineData(true, StandardsVersion.Normal_937, false)]
		[InlineData(false, StandardsVersion.Normal_180, false)]
		public void Standards_70And90Layouts_FitTheirOwnVersionOnly(bool for180, StandardsVersion version, bool clean)
		{
			var ac = Analyze(X9Writer.Build(new long[] { 1000 }, new long[] { 700 }, for180), version);

			Assert.Equal(clean, !ac.LogItems.Any(l => l.RecordNumber == 70 || l.RecordNumber == 90));
		}

		/// <summary>
		/// Offset 35 of a 937 70 is the blank tail after the image count: "USER" there is logged as
		/// field 5 only under Wachovia_937_with61. An untouched 180 file logs field 6 of its 90
		/// under Canadian_180.
		/// </summary>
		[Theory]
		[InlineData(StandardsVersion.Normal_937, false, "70", 35, "USER", -1)]
		[InlineData(StandardsVersion.Wachovia_937_with61, false, "70", 35, "USER", 5)]
		[InlineData(StandardsVersion.Normal_180, true, "90", 0, null, -1)]
		[InlineData(StandardsVersion.Canadian_180, true, "90", 0, null, 6)]
		public void Standards_70And90Validators_DifferByVersion(StandardsVersion version, bool for180, string type, int pos, string value, int field)
		{
			var recs = X9Writer.Build(new long[] { 1000 }, null, for180);
			if (value != null)
				X9Writer.Set(recs, type, pos, value);
			var ac = Analyze(recs, version);

			var logged = ac.LogItems.Where(l => l.RecordNumber.ToString() == type).Select(l => l.FieldIndex);
			Assert.Equal(field < 0 ? new int[0] : new[] { field }, logged);
		}

		/// <summary>
		/// Offset 30 of the 70 is the 5-digit image count: blanks pass, while "12X45" is logged
		/// under Normal_937 but not under UCD_FRB.
		/// </summary>
		[Theory]
		[InlineData(StandardsVersion.Normal_937, 2, "    ", true)]
		[InlineData(StandardsVersion.Normal_937, 30, "     ", false)]
		[InlineData(StandardsVersion.Normal_937, 30, "12X45", true)]
		[InlineData(StandardsVersion.UCD_FRB, 30, "12X45", false)]
		public void ValidationLevels_DecideWhether70FieldIsChecked(StandardsVersion version, int pos, string value, bool logged)
		{
			var ac = Analyze(X9Writer.Set(X9Writer.Build(new long[] { 1000 }), "70", pos, value), version);

			// Total messages are excluded, because a blank or wrong count also raises one.
			Assert.Equal(logged, ac.LogItems.Any(l => l.RecordNumber == 70 && !l.Message.StartsWith("CalculatedValue")));
		}
	}
}
