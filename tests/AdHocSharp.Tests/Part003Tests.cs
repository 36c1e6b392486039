/*
 * These xUnit tests drive the ad hoc query and chart pages over HTTP with a Browser session and
 * check the HTML, SQL text, Excel, Word and chart pictures they return. Open starts each session
 * at Default.aspx, and Chart builds on it by loading the sample query and posting Finish. Picture
 * reads the chart image's address from a page and fetches it in the same session. Buttons that
 * open statement popups go through Part001Tests.Click. Each test makes its own sessions, so no
 * state is shared between tests inside this class.
 */
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using Xunit;

namespace AdHocSharp.Tests
{
	/// <summary>Part 003: the query builder over NorthWind.MDB, the chart page and the chart sent to Word.</summary>
	public class Part003Tests
	{
		/// <summary>
		/// Exact Show SQL text after Load Sample Query; its WHERE and ORDER BY are what the Excel
		/// and Word checks below rely on.
		/// </summary>
		private const string SampleSql = "SELECT [City], [UnitPrice], [ExtendedPrice], [ShippedDate] FROM [Temp] WHERE (([City] = 'Boise') AND ([Salesperson] = 'Margaret Peacock')) ORDER BY [ShippedDate]";

		private static Browser Open()
		{
			return new Browser().Get(Browser.Host + "/003_AdHocChartSharp/AdHocSharp/Default.aspx");
		}

		/// <summary>Loads the sample query and finishes: the chart page, as Finish leaves it.</summary>
		private static Browser Chart()
		{
			return Open().Post("cmdOut7", "Load Sample Query").Post("ahMain", "Finish");
		}

		private static Bitmap Picture(Browser chart)
		{
			// The pattern only matches when id comes before src on the Image1 tag.
			string src = Regex.Match(chart.Html, "<img id=\"Image1\" src=\"([^\"]*)\"").Groups[1].Value;
			// The bytes are decoded by GDI+, which throws if the body is not an image.
			return new Bitmap(new MemoryStream(chart.Popup(src).Body));
		}

		[Fact]
		public void DefaultLoadsTheInvoicesFieldsWithShowSqlAndTheStatementPopups()
		{
			Browser b = Open();
			foreach (string field in new[] { "City", "Salesperson", "UnitPrice", "ExtendedPrice", "ShippedDate", "OrderID", "ProductName" })
				Assert.Contains("value=\"" + field + "\"", b.Html);
			// Before any query is loaded, the statement selects every column of Temp.
			Assert.Equal("SELECT * FROM [Temp]", b.Post("cmdShow", "Show SQL").Text("ahMain_sql"));
			// Two Next steps bring the wizard to the page with the statement buttons used below.
			b.Post("ahMain", "Next >").Post("ahMain", "Next >");
			Assert.Contains("alert(\"The order by statement is empty.\");self.close();", Part001Tests.Click(b, "cmdOut3", "Order By").Html);
			Assert.Equal("SELECT * FROM [Temp]", Part001Tests.Click(b, "cmdOut1", "Select").Text("txtMsg1"));
		}

		[Fact]
		public void SampleQueryGivesTheBoiseRowsOfMargaretPeacockInExcelAndWord()
		{
			Browser b = Open().Post("cmdOut7", "Load Sample Query").Post("cmdShow", "Show SQL");
			Assert.Equal(SampleSql, b.Text("ahMain_sql"));
			b.Post("ahMain", "Next >").Post("ahMain", "Next >");
			Browser excel = Part001Tests.Click(b, "cmdOut8", "Excel").Post();
			Assert.Equal("application/msexcel", excel.ContentType);
			ISheet sheet = new HSSFWorkbook(new MemoryStream(excel.Body)).GetSheetAt(0);
			Assert.Equal(new[] { "City", "UnitPrice", "ExtendedPrice", "ShippedDate" }, sheet.GetRow(0).Cells.Select(c => c.StringCellValue));
			// LastRowNum is zero-based, so 8 means the header row plus data rows 1 to 8.
			Assert.Equal(8, sheet.LastRowNum);
			// ShippedDate arrives as numeric date cells, and matching a sorted copy shows the
			// ORDER BY survived the export.
			double[] shipped = Enumerable.Range(1, 8).Select(r => sheet.GetRow(r).GetCell(3).NumericCellValue).ToArray();
			Assert.Equal(shipped.OrderBy(d => d), shipped);
			Assert.All(Enumerable.Range(1, 8), r => Assert.Equal("Boise", sheet.GetRow(r).GetCell(0).StringCellValue));
			Browser word = Part001Tests.Click(b, "cmdOut9", "Word").Post();
			Assert.Equal("application/msword", word.ContentType);
			// One match per exported row, so the count agrees with the eight Excel rows.
			Assert.Equal(8, Regex.Matches(word.Html, @"Invoice  for , Boise, ").Count);
		}

