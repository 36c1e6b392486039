Imports Aspose.ASPXpand

Public Class Output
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        XLib.NoRightClickSilent(Me)

        ' The grid is bound only on the first request, and postbacks rebuild it from view state.
        If Not IsPostBack Then
            ' The caller must store the view under "dvForGrid" first. It stays in the session
            ' after binding.
            Dim dv As DataView = CType(Session("dvForGrid"), DataView)
            With dgMain
                .DataSource = dv
                .DataBind()
            End With

        End If
    End Sub

End Class
