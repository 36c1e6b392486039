/*
 * Tests the query builder end to end through Browser and expects the host running at Browser.Host
 * with the demo customer data behind it. Each test opens Default.aspx fresh in a new cookie
 * session, so no state carries over between tests. It then posts the wizard's buttons and fields
 * and checks the SQL shown, the MsgBox.aspx popups, the result grid, and the exported .xls and
 * Word files. A popup is reached by posting its button on the page, checking that the reply
 * scripts window.open, and then fetching the popup in the same session.
 */
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using Xunit;

namespace AdHocSharp.Tests
{
	/// <summary>Part 001: the query builder over the demo data, its popup, grid, Excel and Word output.</summary>
	public class Part001Tests
	{
		/// <summary>
		/// The statement Load Sample Query is expected to produce: female customers with purchases
		/// over 300, ordered by last name and then first name.
		/// </summary>
		public const string SampleSql = "SELECT [LName], [FName], [Sex], [PurchaseAmt] FROM [Temp] WHERE (([Sex] = 'Female') AND ([PurchaseAmt] > 300)) ORDER BY [LName], [FName]";

		private static Browser Open()
		{
			return new Browser().Get(Browser.Host + "/001_AdHocSharp/Default.aspx");
		}

		/// <summary>Loads the sample query and goes to the builder's page 3.</summary>
		private static Browser SampleOnPage3()
		{
			// Two Next > posts move from page 1 past the conditions page to page 3, where the
			// statement, Excel and Word buttons appear.
			return Open().Post("cmdOut7", "Load Sample Query").Post("ahMain", "Next >").Post("ahMain", "Next >");
		}

		/// <summary>Clicks button, checks that the popup opens, and returns the popup.</summary>
		public static Browser Click(Browser page, string button, string text)
		{
			// The post goes through page itself, so page now holds the reply with the window.open
			// script, while the popup is a separate Browser sharing its cookies.
			page.Post(button, text);
			Assert.Contains("window.open(\"MsgBox.aspx\"", page.Html);
			return page.Popup("MsgBox.aspx");
		}

		[Fact]
		public void DefaultShowsTheFieldsByDisplayNameInOrder()
		{
			// Each label is the text right after an ahMain$fields input, so this checks the
			// display names and their order, not the column names posted as values.
			string[] labels = Regex.Matches(Open().Html, @"ahMain\$fields"" value=""[^""]*"" />([^<]*)<").Cast<Match>().Select(m => m.Groups[1].Value).ToArray();
			Assert.Equal(new[] { "First Name", "Last Name", "Gender", "Purchase Date", "Purchase Amount", "First Purchase Date" }, labels);
		}

		[Fact]
		public void ShowSqlAndHideSql()
		{
			Browser b = Open().Post("cmdShow", "Show SQL");
			Assert.Equal("SELECT * FROM [Temp]", b.Text("ahMain_sql"));
			Assert.DoesNotContain("ahMain_sql", b.Post("cmdHide", "Hide SQL").Html);
		}

