Imports imrs.engine
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Security
Imports System.Web.Configuration

''' <summary>
''' Admin page that edits the auto-forward settings of each General or Proposal service rule in the
''' settings dataset fetched from the netshell_manager web service.
''' </summary>
Public Class forward_manager
    Inherits System.Web.UI.Page

    Protected WithEvents LabelServiceRule As System.Web.UI.WebControls.Label
    Protected WithEvents DropDownListServiceRule As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents CheckBoxIsDisableAutoForward As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DropDownListForwardRule As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents RadioButtonListTimeBound As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents CheckBoxListGroups As System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents ButtonUpdate As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' One proxy serves both the initial getSetting read and the updateSetting write-back. The
    ''' credentials and key for both calls come from default_setting.
    ''' </summary>
    Dim web_service As New netshell_manager.ServiceGx
    Protected WithEvents ServiceDs As imrs.engine.ds_service

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ServiceDs = New imrs.engine.ds_service
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' ASP.NET raises Load before control events such as the button click or the dropdown change.
    ''' Those handlers therefore always see the dataset fetched below.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any visitor who is not signed in, or is signed in but not a web administrator, is sent
        ' to the login page. The ReturnUrl brings them back here after login.
        If Me.User.Identity.IsAuthenticated Then
            If default_setting.is_web_admin(Me.User.Identity.Name) = False Then
                Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=forward_manager.aspx")
            End If
        Else
            Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=forward_manager.aspx")
        End If

        ' The dataset is refetched on every request, postbacks included. Clear makes sure it holds
        ' only this fetch, so an update is applied to the latest server copy and posted back
        ' whole.
        ServiceDs.Clear()
        ServiceDs.Merge(web_service.getSetting(default_setting.service_user, default_setting.service_password, default_setting.service_key(default_setting.service_user)))

        ' The lists are built only on the first visit. On postbacks their items and selections
        ' come back from view state, so rebuilding them here would discard what the user picked.
        If Not IsPostBack Then

            fill_service_rule()

            fill_group()

            ' The first rule is shown by default. With no matching rules the edit controls are
            ' left blank.
            If DropDownListServiceRule.Items.Count > 0 Then
                load_servive_data(DropDownListServiceRule.Items(0).Value)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the rule dropdown from tbl_service. Each item's text is "rule;name" and its value
    ''' is the bare service_rule, which is the key later passed to FindByservice_rule.
    ''' </summary>
    Private Sub fill_service_rule()
        DropDownListServiceRule.Items.Clear()
        If ServiceDs.tbl_service.Rows.Count > 0 Then
            Dim i As Integer
            For i = 0 To ServiceDs.tbl_service.Rows.Count - 1
                Dim row As ds_service.tbl_serviceRow
                row = ServiceDs.tbl_service.Rows(i)
                If Not IsNothing(row) Then

                    ' Only rows whose service_type is exactly "General" or "Proposal"
                    ' (case-sensitive) are listed. Every other type cannot be edited on this page.
                    If row.service_type.Equals("General") Or row.service_type.Equals("Proposal") Then
                        Dim item As New ListItem
                        item.Text = row.service_rule + ";" + row.service_name
                        item.Value = row.service_rule
                        DropDownListServiceRule.Items.Add(item)
                    End If

                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Items.Add(String) sets both Text and Value to "group_id;group_name". The stored
    ''' auto_forward_groups entries are therefore these full strings, not bare ids.
    ''' </summary>
    Private Sub fill_group()
        CheckBoxListGroups.Items.Clear()
        If ServiceDs.tbl_group.Rows.Count > 0 Then
            For i As Integer = 0 To ServiceDs.tbl_group.Rows.Count - 1
                Dim row As ds_service.tbl_groupRow
                row = ServiceDs.tbl_group.Rows(i)
                If Not IsNothing(row) Then
                    CheckBoxListGroups.Items.Add(row.group_id + ";" + row.group_name)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Switching rules reloads the controls from the dataset. Unsaved edits made for the previous
    ''' rule are dropped.
    ''' </summary>
    Private Sub DropDownListServiceRule_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DropDownListServiceRule.SelectedIndexChanged
        If DropDownListServiceRule.SelectedIndex > -1 Then
            load_servive_data(DropDownListServiceRule.SelectedItem.Value)
        End If
    End Sub

    ''' <summary>
    ''' Shows the stored settings for one service rule. If the key is not in tbl_service, the
    ''' controls are left cleared.
    ''' </summary>
    Private Sub load_servive_data(ByVal key As String)
        Dim row As ds_service.tbl_serviceRow
        row = ServiceDs.tbl_service.FindByservice_rule(key)
        ' Every control is reset first, so selections from the previously shown rule never carry
        ' over. A CheckBoxList with SelectedIndex -1 clears all of its checked items.
        CheckBoxListGroups.SelectedIndex = -1
        RadioButtonListTimeBound.SelectedIndex = -1
        CheckBoxIsDisableAutoForward.Checked = False
        DropDownListForwardRule.SelectedIndex = -1
        If Not IsNothing(row) Then
            ' Only the exact lowercase string "true" checks the box. Any other stored value,
            ' including "True", leaves it unchecked.
            If row.is_disable_auto_forward.Equals("true") Then
                CheckBoxIsDisableAutoForward.Checked = True
            Else
                CheckBoxIsDisableAutoForward.Checked = False
            End If
            'group1~group2

            Dim groups() As String
            ' For example, "7;Sales~9;Ops~" splits into "7;Sales", "9;Ops" and "". The trailing
            ' empty part matches no item and is ignored, as is any group no longer in the list.
            groups = row.auto_forward_groups.Split("~"c)
            If groups.Length > 0 Then
                For i As Integer = LBound(groups) To UBound(groups)
                    Dim Litem As ListItem
                    Litem = CheckBoxListGroups.Items.FindByValue(groups(i))
                    If Not IsNothing(Litem) Then
                        Litem.Selected = True
                    End If
                Next
            End If

            '; time bound
            'DropDownListForwardRule
            Dim temp() As String
            ' The stored form is "forwardRule;timeBound", for example "2;1". That value selects
            ' item "2" in the forward-rule list and item "1" in the time-bound list.
            temp = row.auto_forward_rule.Split(";"c)
            If temp.Length = 2 Then
                Dim Litem As ListItem
                Litem = DropDownListForwardRule.Items.FindByValue(temp(0))
                If Not IsNothing(Litem) Then
                    Litem.Selected = True
                Else
                    ' An unknown forward-rule value, or a stored string that does not split into
                    ' exactly two parts, falls back to the first forward-rule item. In those cases
                    ' the time-bound list stays unselected.
                    DropDownListForwardRule.SelectedIndex = 0
                End If
                'RadioButtonListTimeBound
                Litem = RadioButtonListTimeBound.Items.FindByValue(temp(1))
                If Not IsNothing(Litem) Then
                    Litem.Selected = True
                End If
            Else
                DropDownListForwardRule.SelectedIndex = 0
            End If

        End If
    End Sub

    ''' <summary>
    ''' Collects the controls into the three stored strings for the selected rule, saves the whole
    ''' dataset through the web service, and then redisplays that rule from the saved data.
    ''' </summary>
    Private Sub ButtonUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonUpdate.Click
        If DropDownListServiceRule.SelectedIndex > -1 Then
            Dim rule As String = DropDownListServiceRule.SelectedItem.Value
            Dim forward_rule, disable_forward, groups As String
            If CheckBoxIsDisableAutoForward.Checked Then
                disable_forward = "true"
            Else
                disable_forward = "false"
            End If

            forward_rule = ""
            groups = ""

            Dim Litem As ListItem
            ' Each checked group is appended with a trailing "~", so two checked groups give
            ' "a~b~". No checked groups give an empty string.
            For Each Litem In CheckBoxListGroups.Items
                If Litem.Selected Then
                    groups = groups + Litem.Value + "~"
                End If
            Next

            ' Both lists must have a selection to build "rule;bound". Otherwise "0;0" is stored,
            ' which load_servive_data will show as the first forward-rule item.
            If RadioButtonListTimeBound.SelectedIndex > -1 And DropDownListForwardRule.SelectedIndex > -1 Then
                forward_rule = DropDownListForwardRule.SelectedItem.Value + ";" + RadioButtonListTimeBound.SelectedItem.Value
            Else
                forward_rule = "0;0"
            End If

            ' This changes only the in-memory row. The following updateSetting call is what sends
            ' the full ServiceDs, with every table, back to the server.
            update_service(rule, disable_forward, forward_rule, groups)

            web_service.updateSetting(default_setting.service_user(), default_setting.service_password(), ServiceDs, default_setting.service_key(default_setting.service_user()))

            ' The dropdown is rebuilt from the dataset. Selection is cleared before the saved rule
            ' is reselected, because a DropDownList with more than one selected item throws when
            ' it renders.
            fill_service_rule()
            DropDownListServiceRule.SelectedIndex = -1
            DropDownListForwardRule.SelectedIndex = -1
            Dim tLitem As ListItem
            tLitem = DropDownListServiceRule.Items.FindByValue(rule)
            If Not IsNothing(tLitem) Then
                tLitem.Selected = True
            End If
            load_servive_data(rule)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the rule's row exists and was updated. A missing row, or any error
    ''' caught by On Error, returns the Boolean default False.
    ''' </summary>
    Public Function update_service(ByVal service_rule As String, ByVal is_disable_auto_forward As String, ByVal forward_rule As String, ByVal groups As String) As Boolean
        On Error GoTo err
        Dim row As ds_service.tbl_serviceRow
        row = ServiceDs.tbl_service.FindByservice_rule(service_rule)
        If Not IsNothing(row) Then
            row.auto_forward_groups = groups
            row.auto_forward_rule = forward_rule
            row.is_disable_auto_forward = is_disable_auto_forward
            ' The stamp records when this rule's settings were saved from this page.
            row.last_forward_time = Now
            Return True
        End If
        Exit Function
err:
    End Function

End Class
