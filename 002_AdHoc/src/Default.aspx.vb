Imports Aspose.AdHoc
Imports Aspose.DemoData
Imports Aspose.ASPXpand
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls


''' <summary>
''' Runs a query-building demo over the Invoices table through the ahMain control, and hands its
''' results to other pages through session state. On the first request the control is bound to a
''' one-row sample in disconnected mode. When the control asks for field values, a live reader built
''' from its SQL is passed back to it. On Finish, the filtered view is stored under "dvForGrid" and
''' the browser goes to Output.aspx. While the control is on page 3, output buttons write one
''' generated statement into "MsgDesc"/"MsgBox" and open MsgBox.aspx, or store the filtered table
''' under "OutputDataTable".
''' </summary>
Public Class _Default
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Read once per application domain from appSettings; both query helpers use it, so a missing
    ''' key leaves them without a usable connection string.
    ''' </summary>
    Shared ReadOnly ConnectString As String = System.Web.Configuration.WebConfigurationManager.AppSettings("ConnectString")

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' No Open call is needed because Fill opens a closed connection and closes it again
    ''' afterwards. A query that matches nothing still returns a table with its columns and zero
    ''' rows.
    ''' </summary>
    Public Shared Function SQL2DataTable(ByVal SQL As String) As DataTable

        Dim oConn As SqlConnection = New SqlConnection(ConnectString)
        Dim oAdapter As SqlDataAdapter = New SqlDataAdapter(SQL, oConn)
        oAdapter.SelectCommand.CommandType = CommandType.Text

        Dim dt As DataTable = New DataTable
        oAdapter.Fill(dt)

        Return dt

    End Function

    ''' <summary>
    ''' The connection is opened here and then belongs to the returned reader: with CloseConnection,
    ''' closing the reader also closes the connection, so callers must close the reader.
    ''' </summary>
    Public Shared Function SQL2DataReader(ByVal SQL As String) As SqlDataReader

        Dim oConn As SqlConnection = New SqlConnection(ConnectString)
        Dim oCmd As SqlCommand = New SqlCommand(SQL, oConn)
        oCmd.CommandType = CommandType.Text

        oConn.Open()
        Dim oData As SqlDataReader = oCmd.ExecuteReader(CommandBehavior.CloseConnection)
        Return oData
    End Function

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        XLib.NoRightClickSilent(Me)
        If Not IsPostBack Then
            ahMain.DisconnectedData = True
            ' TOP 1 fetches a single row, which still carries every column of Invoices, so the
            ' control is bound without loading the whole table.
            ahMain.DataSource = SQL2DataTable("SELECT TOP 1 * FROM [Invoices]")
            ahMain.DataBind()
            ahMain.TableName = "Invoices"
        End If
    End Sub

    Private Sub ahMain_Finish() Handles ahMain.Finish
        ' Disconnected mode is switched off before FilteredDataView is read. Redirect ends the
        ' response, so nothing placed after it would run.
        ahMain.DisconnectedData = False
        Session("dvForGrid") = ahMain.FilteredDataView
        Response.Redirect("Output.aspx")
    End Sub

    Private Sub ahMain_ValueRequest(ByVal Field As String, ByVal SQL As String) Handles ahMain.ValueRequest
        ' The Field argument is not used. Only the SQL the control supplies is run, and the reader
        ' with its open connection is handed to LoadExtValues.
        ahMain.LoadExtValues(SQL2DataReader(SQL))
    End Sub


    Private Sub ahMain_PageChanged() Handles ahMain.PageChanged
        'This page allows you to test the currently filtered
        'versions of the datatable.
        Dim nPage As Integer = ahMain.CurrentPage
        ' The output buttons show only on page 3. For example, nPage = 2 gives False and hides
        ' them all. cmdOut7 is not in this list, so it keeps whatever visibility it was given
        ' elsewhere.
        Dim bView As Boolean = (nPage = 3)
        With Me
            .cmdOut1.Visible = bView
            .cmdOut2.Visible = bView
            .cmdOut3.Visible = bView
            .cmdOut4.Visible = bView
            .cmdOut5.Visible = bView
            .cmdOut6.Visible = bView
            .cmdOut8.Visible = bView
            .cmdOut9.Visible = bView
            .lblOut2.Visible = bView
        End With
    End Sub

    Private Sub cmdShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShow.Click
        ahMain.ShowSQLWindow = True
    End Sub
    Private Sub cmdHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHide.Click
        ahMain.ShowSQLWindow = False
    End Sub

    ''' <summary>
    ''' cmdOut1 to cmdOut6 share one pattern. A caption and one generated statement go into session,
    ''' and MsgBox.aspx opens in a 420×200 window to read them.
    ''' </summary>
    Private Sub cmdOut1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOut1.Click
        Session("MsgDesc") = "Select Statement:"
        Session("MsgBox") = ahMain.FilteredSelectStatement
        XLib.OpenWindowAdv(Me, "MsgBox.aspx", 420, 200)
    End Sub

    Private Sub cmdOut2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOut2.Click
        Session("MsgDesc") = "Where Statement:"
        Session("MsgBox") = ahMain.FilteredWhereStatement
        XLib.OpenWindowAdv(Me, "MsgBox.aspx", 420, 200)
    End Sub

    Private Sub cmdOut3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOut3.Click
        Session("MsgDesc") = "Order By Statement:"
        Session("MsgBox") = ahMain.FilteredOrderStatement
        XLib.OpenWindowAdv(Me, "MsgBox.aspx", 420, 200)
    End Sub

    Private Sub cmdOut4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOut4.Click
        Session("MsgDesc") = "Row Filter Statement:"
        Session("MsgBox") = ahMain.FilteredDataViewRowFilterStatement
        XLib.OpenWindowAdv(Me, "MsgBox.aspx", 420, 200)
    End Sub

    Private Sub cmdOut5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOut5.Click
        Session("MsgDesc") = "Full SQL Statement:"
        Session("MsgBox") = ahMain.FilteredSQL
        XLib.OpenWindowAdv(Me, "MsgBox.aspx", 420, 200)
    End Sub

    Private Sub cmdOut6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOut6.Click
        Session("MsgDesc") = "Human-Readable Where Statement:"
        Session("MsgBox") = ahMain.FilteredHumanReadableWhereStatement
        XLib.OpenWindowAdv(Me, "MsgBox.aspx", 420, 200)
    End Sub

    Private Sub cmdOut7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOut7.Click
        ' Loads a fixed statement into the control instead of building one. Its table and columns
        ' ([Temp], [Sex], [PurchaseAmt]) differ from the Invoices data bound on first load.
        ahMain.ParseSQLStatement("SELECT [LName], [FName], [Sex], [PurchaseAmt] FROM [Temp] WHERE (([Sex] = 'Female') AND ([PurchaseAmt] > 300)) ORDER BY [LName], [FName]")
    End Sub

    Private Sub cmdOut8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOut8.Click


        Dim oDT As DataTable = ahMain.FilteredDataTable
        ' With no filtered table, the handler returns before touching session, so no window opens
        ' and earlier session values stay.
        If oDT Is Nothing Then Return
        Session("OutputDataTable") = oDT
        Session("MsgDesc") = "Very Important:"
        ' The notice is shown in the same message window, and the table stored just above stays in
        ' session for whatever page reads "OutputDataTable".
        Session("MsgBox") = "Aspose.Excel (which is used to create this file) is a seperate product and is not included with Aspose.AdHoc." & vbCrLf & vbCrLf & _
                            "Aspose.Excel must be purchased seperately!" & vbCrLf & vbCrLf & _
                            "Your download will begin in 5 seconds..."
        XLib.OpenWindowAdv(Me, "MsgBox.aspx", 420, 200)
    End Sub

    Private Sub cmdOut9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOut9.Click

        ' Same flow as cmdOut8; only the notice text differs.
        Dim oDT As DataTable = ahMain.FilteredDataTable
        If oDT Is Nothing Then Return
        Session("OutputDataTable") = oDT
        Session("MsgDesc") = "Very Important:"
        Session("MsgBox") = "Aspose.Word (which is used to create this file) is a seperate product and is not included with Aspose.AdHoc." & vbCrLf & vbCrLf & _
                            "Aspose.Word must be purchased seperately!" & vbCrLf & vbCrLf & _
                            "Your download will begin in 5 seconds..."
        XLib.OpenWindowAdv(Me, "MsgBox.aspx", 420, 200)

    End Sub


    ''' <summary>
    ''' Gives every button the same 24px height and 160px width.
    ''' </summary>
    Private Sub FormatControls()
        Me.FormatForOtherBrowser(Me.cmdShow, 24, 160)
        Me.FormatForOtherBrowser(Me.cmdHide, 24, 160)
        Me.FormatForOtherBrowser(Me.cmdOut1, 24, 160)
        Me.FormatForOtherBrowser(Me.cmdOut2, 24, 160)
        Me.FormatForOtherBrowser(Me.cmdOut3, 24, 160)
        Me.FormatForOtherBrowser(Me.cmdOut4, 24, 160)
        Me.FormatForOtherBrowser(Me.cmdOut5, 24, 160)
        Me.FormatForOtherBrowser(Me.cmdOut6, 24, 160)
        Me.FormatForOtherBrowser(Me.cmdOut7, 24, 160)
        Me.FormatForOtherBrowser(Me.cmdOut8, 24, 160)
        Me.FormatForOtherBrowser(Me.cmdOut9, 24, 160)
    End Sub
    ''' <summary>
    ''' Font and size are set both as control properties and as inline style entries, so both forms
    ''' appear on the element. A height or width of 0 or less skips that dimension. For example,
    ''' (ctl, 0, 160) sets only the width, to "160px".
    ''' </summary>
    Private Sub FormatForOtherBrowser(ByRef oCtl As WebControls.WebControl, ByVal nHeight As Long, ByVal nWidth As Long)
        With oCtl
            .Font.Name = "Tahoma"
            .Style("FONT") = "Tahoma"
            .Font.Size = New FontUnit("11px")
            .Style("FONT-SIZE") = "11px"
            If nHeight > 0 Then
                .Style("Height") = nHeight.ToString & "px"
                .Height = New WebControls.Unit(nHeight.ToString & "px")
            End If
            If nWidth > 0 Then
                .Style("Width") = nWidth.ToString & "px"
                .Width = New WebControls.Unit(nWidth.ToString & "px")
            End If
        End With
    End Sub

End Class
