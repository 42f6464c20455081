/*
 * Parses rule text into a Rule and matches it against lists of records from a built file, then
 * checks single validators and the date function. In a rule term such as 10,2="01", the number
 * after the comma is a 1-based field number, not a character offset. ParseRule replaces any rule
 * parsed before on the same Rule.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using x9View;
using Xunit;

namespace x9View.Tests
{
	public class RuleTests
	{
		[Fact]
		public void Rule_MatchesCashLetterRecords()
		{
			ParseContext pc;
			AnalyzeContext ac;
			x9File file = X9Writer.Open(X9Writer.Write(X9Writer.Build(new long[] { 1000, 2500 })), out pc, out ac);
			x9CashLetter cl = file.CashLetters[0];
			var records = new List<BaseRecord> { cl.Header, cl.Control };
			var rule = new Rule();

			// Field 4 of the 90 is the debit total of 3500; the three results place it above 1000,
			// not above 3500 and below 4000.
			Assert.True(rule.ParseRule("10,2=\"01\" & 90,4>1000"));
			Assert.True(rule.IsMatch(records));
			Assert.True(rule.ParseRule("10,2=\"01\" & 90,4>3500"));
			Assert.False(rule.IsMatch(records));
			Assert.True(rule.ParseRule("(10,2=\"03\") | 90,4<4000"));
			Assert.True(rule.IsMatch(records));
			Assert.True(rule.ParseRule("10,2=\"03\" | (90,4<4000)"));
			Assert.True(rule.IsMatch(records));

			var checks = file.Items.Cast<x9Item>().Select(i => i.Header).ToList();
			// Field 7 of a 25 is the amount and field 15 the trailing archive type "B". The list
			// holds the 1000 check first and the 2500 check second.
			Assert.True(rule.ParseRule("25[n],7=2500 & 25,7=1000 & 25,15=\"B\""));
			Assert.True(rule.IsMatch(checks));
			file.Close();
		}

		[Fact]
		public void Rule_NegationTakesTheExpressionAfterIt()
		{
			var rule = new Rule();
			// One Rule is reused for both files, reparsed before each match.
			foreach (string id in new[] { "CL000001", "CL000002" })
			{
				ParseContext pc;
				AnalyzeContext ac;
				x9File file = X9Writer.Open(X9Writer.Write(X9Writer.Set(X9Writer.Build(new long[] { 1000 }), "10", 44, id)), out pc, out ac);
				var records = new List<BaseRecord> { file.CashLetters[0].Header };
				bool other = id != "CL000002";

				Assert.True(rule.ParseRule("~(10,10=\"CL000002\")"));
				Assert.Equal(other, rule.IsMatch(records));
				Assert.True(rule.ParseRule("10,2=\"01\" & ~(10,10=\"CL000002\")"));
				Assert.Equal(other, rule.IsMatch(records));
				// Negation binds before '&': (~a) & false never matches.
				Assert.True(rule.ParseRule("~10,10=\"CL000002\" & 10,2=\"03\""));
				Assert.False(rule.IsMatch(records));
				file.Close();
			}
		}

		/// <summary>
		/// The rows cover a lone "~", an unclosed quote or parenthesis, a stray ")", a missing
		/// field or record type, a trailing "&amp;", an unknown operator and an index other than n.
		/// </summary>
		[Theory]
		[InlineData("~")]
		[InlineData("10,2=\"01")]
		[InlineData("(10,2=\"01\"")]
		[InlineData(")")]
		[InlineData("10,=1")]
		[InlineData("=1")]
		[InlineData("10,2=\"01\" &")]
		[InlineData("10,2!1")]
		[InlineData("10[x],2=1")]
		public void Rule_Malformed_ThrowsFormatException(string rule)
		{
			Assert.Throws<FormatException>(() => new Rule().ParseRule(rule));
		}

		[Fact]
		public void Validators_CheckPatternsWarningsAndFunctions()
		{
			// 2024 is a leap year and 2023 is not, so only the first February 29 is valid.
			Assert.Equal(eObjectState.Valid, Validator.IsValid_Date.Check(null, "20240229"));
			Assert.Equal(eObjectState.Error, Validator.IsValid_Date.Check(null, "20230229"));
			Assert.Equal(eObjectState.Valid, Validator.IsValid_Version_937.Check(null, "03"));
			// For the 937 version field "03" passes, "13" warns and "20" fails.
			Assert.Equal(eObjectState.Warning, Validator.IsValid_Version_937.Check(null, "13"));
			Assert.Equal(eObjectState.Error, Validator.IsValid_Version_937.Check(null, "20"));
			// The ninth digit is the routing check digit, and changing it from 0 to 1 makes the
			// number fail.
			Assert.Equal(eObjectState.Valid, Validator.IsValid_TTTTAAAAC.Check(null, "123456780"));
			Assert.Equal(eObjectState.Error, Validator.IsValid_TTTTAAAAC.Check(null, "123456781"));
			Assert.Equal(eObjectState.Valid, Validator.IsValid_TTTTAAAAC_or_TTTTT_FFF.Check(null, "12345-678"));
			Assert.Equal(eObjectState.Valid, Validator.IsValid_RoutingNumber_US.Check(null, " 12345678"));
			Assert.Equal(eObjectState.Error, Validator.IsValidDate("19921231", 0, 0));
			// With limits 5 and 5, a date ten days ahead is an error.
			Assert.Equal(eObjectState.Error, Validator.IsValidDate(DateTime.Now.AddDays(10).ToString("yyyyMMdd"), 5, 5));
		}
	}
}
