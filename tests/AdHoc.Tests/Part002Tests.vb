Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

''' <summary>Part 002: the query builder over Northwind Invoices, read through SqlClient from the SQL Server stand-in.</summary>
Public Class Part002Tests

    Private Shared Function Open() As Browser
        ' Each call builds a new Browser with an empty cookie container, so every test starts a
        ' fresh session.
        Return New Browser().Get(Browser.Host & "/002_AdHoc/Default.aspx")
    End Function

    ''' <summary>Clicks button, checks that the popup opens, and returns the popup.</summary>
    Private Shared Function Click(ByVal page As Browser, ByVal button As String, ByVal caption As String) As Browser
        ' Post updates page in place, so page.Html now holds the response to the click, which must
        ' contain the script that opens the popup.
        page.Post(button, caption)
        Assert.Contains("window.open(""MsgBox.aspx""", page.Html)
        Return page.Popup("MsgBox.aspx")
    End Function

    Private Shared Function Options(ByVal page As Browser, ByVal name As String) As String()
        ' The name is escaped here because names such as ahMain$pick contain regex metacharacters.
        Dim list As String = Regex.Match(page.Html, "<select name=""" & Regex.Escape(name) & """.*?</select>", RegexOptions.Singleline).Value
        ' Only options whose value attribute comes first after the tag name are collected.
        Return Regex.Matches(list, "<option value=""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    ''' <summary>Page 3 with the one condition City = Boise.</summary>
    Private Shared Function BoiseOnPage3() As Browser
        Dim b As Browser = Open().Post("ahMain", "Next >")
        ' This call updates b in place, and its return value is not needed. Passing ahMain with
        ' "Add Condition" stands in for pressing that button.
        b.Post("ahMain$field", "City", "ahMain$operator", "=", "ahMain$value", "Boise", "ahMain", "Add Condition")
        Return b.Post("ahMain", "Next >")
    End Function

    <Fact>
    Public Sub DefaultLoadsTheInvoicesColumnsFromTheServer()
        ' Matches inputs named ahMain$fields whose value attribute follows the name directly. The
        ' order on the page is kept, so Take(4) checks the leading columns.
        Dim fields As String() = Regex.Matches(Open().Html, "ahMain\$fields"" value=""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
        Assert.Equal(20, fields.Length)
        Assert.Equal(New String() {"CustomerID", "CustomerName", "Address", "City"}, fields.Take(4))
        Assert.Contains("ExtendedPrice", fields)
    End Sub

    <Fact>
    Public Sub PickingAFieldFetchesItsDistinctValuesFromTheServer()
        Dim b As Browser = Open().Post("ahMain", "Next >")
        Assert.Equal(New String() {"", "BONAP", "LONEP", "QUICK", "RATTC", "SAVEA"}, Options(b, "ahMain$pick"))
        ' Only the field changes, and no button pair is sent. The new pick values come from
        ' posting the form with City as the selected field.
        b.Post("ahMain$field", "City")
        Assert.Equal(New String() {"", "Albuquerque", "Boise", "Cunewalde", "Marseille", "Portland"}, Options(b, "ahMain$pick"))
    End Sub

    <Fact>
    Public Sub ShowSqlHideSqlAndTheStatementPopups()
        Dim b As Browser = Open().Post("cmdShow", "Show SQL")
        Assert.Equal("SELECT * FROM [Invoices]", b.Text("ahMain_sql"))
        Assert.DoesNotContain("ahMain_sql", b.Post("cmdHide", "Hide SQL").Html)
        ' Two Next > steps reach the page that holds the output buttons.
        b.Post("ahMain", "Next >").Post("ahMain", "Next >")
        Assert.Contains("alert(""The human-readable where statement is empty."");self.close();", Click(b, "cmdOut6", "Human-Readable Where").Html)
        Dim popup As Browser = Click(b, "cmdOut5", "Full SQL")
        Assert.Equal("Full SQL Statement:", popup.Text("lblMsg1"))
        Assert.Equal("SELECT * FROM [Invoices]", popup.Text("txtMsg1"))
    End Sub

    <Fact>
    Public Sub FinishShowsTheFilteredViewInTheGrid()
        Dim b As Browser = BoiseOnPage3().Post("ahMain", "Finish")
        Assert.EndsWith("/002_AdHoc/Output.aspx", b.Url.AbsolutePath)
        Assert.Contains("<td>Save-a-lot Markets</td><td>187 Suffolk Ln.</td><td>Boise</td>", b.Html)
    End Sub

    <Fact>
    Public Sub ExcelAndWordAnswerTheFilteredRows()
        Dim b As Browser = BoiseOnPage3()
        Dim excel As Browser = Click(b, "cmdOut8", "Excel")
        Assert.Contains("setTimeout(function(){document.forms[0].submit();},5000);", excel.Html)
        ' The popup submits itself after five seconds. An empty Post sends the same form at once.
        excel.Post()
        Assert.Equal("application/msexcel", excel.ContentType)
        Assert.Contains("YourFile.xls", excel.Disposition)
        Dim sheet As ISheet = New HSSFWorkbook(New MemoryStream(excel.Body)).GetSheet("Export from AdHoc")
        ' Row 0 holds headers, and column 3 is City, matching the fourth field in the default
        ' column order.
        Assert.Equal("City", sheet.GetRow(0).GetCell(3).StringCellValue)
        Assert.Equal("Boise", sheet.GetRow(1).GetCell(3).StringCellValue)
        Dim word As Browser = Click(b, "cmdOut9", "Word").Post()
        Assert.Equal("application/msword", word.ContentType)
        Assert.Contains("YourFile.doc", word.Disposition)
        ' The Word answer is read as text, and the check finds an RTF paragraph mark after the
        ' invoice line.
        Assert.Contains("Invoice 10248 for Save-a-lot Markets, Boise, USA\par", word.Html)
    End Sub

    <Fact>
    Public Sub SampleQueryNamesFieldsThatInvoicesLacksAndIsRefused()
        Dim b As Browser = Open().Post("cmdOut7", "Load Sample Query")
        ' The refused sample leaves the query unchanged, so the SQL is still the unfiltered
        ' statement.
        Assert.Equal("The statement names a field that the table lacks: [LName].", b.Text("ahMain_message"))
        Assert.Equal("SELECT * FROM [Invoices]", b.Post("cmdShow", "Show SQL").Text("ahMain_sql"))
    End Sub

End Class
