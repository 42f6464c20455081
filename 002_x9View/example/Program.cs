/*
 * Command-line example that opens the X9 file named by the first argument, parses it into a
 * ParseContext and analyzes it into a separate AnalyzeContext. It then prints both contexts'
 * messages as tab-separated rows, followed by the file's counts and total amount.
 */
using System;

namespace x9View.Example
{
	/// <summary>
	/// Opens an X9 file, parses and analyzes it, prints each log item's columns and the file totals.
	/// Usage: x9View.Example FILE [STANDARDS_VERSION] (default Normal_937).
	/// </summary>
	class Program
	{
		/// <summary>
		/// The column order must match the header row printed in Main, since each log item gives
		/// one tab-separated cell per entry.
		/// </summary>
		static readonly Guid[] columns =
		{
			LogColumn.m_guidCashLetter,
			LogColumn.m_guidBundle,
			LogColumn.m_guidItem,
			LogColumn.m_guidRecIndex,
			LogColumn.m_guidRecType,
			LogColumn.m_guidField,
			LogColumn.m_guidECE,
			LogColumn.m_guidAmount,
			LogColumn.m_guidDetails
		};

		static int Main(string[] args)
		{
			if (args.Length < 1)
			{
				Console.WriteLine("usage: x9View.Example FILE [STANDARDS_VERSION]");
				return 1;
			}
			StandardsVersion version = StandardsVersion.Normal_937;
			// The name is matched ignoring case, and a name that is not a StandardsVersion member
			// makes Enum.Parse throw.
			if (args.Length > 1)
				version = (StandardsVersion)Enum.Parse(typeof(StandardsVersion), args[1], true);

			x9File file = new x9File(version);
			ParseContext parseContext = new ParseContext();
			file.Open(args[0], parseContext);
			AnalyzeContext analyzeContext = new AnalyzeContext();
			file.Analyze(analyzeContext, true);

			Console.WriteLine("{0} ({1})", file.Name, version);
			Console.WriteLine("CL\tBundle\tItem\tRecord\tType\tField\tECE\tAmount\tDetails");
			// ParseContext derives from AnalyzeContext, so parse errors print through the same
			// method, ahead of the analysis messages.
			Print(parseContext);
			Print(analyzeContext);

			Console.WriteLine("cash letters {0}, records {1}, items {2}, total amount {3} {4}",
				file.CashLetterCount.CalculatedValue, file.RecordCount.CalculatedValue,
				file.ItemCount.CalculatedValue, file.TotalAmount.CalculatedValue, x9File.Currency);
			file.Close();
			return 0;
		}

		static void Print(AnalyzeContext ctx)
		{
			foreach (AnalyzeLogItem logItem in ctx.LogItems)
			{
				// There is one cell per column, so every row has as many cells as the header.
				string[] text = new string[columns.Length];
				for (int i = 0; i < columns.Length; i++)
					text[i] = LogColumn.GetText(logItem, columns[i], true);
				Console.WriteLine(string.Join("\t", text));
			}
		}
	}
}
