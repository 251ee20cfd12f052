' Shows a confirmation after a profile is created, built from the "profile" and "key" query string
' values. Mobile profiles get an extra notice.
Imports System.Web
Imports System.Web.SessionState

Partial Public Class new_profile
    Inherits System.Web.UI.Page


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        'Put user code to initialize the page here
        Dim profileType As String = Request.QueryString.Item("profile")
        Dim key As String = Request.QueryString.Item("key")
        ' Both query values must be present, or the label is left unchanged.
        If IsNothing(profileType) = False And IsNothing(key) = False Then
            ' The query values are HTML-encoded because the label renders raw markup such as the
            ' <br> tags.
            LabelMSG.Text = "Succesfuly created new " & HttpUtility.HtmlEncode(profileType) & " profile <br> <BR>You are registered as '" & HttpUtility.HtmlEncode(key) & " ' with us."
            ' The match is case-sensitive, so "Mobile" gets no extra notice.
            If profileType.Equals("mobile") Then
                LabelMSG.Text &= "<BR> <BR> profile valid for 10 days , also this profile has limited rights. To extend validity  or  more rights please contect us"
            End If
        End If
    End Sub

End Class
