Imports System.Web
Imports System.Web.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Security
Imports System.Drawing

Partial Class login
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Only sets the master heading. There is no administrator check here because unauthorised
    ''' pages redirect to this one.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Label As Label = CType(Page.Master.FindControl("LabelHeading"), Label)
        If Not IsNothing(Label) Then
            Label.Text = "NETSHELL MANAGER | LOGIN"
            Label.ForeColor = ColorTranslator.FromHtml("#C6D840")
        End If
    End Sub

    ''' <summary>
    ''' Checks the credentials through the service. On success it stores the user name and password
    ''' in module_global, which the manager pages pass to get_config, set_config and
    ''' account_reports. On failure e.Authenticated stays False, so the Login control shows its
    ''' failure text.
    ''' </summary>
    Protected Sub Login1_Authenticate(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.AuthenticateEventArgs) Handles Login1.Authenticate
        On Error GoTo ErrorHandler  'Activating error handler

        '----------------------------------------------------------------
        'verificamos como va el valor user / pass
        '----------------------------------------------------------------
        If netshell_manager.module_global.service.is_valid_user(Login1.UserName, Login1.Password, "APP_KEY_PLACEHOLDER") Then
            netshell_manager.module_global.netshell_user = Login1.UserName
            netshell_manager.module_global.netshell_password = Login1.Password
            ' Issues the forms ticket, persistent if "remember me" is checked, and returns to
            ' ReturnUrl or the default page.
            FormsAuthentication.RedirectFromLoginPage(Login1.UserName, Login1.RememberMeSet)
        End If

        Exit Sub
ErrorHandler:
        ' Service errors go to error.aspx with the message and the current URL, URL-encoded.
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString))
    End Sub
End Class
