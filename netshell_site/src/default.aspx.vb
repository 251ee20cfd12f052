' Shows the home page: it sets the master page heading and, for signed-in users only, shows the
' service's account information as scrolling text.
Imports System.Web.UI.WebControls
Imports netshell_manager

Partial Class _Default
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim LabelHeading As Label = Page.Master.FindControl("LabelHeading")
        If Not IsNothing(LabelHeading) Then
            LabelHeading.Text = "NETSHELL MANAGER | HOME"
            LabelHeading.ForeColor = System.Drawing.ColorTranslator.FromHtml("#C6D840")
        End If

        ' Anonymous visitors skip the service call, leaving Label3 unchanged.
        If User.Identity.IsAuthenticated Then
            Label3.Text = "<marquee scrollamount='3' >" & module_global.service.account_information(netshell_user, netshell_password) & "</marquee>"
        End If

    End Sub

End Class
