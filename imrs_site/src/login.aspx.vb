''' <summary>
''' Login page. Page_Load shows any "message" query-string value HTML-encoded in the Msg label, so
''' other pages can explain a redirect here. Login1_Authenticate checks the typed name and password
''' with FormsAuthentication.Authenticate against the credentials stored in configuration. On a
''' match it issues the forms ticket and redirects back, persisting the cookie when "remember me" is
''' ticked.
''' </summary>
Public Class _login
    Inherits System.Web.UI.Page

    Protected WithEvents Msg As System.Web.UI.WebControls.Label
    Protected WithEvents Login1 As System.Web.UI.WebControls.Login
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel

    Dim objectSecurity As Web.Security.FormsAuthentication = default_setting.Security

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        Dim l_message As String
        l_message = Request.QueryString("message")
        If Not IsNothing(l_message) Then
            Msg.Text = Server.HtmlEncode(l_message)
        End If

        'Put user code to initialize the page here

    End Sub

    Protected Sub Login1_Authenticate(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.AuthenticateEventArgs) Handles Login1.Authenticate
        Try
            If Web.Security.FormsAuthentication.Authenticate( _
                Login1.UserName, Login1.Password) Then

                ' The cookie is persistent only when the Login control's "remember me" box was
                ' checked.
                default_setting.Security.RedirectFromLoginPage(Login1.UserName, Login1.RememberMeSet())
            End If

        Catch ex As Exception
        End Try
    End Sub

End Class
