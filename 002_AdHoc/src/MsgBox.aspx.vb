Imports System.IO
Imports Aspose.Word
Imports Aspose.Excel
Imports Aspose.ASPXpand

Public Class MsgBox
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        'Put your user code to initialize the page here
        InitializeComponent()
    End Sub

#End Region


    '==========================================================================================
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        XLib.NoRightClickSilent(Me)

        If Not IsPostBack Then
            XLib.MoveWindow_ParentOnly(Me, XLib.MOVE_TO.CENTER_WINDOW)
            lblMsg1.Text = CType(Session("MsgDesc"), String)
            txtMsg1.Text = CType(Session("MsgBox"), String)
            FormatControls()
            XLib.AddJavaScriptEvent(cmdMsg1, XLib.JAVASCRIPT_EVENT.ONCLICK, "self.close();")


            If txtMsg1.Text.Trim = "" Then
                ' Drops the label's last character, so "Result:" gives "The result is empty." The
                ' label must hold at least one character.
                Dim sMsg As String = "The " & Left(lblMsg1.Text, lblMsg1.Text.Length - 1).ToLower() & " is empty."
                XLib.ClosePage(Me, sMsg)

            ElseIf Left(lblMsg1.Text, 4) = "Very" Then
                ' Only labels starting with "Very", case-sensitive, get yellow text and the 5000
                ' ms timer.
                txtMsg1.ForeColor = System.Drawing.Color.Yellow
                XLib.SetTimer(Me, 5000) ' 5 seconds

            End If

        Else
            ' The posted message text picks the export. It must contain "Aspose.Excel" or
            ' "Aspose.Word", case-sensitive, and Excel wins if both appear.
            If txtMsg1.Text.IndexOf("Aspose.Excel") > -1 Then
                ExportToExcel()

            ElseIf txtMsg1.Text.IndexOf("Aspose.Word") > -1 Then
                ExportToWord()

            Else
                XLib.ClosePage(Me)

            End If
        End If

    End Sub
    '==========================================================================================
    Private Sub ExportToExcel()
        Dim oExcel As New Excel()
        'Retrieve the datatable from the session.
        Dim dt As DataTable = CType(Session("OutputDataTable"), DataTable)
        ' The table is removed once it is read, so each stored table exports only once. Another
        ' export needs it stored again.
        Session.Remove("OutputDataTable") 'Reset Session Object
        ' Add a Worksheet 
        oExcel.Worksheets.Add()

        'Get a worksheet containing in the newly created Excel file. By default, 
        'it adds three worksheets to any created Excel file.
        Dim ws As Worksheet = oExcel.Worksheets.Item(0)
        ws.Name = "Export from AdHoc"
        ' True writes the column names as a header row at A1, and data starts on the second row.
        ws.Cells.ImportDataTable(dt, True, 0, 0)

        'Release the resources of the datatable
        dt.Dispose()

        'Set the column widths so that all of the information can be seen.
        Dim i As Integer
        For i = 0 To dt.Columns.Count - 1
            ws.AutoFitColumn(i)
        Next

        'Create a stream containing the Excel file and save it.
        Dim ms As New MemoryStream
        ' Saving to memory first gives the byte count for the content-length header.
        oExcel.Save(ms, Aspose.Excel.FileFormatType.Excel2003)

        'Clean up references to the Excel File in memory.
        oExcel = Nothing
        Dim bytes() As Byte = ms.ToArray()
        'Write to the Response Stream
        Response.ClearContent()
        ' Clearing content and headers leaves only the file bytes in the response, without the
        ' page's own markup.
        Response.ClearHeaders()
        Response.AppendHeader("Content-Disposition", "inline;filename = YourFile.xls")
        Response.ContentType = "application/msexcel"
        Response.AddHeader("content-length", System.Convert.ToString(bytes.Length))
        Response.BinaryWrite(bytes)
        Response.Flush()
        Response.Close()
        ms.Close()

        ws = Nothing


    End Sub
    '=====================================================================================
    Private Sub ExportToWord()

        Dim oWord As New Word()
        Dim ms As New IO.MemoryStream
        Dim dt As DataTable = CType(Session("OutputDataTable"), DataTable)
        Session.Remove("OutputDataTable") 'Reset Session Object
        ' The template must sit beside this page, and its merge field names are matched against
        ' the table's column names.
        Dim doc As Aspose.Word.Document = oWord.Open(MapPath("MergeTemplate.doc"))
        doc.MailMerge.Execute(dt)
        ' Removes the merge fields the merge left behind, so they do not show in the document.
        doc.MailMerge.DeleteFields()
        doc.Save(ms, Aspose.Word.SaveFormat.Doc)
        dt.Dispose()

        'Clean up references to the Word File in memory.
        doc = Nothing
        oWord = Nothing

        'Supply the filename for the user to provide when accessing the exported word file.
        Dim bytes() As Byte = ms.ToArray()
        'Write to the Response Stream

        Response.ClearContent()
        Response.ClearHeaders()
        Response.AppendHeader("Content-Disposition", "inline;filename = YourFile.doc")
        Response.ContentType = "application/msword"
        Response.AddHeader("content-length", System.Convert.ToString(bytes.Length))
        Response.BinaryWrite(bytes)
        Response.Flush()
        Response.Close()
        ms.Close()

    End Sub
    '==========================================================================================
    Private Sub Page_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Both keys are cleared after every request, including the first display, so a postback
        ' reads the message from the posted text box rather than from the session.
        Session.Remove("MsgDesc")
        Session.Remove("MsgBox")
    End Sub
    '==========================================================================================
    Private Sub FormatControls()

        FormatForOtherBrowser(lblMsg1, 16, 400)
        FormatForOtherBrowser(txtMsg1, 136, 400)
        FormatForOtherBrowser(cmdMsg1, 24, 89)

    End Sub
    '==========================================================================================
    Private Overloads Sub FormatForOtherBrowser(ByRef oCtl As System.Web.UI.WebControls.WebControl, ByVal nHeight As Long, _
    ByVal nWidth As Long)
        With oCtl
            .Font.Name = "Tahoma"
            .Style("FONT") = "Tahoma"
            .Font.Size = New System.Web.UI.WebControls.FontUnit("11px")
            .Style("FONT-SIZE") = "11px"

            ' A size of zero or less leaves that dimension unset.
            If nHeight > 0 Then
                .Style("Height") = nHeight.ToString & "px"
                .Height = New System.Web.UI.WebControls.Unit(nHeight.ToString & "px")
            End If

            If nWidth > 0 Then
                .Style("Width") = nWidth.ToString & "px"
                .Width = New System.Web.UI.WebControls.Unit(nWidth.ToString & "px")
            End If
        End With
    End Sub
    '==========================================================================================
End Class