		[Fact]
		public void StatementButtonsShowOnPage3AndOpenThePopupWithTheQueryChosen()
		{
			// Selects LName and FName and moves to page 2, the conditions page, where no statement
			// buttons exist yet.
			Browser b = Open().Post("ahMain$fields", "LName", "ahMain$fields", "FName", "ahMain", "Next >");
			Assert.DoesNotContain("cmdOut1", b.Html);
			b.Post("ahMain$field", "Sex", "ahMain$operator", "=", "ahMain$value", "Female", "ahMain", "Add Condition");
			b.Post("ahMain$field", "PurchaseAmt", "ahMain$operator", ">", "ahMain$value", "300", "ahMain", "Add Condition");
			b.Post("ahMain", "Next >");
			b.Post("ahMain$sortfield", "LName", "ahMain", "Add Sort");
			b.Post("ahMain$sortfield", "FName", "ahMain$direction", "DESC", "ahMain", "Add Sort");
			// Each row holds the button name, its caption, the popup's label and the popup's text.
			// DESC was chosen only for FName, so LName keeps the default ascending order.
			string[,] expected = {
				{ "cmdOut1", "Select", "Select Statement:", "SELECT [LName], [FName] FROM [Temp]" },
				{ "cmdOut2", "Where", "Where Statement:", "WHERE (([Sex] = 'Female') AND ([PurchaseAmt] > 300))" },
				{ "cmdOut3", "Order By", "Order By Statement:", "ORDER BY [LName], [FName] DESC" },
				{ "cmdOut4", "Row Filter", "Row Filter Statement:", "(([Sex] = 'Female') AND ([PurchaseAmt] > 300))" },
				{ "cmdOut5", "Full SQL", "Full SQL Statement:", "SELECT [LName], [FName] FROM [Temp] WHERE (([Sex] = 'Female') AND ([PurchaseAmt] > 300)) ORDER BY [LName], [FName] DESC" },
				{ "cmdOut6", "Human-Readable Where", "Human-Readable Where Statement:", "Gender is equal to 'Female' and Purchase Amount is greater than 300" } };
			for (int i = 0; i < expected.GetLength(0); i++)
			{
				Browser popup = Click(b, expected[i, 0], expected[i, 1]);
				Assert.Equal(expected[i, 2], popup.Text("lblMsg1"));
				Assert.Equal(expected[i, 3], popup.Text("txtMsg1"));
			}
		}

		[Fact]
		public void AnEmptyStatementSaysSoAndClosesThePopup()
		{
			// With no condition added, page 3 still offers Where, and the popup replies with a
			// script that alerts and closes itself instead of showing a statement.
			Browser popup = Click(Open().Post("ahMain", "Next >").Post("ahMain", "Next >"), "cmdOut2", "Where");
			Assert.Contains("alert(\"The where statement is empty.\");self.close();", popup.Html);
		}

		[Fact]
		public void SampleQueryLoadsAndItsStatementComesBack()
		{
			Browser b = Open().Post("cmdOut7", "Load Sample Query").Post("cmdShow", "Show SQL");
			Assert.Equal(SampleSql, b.Text("ahMain_sql"));
		}

		[Fact]
		public void FinishShowsTheMatchingRowsInTheGrid()
		{
			Browser b = SampleOnPage3().Post("ahMain", "Finish");
			Assert.EndsWith("/Output.aspx", b.Url.AbsolutePath);
			// Cells come in document order: the header row of column names first, then four
			// matching rows of four cells, with amounts shown to two decimals.
			string[] cells = Regex.Matches(b.Html, "<td>([^<]*)</td>").Cast<Match>().Select(m => m.Groups[1].Value).ToArray();
			Assert.Equal(new[] { "LName", "FName", "Sex", "PurchaseAmt",
				"Adams", "Barbara", "Female", "455.60", "Adams", "Mary", "Female", "412.50",
				"Evans", "Susan", "Female", "301.25", "Irwin", "Patricia", "Female", "980.00" }, cells);
		}

