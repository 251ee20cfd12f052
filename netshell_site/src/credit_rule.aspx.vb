' Runs an administrator page for viewing, editing and adding the credit rules kept in the
' service's configuration dataset. On the first request Page_Load lists every rule id under a
' "[new credit rule]" entry, picks the entry named by the "key" query string and shows it through
' load_rec. Changing the selection calls load_rec again, and the Register button either updates
' the selected row or adds a row under a new id. Each step fetches a fresh copy of the
' configuration with get_config and saves by sending the whole dataset as XML to set_config.
Imports System.Web.Security
Imports System.Web.UI.WebControls
Imports netshell_manager
Imports service.netshell

Public Class credit_rule
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents menu1 As Global.System.Web.UI.WebControls.Menu
    Protected WithEvents LabelKey As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DropDownListKey As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label_User_Name As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TextBoxMsak As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator_User_name As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RegularExpressionValidator2 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TextBoxCredit As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RegularExpressionValidator1 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents Requiredfieldvalidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents RadioButtonListIsActive As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents Label_Address As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TextBoxNotes As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Button_Register As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label_message As Global.System.Web.UI.WebControls.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As EventArgs) Handles Me.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Error handling covers the whole method, so the exceptions from Response.Redirect and from a
    ''' failed lookup both land at ErrorHandler.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '
        ' custom code
        '
        On Error GoTo ErrorHandler

        'customize label
        Dim l As Label = Page.Master.FindControl("LabelHeading")
        If (Not IsNothing(l)) Then
            l.Text = "NETSHELL MANAGER | CREDIT RULE"
            l.ForeColor = System.Drawing.ColorTranslator.FromHtml("#C6D840")
        End If

        If Not User.Identity.IsAuthenticated Then
            Response.Redirect("login.aspx?ReturnUrl=credit_rule.aspx")
        End If

        ' The list is filled only on the first request; on postbacks ASP.NET view state keeps the
        ' items, which Button_Register_Click then reads.
        If Not IsPostBack Then
            'load key of rules
            Dim netshell_service_ds As netshell_ds = netshell_manager.module_global.service.get_config(netshell_user, netshell_password)

            If Not IsNothing(netshell_service_ds) Then
                ' The "[new credit rule]" entry is there also when no rule exists yet, so the first
                ' rule can be added.
                'new credit rule
                DropDownListKey.Items.Add("[new credit rule]")
                ' Row ids are added in table order, so the list after the leading new entry
                ' follows the dataset rather than being sorted.
                If netshell_service_ds.tblCreditRule.Rows.Count > 0 Then

                    Dim i As Long
                    For i = 0 To netshell_service_ds.tblCreditRule.Rows.Count - 1
                        Dim rec As service.netshell.netshell_ds.tblCreditRuleRow = netshell_service_ds.tblCreditRule.Rows(i)

                        If Not IsNothing(rec) Then
                            DropDownListKey.Items.Add(rec.id)
                        End If
                    Next

                End If
            End If

        End If

        ' The administrator check runs on every request, postbacks included, so a session that
        ' loses the role is signed out on its next action.
        If netshell_manager.module_global.isAdministrator() Then
            'check query string

            If Not IsPostBack Then
                If Not IsNothing(Request.QueryString("key")) Then
                    Dim key As String = Request.QueryString("key")

                    ' "new" selects the blank entry; any other value must equal an existing id,
                    ' because FindByText returns Nothing for an unknown key and setting Selected
                    ' then raises, which sends the user to error.aspx.
                    If (key.Equals("new")) Then
                        DropDownListKey.Items.FindByText("[new credit rule]").Selected = True
                    Else
                        DropDownListKey.Items.FindByText(key).Selected = True
                    End If
                Else
                    'new credit rule
                    DropDownListKey.Items.FindByText("[new credit rule]").Selected = True
                End If


                ' For the new entry no row matches, so load_rec leaves empty text boxes.
                load_rec(DropDownListKey.SelectedValue)

            End If

        Else
            'unauthenticate user
            FormsAuthentication.SignOut()
            Response.Redirect("login.aspx?message=Please login as netshell administrator&ReturnUrl=credit_rule.aspx")
        End If

        Exit Sub
ErrorHandler:
        ' Mono's On Error also takes the ThreadAbortException of a Response.Redirect above: end the response as the redirect meant.
        If TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Response.End()
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString()))

    End Sub

    ''' <summary>
    ''' Needs AutoPostBack on the list to fire at selection time; otherwise it runs on the next
    ''' postback.
    ''' </summary>
    Private Sub DropDownListKey_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropDownListKey.SelectedIndexChanged
        load_rec(DropDownListKey.SelectedValue)
    End Sub

    ''' <summary>
    ''' Fills the form from the row whose id equals key, or clears the text boxes when no row
    ''' matches, and always blanks the previous status message.
    ''' </summary>
    Sub load_rec(ByVal key As String)
        Label_message.Text = ""

        Dim netshell_service_ds As netshell_ds = netshell_manager.module_global.service.get_config(netshell_user, netshell_password)

        If Not IsNothing(netshell_service_ds) Then
            Dim rec As service.netshell.netshell_ds.tblCreditRuleRow = netshell_service_ds.tblCreditRule.FindByid(key)
            If Not IsNothing(rec) Then
                TextBoxCredit.Text = rec.credit
                TextBoxMsak.Text = rec.mask
                TextBoxNotes.Text = rec.note

                ' Clearing the selection first means the item chosen below is the only selected
                ' one, whatever the previous rule had.
                RadioButtonListIsActive.SelectedIndex = -1
                ' The Boolean prints as "True" or "False", so the list items must have the values
                ' "true" and "false"; a missing item raises here.
                RadioButtonListIsActive.Items.FindByValue(rec.is_rule_active.ToString.ToLower()).Selected = True
            Else
                ' The active choice is left as it was, so a new rule keeps the radio setting of
                ' the rule shown before.
                TextBoxCredit.Text = ""
                TextBoxMsak.Text = ""
                TextBoxNotes.Text = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Saves the form either into the row for the selected id or into a new row, then stores the
    ''' whole configuration and shows the service's reply in Label_message.
    ''' </summary>
    Private Sub Button_Register_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Register.Click
        On Error GoTo ErrorHandler

        Dim netshell_service_ds As netshell_ds = netshell_manager.module_global.service.get_config(netshell_user, netshell_password)
        If Not IsNothing(netshell_service_ds) Then
            Dim rec As netshell_ds.tblCreditRuleRow = netshell_service_ds.tblCreditRule.FindByid(DropDownListKey.SelectedValue)
            If Not IsNothing(rec) Then
                'found
                rec.mask = TextBoxMsak.Text
                rec.credit = TextBoxCredit.Text
                rec.note = TextBoxNotes.Text

                ' Only the exact value "true" makes the rule active; no selection gives an empty
                ' SelectedValue and so an inactive rule.
                If RadioButtonListIsActive.SelectedValue.Equals("true") Then
                    rec.is_rule_active = True
                Else
                    rec.is_rule_active = False
                End If

                'update
                Label_message.Text = "<center>" & netshell_manager.module_global.service.set_config(netshell_user, netshell_password, netshell_service_ds.GetXml()) & "</center>"


            Else
                'is new record
                Dim l As Integer = DropDownListKey.Items.Count
                ' The first candidate id is the item count, which includes the new entry; with
                ' rules 1, 2 and 3 listed, l is 4 and id 4 is tried first, and if taken 5, 6 and
                ' so on.
                Dim i As Integer = 0
                ' The loop has no condition and ends only by Exit Do once a free id is found.
                Do
                    'get new key
                    rec = netshell_service_ds.tblCreditRule.FindByid((l + i).ToString())

                    If IsNothing(rec) Then
                        'create new key
                        rec = netshell_service_ds.tblCreditRule.NewtblCreditRuleRow()
                        rec.id = (l + i)
                        rec.mask = TextBoxMsak.Text
                        rec.credit = TextBoxCredit.Text
                        rec.note = TextBoxNotes.Text

                        If RadioButtonListIsActive.SelectedValue.Equals("true") Then
                            rec.is_rule_active = True
                        Else
                            rec.is_rule_active = False
                        End If

                        ' The row must be in the table before GetXml, or the saved XML would not
                        ' contain it.
                        netshell_service_ds.tblCreditRule.Rows.Add(rec)

                        Exit Do

                    End If

                    i = i + 1

                Loop

                ' Exit Do skips the increment, so l + i is still the id just given to the new row;
                ' selecting it makes a second click update that row instead of adding another.
                DropDownListKey.Items.Add((l + i).ToString())
                DropDownListKey.SelectedValue = (l + i).ToString()
                Label_message.Text = "<center>" & netshell_manager.module_global.service.set_config(netshell_user, netshell_password, netshell_service_ds.GetXml()) & "</center>"

            End If


        End If

        Exit Sub
ErrorHandler:
        ' Unlike Page_Load, no ThreadAbortException check is made here, as nothing before this
        ' point redirects.
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString()))

    End Sub
End Class