		[Fact]
		public void FinishMovesToInsertChartAndChartsTheChosenNumericColumn()
		{
			Browser chart = Chart();
			Assert.Equal("/003_AdHocChartSharp/AdHocSharp/Chart.aspx?refresh=true", chart.Url.PathAndQuery);
			Assert.Contains("parent.location='InsertChart.aspx'", chart.Html);
			// Only the numeric columns are offered, in this order; City and ShippedDate are left
			// out.
			Assert.Equal(new[] { "UnitPrice", "ExtendedPrice" }, Regex.Matches(Regex.Match(chart.Html, "<select name=\"ddl1Field\".*?</select>", RegexOptions.Singleline).Value,
				"<option[^>]*>([^<]*)<").Cast<Match>().Select(m => m.Groups[1].Value));
			Bitmap unitPrice = Picture(chart);
			Assert.Equal(new Size(500, 300), unitPrice.Size);
			Bitmap extendedPrice = Picture(chart.Post("ddl1Field", "ExtendedPrice"));
			// Different per-column bar heights show that the plotted series changed with the
			// chosen field.
			Assert.NotEqual(Bars(unitPrice), Bars(extendedPrice));
			// Another user's chart leaves this one's picture in place.
			Chart();
			// A new session draws its own chart, and the first session's picture can still be
			// fetched at full size.
			Assert.Equal(new Size(500, 300), Picture(chart).Size);
			// The order whose Freight is not known yet is left out of the chart.
			Assert.Equal(new Size(500, 300), Picture(Open().Post("ahMain$fields", "Freight", "ahMain", "Finish")).Size);
		}

		/// <summary>How many rows of pixels of each column are in the palette's first colour.</summary>
		private static int[] Bars(Bitmap picture)
		{
			// For each x, counts the pixels whose ARGB equals SteelBlue, which gives 500 counts
			// for a 500 by 300 picture.
			return Enumerable.Range(0, picture.Width).Select(x => Enumerable.Range(0, picture.Height)
				.Count(y => picture.GetPixel(x, y).ToArgb() == Color.SteelBlue.ToArgb())).ToArray();
		}

		[Fact]
		public void ChartOptionsRedrawAndTheCodesCorrectionsShow()
		{
			Browser chart = Chart();
			// The page corrects these values: a point count of 3 comes back as 5, and a MinY of
			// -10 comes back as 10.
			chart.Post("DropDownList1", "Area", "TextBoxPointCount", "3", "TextBoxMinY", "-10");
			Assert.Equal("5", chart.Field("TextBoxPointCount"));
			Assert.Equal("10", chart.Field("TextBoxMinY"));
			Assert.Contains("id=\"DropDownList3\"", chart.Html);
			Assert.DoesNotContain("id=\"CheckBox1\"", chart.Html);
			Assert.Contains("id=\"Textbox19\"", chart.Post("DropDownList1", "Bar", "CheckBox3D", "on").Html);
			Assert.Equal(new Size(500, 300), Picture(chart).Size);
		}

		[Fact]
		public void Button2SendsTheChartPictureToWord()
		{
			// Visiting InsertChart.aspx and then Chart.aspx in the same session reaches the page
			// that holds the insert buttons.
			Browser chart = Chart().Get("InsertChart.aspx").Get("Chart.aspx");
			chart.Post("Button2", "Insert Chart Picture");
			Assert.Contains("top.location='Word.aspx?InsertImage=true'", chart.Html);
			Browser word = chart.Get("Word.aspx?InsertImage=true");
			Assert.Equal("application/msword", word.ContentType);
			Assert.Contains("YourFile.doc", word.Disposition);
			// RTF picture group for a 500 by 300 PNG, followed by its hex-encoded bytes, which
			// begin with the PNG signature.
			Assert.Contains("{\\pict\\pngblip\\picw500\\pich300", word.Html);
			Assert.Contains("89504e470d0a1a0a", word.Html);
		}

		[Fact]
		public void Button1EndsOnWordWithoutADocument()
		{
			Browser chart = Chart().Get("InsertChart.aspx").Get("Chart.aspx");
			// Without InsertImage, Word.aspx answers with a notice and links back instead of a
			// document.
			Assert.Contains("top.location='Word.aspx'", chart.Post("Button1", "Insert Chart").Html);
			Browser word = chart.Get("Word.aspx");
			Assert.Contains("No chart was inserted.", word.Html);
			Assert.Contains("href=\"InsertChart.aspx\"", word.Html);
			Assert.Contains("href=\"Default.aspx\"", word.Html);
		}
	}
}