		[Fact]
		public void OrLikeDatesAndQuotesReachTheFilterAndTheRows()
		{
			Browser b = Open().Post("ahMain", "Next >");
			b.Post("ahMain$field", "LName", "ahMain$operator", "LIKE", "ahMain$value", "A%", "ahMain", "Add Condition");
			// A date is entered as yyyy-MM-dd text; the SQL keeps it as a quoted string, while the
			// row filter expects the #MM/dd/yyyy HH:mm:ss# literal that DataView filters use.
			b.Post("ahMain$join", "OR", "ahMain$field", "dtPurchase", "ahMain$operator", ">", "ahMain$value", "2004-06-01", "ahMain", "Add Condition");
			// The apostrophe in D'Arcy must come out doubled in both the SQL and the row filter.
			b.Post("ahMain$join", "OR", "ahMain$field", "FName", "ahMain$operator", "=", "ahMain$value", "D'Arcy", "ahMain", "Add Condition");
			b.Post("cmdShow", "Show SQL");
			Assert.Equal("SELECT * FROM [Temp] WHERE (([LName] LIKE 'A%') OR ([dtPurchase] > '2004-06-01') OR ([FName] = 'D''Arcy'))", b.Text("ahMain_sql"));
			b.Post("ahMain", "Next >").Post("ahMain", "Next >");
			Assert.Equal("(([LName] LIKE 'A%') OR ([dtPurchase] > #06/01/2004 00:00:00#) OR ([FName] = 'D''Arcy'))", Click(b, "cmdOut4", "Row Filter").Text("txtMsg1"));
			b.Post("ahMain", "Finish");
			// Takes the second cell of every row; with all columns selected, that is LName, and
			// the header row contributes the column name first.
			string[] names = Regex.Matches(b.Html, "<tr>\\s*<td>[^<]*</td><td>([^<]*)</td>").Cast<Match>().Select(m => m.Groups[1].Value).ToArray();
			Assert.Equal(new[] { "LName", "Adams", "Hughes", "Lewis", "Adams", "Nelson" }, names);
		}

		[Fact]
		public void AValueThatDoesNotFitTheFieldIsRefused()
		{
			Browser b = Open().Post("ahMain", "Next >");
			b.Post("ahMain$field", "PurchaseAmt", "ahMain$operator", ">", "ahMain$value", "lots", "ahMain", "Add Condition");
			// A refused value adds no condition, so the statement stays the bare SELECT.
			Assert.Equal("'lots' is not a valid value for Purchase Amount.", b.Text("ahMain_message"));
			Assert.Equal("SELECT * FROM [Temp]", b.Post("cmdShow", "Show SQL").Text("ahMain_sql"));
		}

		[Fact]
		public void ExcelPopupPostsBackAndAnswersTheFilteredRowsAsXls()
		{
			Browser popup = Click(SampleOnPage3(), "cmdOut8", "Excel");
			// The popup page submits its own form after five seconds; the test posts that form at
			// once instead of waiting.
			Assert.Contains("setTimeout(function(){document.forms[0].submit();},5000);", popup.Html);
			popup.Post();
			Assert.Equal("application/msexcel", popup.ContentType);
			Assert.Contains("YourFile.xls", popup.Disposition);
			// LastRowNum 4 means a header row plus four data rows, the same four as in the grid,
			// and 980 is the last row's amount.
			ISheet sheet = new HSSFWorkbook(new MemoryStream(popup.Body)).GetSheet("Export from AdHoc");
			Assert.Equal(new[] { "LName", "FName", "Sex", "PurchaseAmt" }, sheet.GetRow(0).Cells.Select(c => c.StringCellValue));
			Assert.Equal(4, sheet.LastRowNum);
			Assert.Equal("Barbara", sheet.GetRow(1).GetCell(1).StringCellValue);
			Assert.Equal(980.0, sheet.GetRow(4).GetCell(3).NumericCellValue);
		}

		[Fact]
		public void WordPopupPostsBackAndAnswersTheTemplateMergedPerRow()
		{
			Browser popup = Click(SampleOnPage3(), "cmdOut9", "Word");
			popup.Post();
			Assert.Equal("application/msword", popup.ContentType);
			Assert.Contains("YourFile.doc", popup.Disposition);
			Assert.StartsWith("{\\rtf1", popup.Html);
			// One customer line per grid row, in the grid's order, since the template body is
			// repeated for each row.
			Assert.Equal(new[] { "Barbara Adams", "Mary Adams", "Susan Evans", "Patricia Irwin" },
				Regex.Matches(popup.Html, @"Customer: (\w+ \w+) \(Female\)").Cast<Match>().Select(m => m.Groups[1].Value));
			// The text after "on" is expected to be empty, as a field with no matching column
			// among the four selected would be, and no merge field may be left in the document.
			Assert.Contains("Purchase of 980.00 on ;", popup.Html);
			Assert.DoesNotContain("MERGEFIELD", popup.Html);
		}
	}
}
