/*
 * Runs the file jobs end to end on files written by X9Writer: open with parse and analyze, then
 * delete, restore or edit items, save, pick and read image bytes. Each test closes every x9File it
 * opens. Positions in log items are printed through LogColumn as cash letter, bundle, item, record
 * index, record type and field.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using x9View;
using Xunit;

namespace x9View.Tests
{
	/// <summary>
	/// The jobs on X9 files: parse, analyze, edit, save, pick and image data.
	/// </summary>
	public class FileTests
	{
		/// <summary>
		/// The order here is the order of the printed position string.
		/// </summary>
		static readonly Guid[] Columns = { LogColumn.m_guidCashLetter, LogColumn.m_guidBundle, LogColumn.m_guidItem,
			LogColumn.m_guidRecIndex, LogColumn.m_guidRecType, LogColumn.m_guidField };

		/// <summary>
		/// The position columns as the example prints them: CL|bundle|item (absolute)|record|type|field.
		/// </summary>
		static string Where(AnalyzeLogItem l)
		{
			return string.Join("|", Columns.Select(g => LogColumn.GetText(l, g, true)));
		}

		/// <summary>
		/// Opens and analyzes with Normal_937 and discards both logs.
		/// </summary>
		static x9File Open(List<string> recs, bool ebcdic = false)
		{
			ParseContext pc;
			AnalyzeContext ac;
			return X9Writer.Open(X9Writer.Write(recs, ebcdic), out pc, out ac);
		}

		/// <summary>
		/// Runs once in ASCII and once in EBCDIC. One check gives two views, so two checks give 4
		/// images. The 16 records are 01, 10, 20, two 25s with four view records each, then 70, 90
		/// and 99.
		/// </summary>
		[Theory]
		[InlineData(false)]
		[InlineData(true)]
		public void Parse_CleanFile_BuildsTreeAndTotals_AnalyzeLogsNothing(bool ebcdic)
		{
			ParseContext pc;
			AnalyzeContext ac;
			x9File file = X9Writer.Open(X9Writer.Write(X9Writer.Build(new long[] { 1000, 2500 }), ebcdic), out pc, out ac);

			Assert.Empty(pc.LogItems);
			Assert.Empty(ac.LogItems);
			x9Bundle bundle = file.CashLetters.Single().Bundles.Single();
			// An item's ID is the 15-digit sequence number written into its 25 record.
			Assert.Equal(new[] { "000000000000001", "000000000000002" }, file.Items.Cast<x9Item>().Select(i => i.ID));
			Assert.Equal(2, bundle.ItemCount.CalculatedValue);
			Assert.Equal(4, bundle.ImageCount.CalculatedValue);
			Assert.Equal(3500, file.TotalAmount.CalculatedValue);
			Assert.Equal(16, file.RecordCount.CalculatedValue);
			file.Close();
		}

		/// <summary>
		/// Removing a record leaves the calculated record count at 11, the count of the untouched
		/// one-check file. Parsing therefore counts the record it puts in the removed one's place.
		/// </summary>
		[Theory]
		[InlineData("70", "90")]
		[InlineData("20", null)]
		[InlineData("99", null)]
		[InlineData("50", null)]
		public void Parse_MissingRecords_AreGeneratedAndLogged(string missing1, string missing2)
		{
			var recs = X9Writer.Build(new long[] { 1000 });
			// A null second type is skipped, so most rows remove a single record.
			var missing = new[] { missing1, missing2 }.Where(t => t != null).ToArray();
			foreach (string t in missing)
				recs.RemoveAt(X9Writer.Find(recs, t));
			ParseContext pc;
			AnalyzeContext ac;
			x9File file = X9Writer.Open(X9Writer.Write(recs), out pc, out ac);

			Assert.All(pc.LogItems, l => Assert.Equal("MissingRecord", l.Message));
			// The record number prints as the two-digit type, so the MissingRecord items follow
			// the order of removal.
			Assert.Equal(missing, pc.LogItems.Select(l => l.RecordNumber.ToString("00")));
			Assert.DoesNotContain(ac.LogItems, l => l.Message.StartsWith("CalculatedValue"));
			Assert.Equal(1000, file.TotalAmount.CalculatedValue);
			Assert.Equal(11, file.RecordCount.CalculatedValue);
			file.Close();
		}

		/// <summary>
		/// Offset 22 of the 20 is its date, and month 13 is invalid. Offset 26 of the second 25 is
		/// the routing check digit. Offset 6 of the 70 is the debit total. Record indexes count
		/// from 01 as 1, so the second check is 9 and the 70 is 14.
		/// </summary>
		[Fact]
		public void Analyze_LogsBadDateWrongTotalAndBadCheckDigit_WithPositions()
		{
			var recs = X9Writer.Build(new long[] { 1000, 2500 });
			X9Writer.Set(recs, "20", 22, "20241345");
			X9Writer.Set(recs, "25", 26, "1", 2);
			X9Writer.Set(recs, "70", 6, "000000009999");
			ParseContext pc;
			AnalyzeContext ac;
			X9Writer.Open(X9Writer.Write(recs), out pc, out ac).Close();

			Assert.Equal(new[] {
				"UnexpectedData: 20241345 @ 1|1||3|20|5",
				"BadCheckDigit: 1 @ 1|1|2  (2)|9|25|5",
				"CalculatedValue_TotalAmountInBundle: 3500 @ 1|1||14|70|3" },
				ac.LogItems.Select(l => l.Message + " @ " + Where(l)));
			// ECE carries the item's sequence number.
			Assert.Equal("000000000000002", ac.LogItems[1].ECE);
			Assert.NotEmpty(ac.LogItems[1].szAmount);
		}

		[Fact]
		public void DeleteAndRestoreItem_MovesTotals()
		{
			x9File file = Open(X9Writer.Build(new long[] { 1000, 2500 }));
			x9Bundle bundle = file.CashLetters[0].Bundles[0];
			x9Item item = (x9Item)file.Items[1];

			item.IsDeleted = true;
			Assert.True(file.IsModified);
			// Deleting a check removes its 25 and four view records from the record count (16 -
			// 5). It also removes its 2 images and its 1000 from every level.
			Assert.Equal(new long[] { 1, 2, 1000, 1, 1000, 16 - 5 },
				new long[] { bundle.ItemCount.CalculatedValue, bundle.ImageCount.CalculatedValue, bundle.TotalAmount.CalculatedValue,
					file.ItemCount.CalculatedValue, file.TotalAmount.CalculatedValue, file.RecordCount.CalculatedValue });

			item.IsDeleted = false;
			Assert.Equal(new long[] { 2, 4, 3500, 2, 3500, 16 },
				new long[] { bundle.ItemCount.CalculatedValue, bundle.ImageCount.CalculatedValue, bundle.TotalAmount.CalculatedValue,
					file.ItemCount.CalculatedValue, file.TotalAmount.CalculatedValue, file.RecordCount.CalculatedValue });
			file.Close();
		}

		[Fact]
		public void Parse_TwoCreditsInARowWithoutViews_AreSeparateItems()
		{
			var recs = X9Writer.Build(new long[] { 1000 }, new long[] { 700, 300 });
			// All 50 and 52 views are dropped, so each item is a single record.
			recs.RemoveAll(r => r.StartsWith("50") || r.StartsWith("52"));
			string check = recs[X9Writer.Find(recs, "25")];
			recs.Remove(check);
			// The 70 is looked up after the check is removed, so the index fits the shortened
			// list, and the check lands after both credits.
			recs.Insert(X9Writer.Find(recs, "70"), check);
			x9File file = Open(recs);

			// Items are listed in file order, so the check, though numbered 1, comes last.
			Assert.Equal(new[] { "000000000000002", "000000000000003", "000000000000001" }, file.Items.Cast<x9Item>().Select(i => i.ID));
			Assert.Equal(3, file.CashLetters[0].Bundles[0].ItemCount.CalculatedValue);
			file.Close();
		}

		[Fact]
		public void DeleteAndRestoreZeroAmountCredit_MovesItemCounts()
		{
			// A credit of zero still counts as an item at the bundle, cash letter and file levels.
			x9File file = Open(X9Writer.Build(new long[] { 1000 }, new long[] { 0 }));
			x9CashLetter cl = file.CashLetters[0];
			x9CreditItem credit = file.Items.OfType<x9CreditItem>().Single();

			credit.IsDeleted = true;
			Assert.Equal(new[] { 1, 1, 1 }, new[] { cl.Bundles[0].ItemCount.CalculatedValue, cl.ItemCount.CalculatedValue, file.ItemCount.CalculatedValue });
			credit.IsDeleted = false;
			Assert.Equal(new[] { 2, 2, 2 }, new[] { cl.Bundles[0].ItemCount.CalculatedValue, cl.ItemCount.CalculatedValue, file.ItemCount.CalculatedValue });
			file.Close();
		}

		[Fact]
		public void Open_CancelledAtTheFirstProgressCall_Throws()
		{
			int calls = 0;
			// The callback cancels on its first call; the test expects Open to throw and never to
			// call it again.
			var pc = new ParseContext((int percent, int records, object user, out bool cancel) => cancel = ++calls == 1, null);
			var file = new x9File(StandardsVersion.Normal_937);

			Assert.Throws<CancelException>(() => file.Open(X9Writer.Write(X9Writer.Build(new long[] { 1000, 2500 })), pc));
			Assert.Equal(1, calls);
			file.Close();
		}

		[Fact]
		public void UpdateCreditItemAmount_MovesCreditTotals_AndAnalyzeSeesControlsDisagree()
		{
			ParseContext pc;
			AnalyzeContext ac;
			x9File file = X9Writer.Open(X9Writer.Write(X9Writer.Build(new long[] { 1000 }, new long[] { 700 }, true)),
				out pc, out ac, StandardsVersion.Normal_180);
			Assert.Empty(ac.LogItems);
			x9CreditItem credit = file.Items.OfType<x9CreditItem>().Single();

			// Header is indexed by the record's field position enum.
			credit.Header[(int)Record61.fieldPositionLookup.ItemAmount].Text = "900";
			credit.Header[(int)Record61.fieldPositionLookup.RecordUsageIndicator].Text = "4";
			credit.DoUpdate();

			Assert.Equal(900, file.CashLetters[0].Bundles[0].CreditAmount.CalculatedValue);
			Assert.Equal(900, file.CashLetters[0].CreditAmount.CalculatedValue);
			Assert.Equal(new[] { 1, 1 }, new[] { file.CashLetters[0].Bundles[0].CreditItems.CalculatedValue, file.CashLetters[0].Bundles[0].DebitItems.CalculatedValue });
			// The file total stays 1000, the check's amount, while the credit totals follow the
			// 900.
			Assert.Equal(1000, file.TotalAmount.CalculatedValue);
			Assert.True(credit.IsModified);
			// Analyzing again with a new context compares the changed credit totals with the 70
			// and 90, which still state 700.
			ac = new AnalyzeContext();
			file.Analyze(ac, true);
			Assert.Equal(new[] { "CalculatedValue_CreditAmountInBundle: 900", "CalculatedValue_CreditAmountInCashLetter: 900" },
				ac.LogItems.Select(l => l.Message));
			file.Close();
		}

		/// <summary>
		/// Saves to a new temporary path and reopens it with a fresh analyze, so ac holds the saved
		/// file's log.
		/// </summary>
		static x9File SaveAndOpen(x9File file, SaveContext sc, out AnalyzeContext ac)
		{
			string path = X9Writer.NewPath();
			file.Save(path, sc);
			ParseContext pc;
			return X9Writer.Open(path, out pc, out ac);
		}

		[Fact]
		public void Save_All_OnlySelected_AndWithUpdatedTotals_ReadBack()
		{
			// The source is EBCDIC, and the first save is expected to copy it byte for byte.
			string src = X9Writer.Write(X9Writer.Build(new long[] { 1000, 2500, 4000 }), true);
			ParseContext pc;
			AnalyzeContext ac;
			x9File file = X9Writer.Open(src, out pc, out ac);

			x9File all = SaveAndOpen(file, new SaveContext(), out ac);
			Assert.Equal(File.ReadAllBytes(src), File.ReadAllBytes(all.FileName));
			all.Close();

			((x9Item)file.Items[1]).IsSelected = true;
			// Only the selected second item, of 2500, is written.
			x9File sel = SaveAndOpen(file, new SaveContext { OnlySelected = true }, out ac);
			Assert.Equal(2500, sel.Items.Cast<x9Item>().Single().AmountValue);
			sel.Close();

			((x9Item)file.Items[0]).IsDeleted = true;
			// Without UpdateTotals the control records keep stating 7500, so reopening logs the
			// file total.
			x9File stale = SaveAndOpen(file, new SaveContext(), out ac);
			Assert.Contains(ac.LogItems, l => l.Message.StartsWith("CalculatedValue_TotalAmountInFile"));
			stale.Close();
			// With UpdateTotals the totals are rewritten to match the remaining 2500 + 4000 =
			// 6500.
			x9File updated = SaveAndOpen(file, new SaveContext { UpdateTotals = true }, out ac);
			Assert.Empty(ac.LogItems);
			Assert.Equal(6500, updated.TotalAmount.CalculatedValue);
			updated.Close();
			file.Close();
		}

		[Fact]
		public void Save_OntoTheOpenFileIsRefusedOrWhole_AndOntoALongerFileReplacesIt()
		{
			string src = X9Writer.Write(X9Writer.Build(new long[] { 1000 }));
			byte[] before = File.ReadAllBytes(src);
			ParseContext pc;
			AnalyzeContext ac;
			x9File file = X9Writer.Open(src, out pc, out ac);

			// Saving onto the file that is open may throw IOException, but either way its bytes
			// stay as they were.
			try { file.Save(src, new SaveContext()); } catch (IOException) { }
			Assert.Equal(before, File.ReadAllBytes(src));
			string longer = X9Writer.Write(X9Writer.Build(new long[] { 1000, 2500, 4000 }));
			// The target holds three checks and is longer, so matching bytes show that its tail is
			// not left behind.
			file.Save(longer, new SaveContext());
			Assert.Equal(before, File.ReadAllBytes(longer));
			file.Close();
		}

		[Fact]
		public void Parse_BoxSummary_TakesTheBundlesBeforeIt_AndSavesBackUnchanged()
		{
			var recs = X9Writer.Build(new long[] { 1000 });
			recs.Insert(X9Writer.Find(recs, "90"), "75011000015001000100000001" + "00000000001000".PadRight(54));
			string src = X9Writer.Write(recs);
			x9File file = Open(recs);
			string saved = X9Writer.NewPath();

			file.Save(saved, new SaveContext());

			// After a 75 record is inserted before the 90, the cash letter's Bundles list is
			// empty, yet saving still gives the same bytes.
			Assert.Empty(file.CashLetters[0].Bundles);
			Assert.Equal(File.ReadAllBytes(src), File.ReadAllBytes(saved));
			file.Close();
		}

		[Fact]
		public void PickItem_LogsPickListMessageAtTheItem()
		{
			x9File file = Open(X9Writer.Build(new long[] { 1000, 2500 }));
			var ac = new AnalyzeContext();
			// Bundle and item are 1-based numbers passed by ref. The log item lands on the second
			// check, record 9, with an empty field column.
			int bundle = 1, item = 2;

			Assert.True(file.CashLetters[0].ExecutePickItem(ac, ref bundle, ref item, 42, false));
			Assert.Equal("PickListMessage: 42 @ 1|1|2  (2)|9|25|", ac.LogItems.Select(l => l.Message + " @ " + Where(l)).Single());
			file.Close();
		}

		[Fact]
		public void ImageData_ReadsEmbeddedBytesOfEachView()
		{
			x9File file = Open(X9Writer.Build(new long[] { 1000 }), true);
			var views = ((x9Item)file.Items[0]).Checks.Cast<x9CheckView>().ToList();

			// Front and Back follow the side digit, 0 then 1, written into each 50 record.
			Assert.Equal("Front,Back", string.Join(",", views.Select(v => v.Side)));
			// The view's image is the bytes written after its 52 record, and its size is the
			// stated length.
			Assert.Equal(X9Writer.Image.Length, views[1].ImageSize);
			Assert.True(views[1].ImageData.IsEmbedded);
			Assert.Equal(X9Writer.Image, views[1].ImageData.Data);
			file.Close();
		}
	}
}
