Imports System.Web.Security
Imports System.Web.UI.WebControls
Imports netshell_manager
Imports service.netshell

' The edit page of one blocked rule (blocked_rule_management.aspx sends ?key=ID or ?key=new).
Public Class blocked_rule
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents LabelKey As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DropDownListKey As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label_User_Name As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TextBoxMsak As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator_User_name As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RegularExpressionValidator2 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Its item values must be "true" and "false": load_rec selects by the lowercased Boolean and
    ''' the save compares SelectedValue with "true".
    ''' </summary>
    Protected WithEvents RadioButtonListIsActive As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents Label_Address As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TextBoxNotes As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Button_Register As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label_message As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' On the first request fills the key list and loads the chosen rule; any error, including a
    ''' failed lookup of the key, ends on error.aspx with its description and this page's URL.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error GoTo ErrorHandler

        'customize label
        Dim l As Label = Page.Master.FindControl("LabelHeading")
        If (Not IsNothing(l)) Then
            l.Text = "NETSHELL MANAGER | BLOCKED RULE"
            l.ForeColor = System.Drawing.ColorTranslator.FromHtml("#C6D840")
        End If

        ' Response.Redirect ends the request by throwing ThreadAbortException, which On Error
        ' catches; the handler below turns it back into a plain end of the response.
        If Not User.Identity.IsAuthenticated Then
            Response.Redirect("login.aspx?ReturnUrl=blocked_rule.aspx")
        End If

        If Not IsPostBack Then
            'load key of rules
            Dim netshell_service_ds As netshell_ds = netshell_manager.module_global.service.get_config(netshell_user, netshell_password)

            ' When get_config gives Nothing the list stays empty, so for an administrator the
            ' FindByText below returns Nothing, setting Selected throws and the page goes to
            ' error.aspx.
            If Not IsNothing(netshell_service_ds) Then
                'new blocked rule
                DropDownListKey.Items.Add("[new blocked rule]")

                Dim i As Long
                For i = 0 To netshell_service_ds.tblBlockedRule.Rows.Count - 1
                    Dim rec As netshell_ds.tblBlockedRuleRow = netshell_service_ds.tblBlockedRule.Rows(i)

                    If Not IsNothing(rec) Then
                        DropDownListKey.Items.Add(rec.id)
                    End If
                Next
            End If

        End If

        If netshell_manager.module_global.isAdministrator() Then
            'check query string
            If Not IsPostBack Then
                ' A key that is not in the list makes FindByText return Nothing and ends on
                ' error.aspx; no key and "new" both pick the new-rule item.
                If Not IsNothing(Request.QueryString("key")) AndAlso Not Request.QueryString("key").Equals("new") Then
                    DropDownListKey.Items.FindByText(Request.QueryString("key")).Selected = True
                Else
                    'new blocked rule
                    DropDownListKey.Items.FindByText("[new blocked rule]").Selected = True
                End If

                ' Items added from strings have a value equal to their text, so this passes the
                ' row id or the new-rule text, for which load_rec clears the boxes.
                load_rec(DropDownListKey.SelectedValue)
            End If

        Else
            'unauthenticate user
            FormsAuthentication.SignOut()
            Response.Redirect("login.aspx?message=Please login as netshell administrator&ReturnUrl=blocked_rule.aspx")
        End If

        Exit Sub
ErrorHandler:
        ' Mono's On Error also takes the ThreadAbortException of a Response.Redirect above: end the response as the redirect meant.
        If TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Response.End()
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString()))

    End Sub

    Private Sub DropDownListKey_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropDownListKey.SelectedIndexChanged
        load_rec(DropDownListKey.SelectedValue)
    End Sub

    ''' <summary>
    ''' Reads the whole config from the service again on each call; with no matching row the text
    ''' boxes are cleared but the active choice is left as it was.
    ''' </summary>
    Sub load_rec(ByVal key As String)
        Label_message.Text = ""

        Dim netshell_service_ds As netshell_ds = netshell_manager.module_global.service.get_config(netshell_user, netshell_password)

        If Not IsNothing(netshell_service_ds) Then
            Dim rec As netshell_ds.tblBlockedRuleRow = netshell_service_ds.tblBlockedRule.FindByid(key)
            If Not IsNothing(rec) Then
                TextBoxMsak.Text = rec.mask
                TextBoxNotes.Text = rec.note

                ' Clears the earlier choice first so only the record's value stays selected;
                ' Boolean True becomes "true" after ToLower.
                RadioButtonListIsActive.SelectedIndex = -1
                RadioButtonListIsActive.Items.FindByValue(rec.is_rule_active.ToString.ToLower()).Selected = True
            Else
                TextBoxMsak.Text = ""
                TextBoxNotes.Text = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Edits or adds one row in a fresh copy of the config and sends the whole dataset back as XML;
    ''' the service's reply is shown as the message.
    ''' </summary>
    Private Sub Button_Register_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Register.Click
        On Error GoTo ErrorHandler

        Dim netshell_service_ds As netshell_ds = netshell_manager.module_global.service.get_config(netshell_user, netshell_password)
        If Not IsNothing(netshell_service_ds) Then
            Dim rec As netshell_ds.tblBlockedRuleRow = netshell_service_ds.tblBlockedRule.FindByid(DropDownListKey.SelectedValue)
            If IsNothing(rec) Then
                'is new record: the first free id from the list's item count on
                Dim i As Integer = DropDownListKey.Items.Count
                Do While Not IsNothing(netshell_service_ds.tblBlockedRule.FindByid(i.ToString()))
                    i = i + 1
                Loop

                rec = netshell_service_ds.tblBlockedRule.NewtblBlockedRuleRow()
                rec.id = i.ToString()
                netshell_service_ds.tblBlockedRule.Rows.Add(rec)

                ' Adding and selecting the id means that, once saved, a later click finds this row
                ' by id and updates it rather than adding another.
                DropDownListKey.Items.Add(rec.id)
                DropDownListKey.SelectedValue = rec.id
            End If

            rec.mask = TextBoxMsak.Text
            rec.note = TextBoxNotes.Text
            ' With no radio button chosen SelectedValue is empty, so the rule is saved as
            ' inactive.
            rec.is_rule_active = RadioButtonListIsActive.SelectedValue.Equals("true")

            'update
            Label_message.Text = "<center>" & netshell_manager.module_global.service.set_config(netshell_user, netshell_password, netshell_service_ds.GetXml()) & "</center>"
        End If

        Exit Sub
ErrorHandler:
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString()))

    End Sub
End Class
