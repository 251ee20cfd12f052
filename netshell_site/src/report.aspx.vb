Imports System.Web.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing

Partial Class report
    Inherits System.Web.UI.Page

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler  'Activating error handler
        Dim Label As Label = CType(Page.Master.FindControl("LabelHeading"), Label)
        If Not IsNothing(Label) Then
            Label.Text = "NETSHELL MANAGER | REPORTS"
            Label.ForeColor = ColorTranslator.FromHtml("#C6D840")
        End If

        '----------------------------------------------------------------
        'descargamos los reportes a la cajita
        '----------------------------------------------------------------
        Dim reports As String = netshell_manager.module_global.service.account_reports(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
        reports = reports.Replace("^", vbCrLf + vbCrLf)
        Me.TextBoxReports.Text = reports.Trim
        Exit Sub
ErrorHandler:
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString))
    End Sub
End Class
