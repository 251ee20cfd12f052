' Runs an administrator page that lists, shows, adds and edits service rules kept in a typed
' dataset fetched from and written back to a remote settings service. Page_Load checks the user,
' then refills service_ds from getSetting on every request, and on first load it reads
' query-string options to pick a service type, rule list and form contents. Each rule is keyed
' "Type;N", where Type is General, Proposal, Request or Broadcast/Forward and N is a number.
' fill_service_rule builds the rule list, select_control shows the matching view, and
' load_servive_data fills the form from the main row plus the type's detail row.
' ButtonUpdate_Click writes the form back through one save function, sends the whole dataset to
' updateSetting, then rebuilds the list and form for the saved key.
Imports System
Imports System.Linq
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports imrs.engine

Partial Class _service
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Client for the remote settings store: getSetting reads the dataset and updateSetting writes
    ''' it back, each time with the user, password and key taken from default_setting.
    ''' </summary>
    Dim web_service As New netshell_manager.ServiceGx
    ''' <summary>
    ''' In-page copy of all settings. Page_Load refills it on each request, and every list, form
    ''' fill and save in this page reads or changes it, never the remote store directly.
    ''' </summary>
    Dim service_ds As New ds_service


    ''' <summary>
    ''' Load runs before postback change and click events in the page lifecycle, so every handler
    ''' below works on the dataset fetched here in the same request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        '-----------------------check is web admin---------------------
        If User.Identity.IsAuthenticated Then
            If (default_setting.is_web_admin(User.Identity.Name) = False) Then
                ' Response.Redirect with only a URL ends the request, so a signed-in
                ' non-administrator never reaches the settings fetch below.
                Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=service.aspx")
            End If
        Else
            Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=service.aspx")
        End If
        '-----------------------------------------------------------------

        service_ds.Clear()
        ' Clearing before Merge leaves only the rows just returned by getSetting, with nothing
        ' from earlier in the request mixed in.
        service_ds.Merge(web_service.getSetting(default_setting.service_user(), default_setting.service_password(), default_setting.service_key(default_setting.service_user())))
        If Not IsPostBack Then
            ' Groups are only listed on first load; on postbacks the check box list keeps the
            ' items it was given then.
            fill_group()

            ' service_rule holds either a full key such as "Request;3" or only a type name;
            ' new_service is read only when service_rule is absent.
            Dim str As String = Request.QueryString("service_rule")
            If Not IsNothing(str) Then
                DropDownList_Service_Rule.Visible = True

                ' With the key "Request;3" this gives {"Request", "3"}: LBound picks the type,
                ' UBound picks the number.
                Dim Arr() As String = str.Split(";")

                ' The type part picks the view; a type that select_control does not know leaves
                ' the view unchanged.
                select_control(Arr(LBound(Arr)))
                If Arr.Length = 2 Then 'service_rule

                    DropDownList_Service_Type.SelectedValue = Arr(LBound(Arr)) 'service type 
                    fill_service_rule(Arr(LBound(Arr)))
                    ' The list holds only the numbers, so the entry is found by the suffix, e.g.
                    ' "3"; when no rule of that number exists, "new service rule" stays selected.
                    Dim Li_sr As ListItem = DropDownList_Service_Rule.Items.FindByValue(Arr(UBound(Arr)))
                    If Not IsNothing(Li_sr) Then
                        Li_sr.Selected = True
                    End If
                    ' The full key is passed on as is, because rows in tbl_service are found by
                    ' the whole "Type;N" string.
                    load_servive_data(str)
                Else 'service_type
                    ' A type given alone, with no ";", shows that type's view, while the rule list
                    ' is filled from General rows.
                    fill_service_rule("General")
                End If
            Else
                str = Request.QueryString("new_service")
                If Not IsNothing(str) Then

                    ' Only "general" is trimmed before matching; "proposal" and "request" must
                    ' match exactly, and any other value opens a new Broadcast/Forward rule.
                    If str.Trim.Equals("general") Then
                        fill_service_rule("General")
                        select_control("General")
                        load_servive_data("General;new service rule")
                    ElseIf str.Equals("proposal") Then
                        fill_service_rule("Proposal")
                        select_control("Proposal")
                        load_servive_data("Proposal;new service rule")
                    ElseIf str.Equals("request") Then
                        fill_service_rule("Request")
                        select_control("Request")
                        load_servive_data("Request;new service rule")
                    Else
                        fill_service_rule("Broadcast/Forward")
                        select_control("Broadcast/Forward")
                        load_servive_data("Broadcast/Forward;new service rule")
                    End If
                Else
                    ' With no query string the page starts on the General view with its rule list
                    ' and an empty form.
                    select_control("General") 'fist load
                    fill_service_rule("General")
                End If

            End If
            ' Binds every data-bound expression on the page once, only on first load.
            Me.DataBind()
        End If


    End Sub
    ''' <summary>
    ''' Changing the type rebuilds the rule list and loads its first entry. That entry is always
    ''' "new service rule", so the form shows the blank template for the new type.
    ''' </summary>
    Protected Sub DropDownList_Service_Type_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropDownList_Service_Type.SelectedIndexChanged
        If DropDownList_Service_Type.SelectedIndex > -1 Then
            select_control(DropDownList_Service_Type.SelectedItem.Value)
            fill_service_rule(DropDownList_Service_Type.SelectedItem.Value)
            If DropDownList_Service_Rule.Items.Count > 0 Then
                load_servive_data(DropDownList_Service_Type.SelectedItem.Value & ";" & DropDownList_Service_Rule.Items(0).Value)
            Else
                ' fill_service_rule always adds the new entry, so the list is never empty. This key matches
                ' neither a new-service key nor a row, so the form is cleared and ButtonUpdate is
                ' disabled.
                load_servive_data("#####################")
            End If

        End If
    End Sub
    '--------------------------------------------------------------------------------------
    Private Sub select_control(ByVal str As String)
        ' Maps each type to its view: General 0, Request 1, Proposal 2, Broadcast/Forward 3. The
        ' comparison is exact and case-sensitive.
        If str.Equals("General") Then
            MultiViewService.ActiveViewIndex = 0
        ElseIf str.Equals("Broadcast/Forward") Then
            MultiViewService.ActiveViewIndex = 3
        ElseIf str.Equals("Proposal") Then
            MultiViewService.ActiveViewIndex = 2
        ElseIf str.Equals("Request") Then
            MultiViewService.ActiveViewIndex = 1
        End If
    End Sub
    ''' <summary>
    ''' For type "Proposal" and rows "Proposal;1", "General;2" and "Proposal;4", the list becomes
    ''' "new service rule", "1", "4", in table row order.
    ''' </summary>
    Private Sub fill_service_rule(ByVal type As String)
        DropDownList_Service_Rule.Items.Clear()
        ' The "new service rule" entry comes first, also for an empty store, so that the first
        ' service can be added. Entries hold only the suffix N of "Type;N", and rules that do not
        ' split into exactly two parts are left out.
            Dim Ar() As String
            Dim li As New ListItem
            li.Text = "new service rule"
            li.Value = "new service rule"
            DropDownList_Service_Rule.Items.Add(li)
        If service_ds.tbl_service.Rows.Count > 0 Then
            For i As Integer = 0 To service_ds.tbl_service.Rows.Count - 1
                Dim rws As ds_service.tbl_serviceRow = service_ds.tbl_service.Rows(i)
                If Not IsNothing(rws) Then
                    ' Only rows whose service_type equals the requested type exactly are listed.
                    If rws.service_type.Equals(type) Then
                        Ar = rws.service_rule.Split(";")
                        If Ar.Length = 2 Then
                            li = New ListItem
                            li.Text = Ar(UBound(Ar))
                            li.Value = Ar(UBound(Ar))
                            DropDownList_Service_Rule.Items.Add(li)
                        End If
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Each item is added from one string, so its text and value are both "group_id;group_name";
    ''' the forward string of a Group rule is matched against that value.
    ''' </summary>
    Private Sub fill_group()
        ChklstGroups.Items.Clear()
        If service_ds.tbl_group.Rows.Count > 0 Then
            For i As Integer = 0 To service_ds.tbl_group.Rows.Count - 1
                Dim rw As ds_service.tbl_groupRow = service_ds.tbl_group.Rows(i)
                If Not IsNothing(rw) Then
                    ChklstGroups.Items.Add(rw.group_id & ";" & rw.group_name)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the key from the selected type and the selected rule number and loads that rule, or
    ''' the blank template when "new service rule" is chosen.
    ''' </summary>
    Private Sub DropDownList_Service_Rule_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropDownList_Service_Rule.SelectedIndexChanged
        If DropDownList_Service_Type.SelectedIndex > -1 Then

            select_control(DropDownList_Service_Type.SelectedItem.Value)
            load_servive_data(DropDownList_Service_Type.SelectedItem.Value & ";" & DropDownList_Service_Rule.SelectedItem.Value)
        End If

    End Sub

    ''' <summary>
    ''' A key of the form "Type;new service rule" fills that type's blank template. Any other key is
    ''' looked up in tbl_service and then in the type's detail table. An unknown key clears the
    ''' form.
    ''' </summary>
    Private Sub load_servive_data(ByVal key As String)
        If key.Equals("General;new service rule") Then
            TextBox_Service_Name.Text = "[new general service]"
            TextBox_description.Text = "[new general service]"
            TextBox_Category.Text = "General"
            TextBox_KeywordV1.Text = "[keyword1];[keyword2];[keyword3];[keyword4];"
            TextBox_Return_Message.Text = "new general service comming soon..."

            DropDownList_Service_Type.SelectedValue = "General"
            DropDownList_Service_Rule.SelectedValue = "new service rule"

            ' New services start disabled, show "Add Service", and default to the first login
            ' choice. These template branches leave ButtonUpdate.Enabled as it already was.
            CheckBox_Is_disable_service.Checked = True
            ButtonUpdate.Text = "Add Service"
            RadioButtonListLogin.SelectedIndex = 0

        ElseIf key.Equals("Proposal;new service rule") Then

            TextBox_Service_Name.Text = "[new proposal service]"
            TextBox_description.Text = "[new proposal service]"
            TextBox_Category.Text = "Proposal"
            TextBox_KeywordV3.Text = "[keyword1];[keyword2];[keyword3];[keyword4];"
            TextBox_Item_name.Text = "[new item]"
            TextBox_Current_rate.Text = "100.00"
            RadioButtonList_Proposal_Type.SelectedIndex = 0

            DropDownList_Service_Type.SelectedValue = "Proposal"
            DropDownList_Service_Rule.SelectedValue = "new service rule"

            CheckBox_Is_disable_service.Checked = True
            ButtonUpdate.Text = "Add Service"
            RadioButtonListLogin.SelectedIndex = 0

        ElseIf key.Equals("Request;new service rule") Then

            TextBox_Service_Name.Text = "[new request service]"
            TextBox_description.Text = "[new request service]"
            TextBox_Category.Text = "Request"
            TextBox_KeywordV2.Text = "[keyword1];[keyword2];[keyword3];[keyword4];"
            TextBox_Server_Address.Text = "localhost"
            TextBox_Server_Port.Text = "9102"
            DropDownList_Server_Address_by.SelectedIndex = 0
            TextBox_Service_User.Text = ""
            TextBox_Service_User_Password.Text = ""

            DropDownList_Service_Type.SelectedValue = "Request"
            DropDownList_Service_Rule.SelectedValue = "new service rule"

            CheckBox_Is_disable_service.Checked = True
            ButtonUpdate.Text = "Add Service"
            RadioButtonListLogin.SelectedIndex = 0

        ElseIf key.Equals("Broadcast/Forward;new service rule") Then

            RadioButtonList_Keyword_Number.SelectedIndex = 0
            RadioButtonListForward_Type.SelectedIndex = 0
            TextBox_Service_Name.Text = "[new broadcast forward service]"
            TextBox_description.Text = "[new broadcast forward service]"
            TextBox_Category.Text = "Broadcast/Forward"
            TextBox_Keyword_mobile_number.Text = "[keyword1];[keyword2];[keyword3];[keyword4];"

            DropDownList_Service_Type.SelectedValue = "Broadcast/Forward"
            DropDownList_Service_Rule.SelectedValue = "new service rule"
            CheckBox_Is_disable_service.Checked = True
            ButtonUpdate.Text = "Add Service"
            RadioButtonListLogin.SelectedIndex = 0
            ' SelectedIndex was set to 0 just above, so only the first case applies here and no
            ' forward view is shown.
            If RadioButtonListForward_Type.SelectedIndex = 0 Then
                MultiViewFW.ActiveViewIndex = -1
            ElseIf RadioButtonListForward_Type.SelectedIndex = 1 Then
                MultiViewFW.ActiveViewIndex = 0
            ElseIf RadioButtonListForward_Type.SelectedIndex = 2 Then
                MultiViewFW.ActiveViewIndex = 1
            ElseIf RadioButtonListForward_Type.SelectedIndex = 3 Then ' mobile number
                MultiViewFW.ActiveViewIndex = 1

            End If
        Else
            ' Before the lookup the button is labelled for an update, since a found row means
            ' ButtonUpdate_Click will save to this existing key.
            ButtonUpdate.Text = "Update Service"
            Dim rw As ds_service.tbl_serviceRow = service_ds.tbl_service.FindByservice_rule(key)

            If Not IsNothing(rw) Then
                TextBox_Service_Name.Text = rw.service_name
                TextBox_description.Text = rw.service_description
                TextBox_Category.Text = rw.category
                ' Flags are stored as the strings "true" and "false"; any other text, including
                ' "True", counts as false.
                If rw.is_disable_service.Equals("true") Then
                    CheckBox_Is_disable_service.Checked = True
                Else
                    CheckBox_Is_disable_service.Checked = False
                End If

                If rw.is_login_required.Equals("true") Then
                    RadioButtonListLogin.SelectedIndex = 0
                Else
                    RadioButtonListLogin.SelectedIndex = 1
                End If
                ' The main row holds the shared fields and the keyword; the type's detail table
                ' holds the rest under the same service_rule key.
                If rw.service_type.Equals("Broadcast/Forward") Then 'fill control fw
                    ' keyword_number_by "Keyword" selects the first choice; any other stored value
                    ' selects the mobile number choice.
                    If rw.keyword_number_by.Equals("Keyword") Then
                        RadioButtonList_Keyword_Number.SelectedIndex = 0
                    Else
                        RadioButtonList_Keyword_Number.SelectedIndex = 1
                    End If
                    TextBox_Keyword_mobile_number.Text = rw.keyword_number
                    Dim rws As ds_service.tbl_forward_brodcast_serviceRow = service_ds.tbl_forward_brodcast_service.FindByservice_rule(key)
                    If Not IsNothing(rws) Then
                        ChklstGroups.ClearSelection()
                        ' The matching radio item is marked selected first; for the four known
                        ' forward types, the SelectedIndex assignments below set the index
                        ' explicitly.
                        Dim li_type As ListItem = RadioButtonListForward_Type.Items.FindByValue(rws.forward_type)
                        If Not IsNothing(li_type) Then
                            li_type.Selected = True
                        End If
                        ' Forward type indexes are 0 All Users, 1 Group, 2 E mail Address and 3
                        ' Mobile Number; the email and mobile cases also show their input box and
                        ' fill it from forward.
                        If rws.forward_type.Equals("All Users") Then
                            RadioButtonListForward_Type.SelectedIndex = 0
                        ElseIf rws.forward_type.Equals("Mobile Number") Then
                            Label_V5.Text = "Mobile Number"
                            RadioButtonListForward_Type.SelectedIndex = 3
                            TextBox_mobile_number_mv_mobile.Visible = True
                            TextBox_mobile_number_mv_mobile.Text = rws.forward
                        ElseIf rws.forward_type.Equals("E mail Address") Then
                            Label_V5.Text = "E Mail Address"
                            RadioButtonListForward_Type.SelectedIndex = 2
                            TextBox_EmailAddress_mv_email.Visible = True
                            TextBox_EmailAddress_mv_email.Text = rws.forward
                        ElseIf rws.forward_type.Equals("Group") Then
                            RadioButtonListForward_Type.SelectedIndex = 1
                            ' The forward value is a "~"-separated list such as
                            ' "1;staff~3;sales~". The empty piece after the last "~" matches no
                            ' item, and each other piece ticks the group whose value equals it.
                            Dim group_arr() As String = rws.forward.Split("~")
                            Dim li As ListItem
                            For j As Integer = 0 To group_arr.Length - 1
                                If ChklstGroups.Items.Count > 0 Then
                                    li = ChklstGroups.Items.FindByValue(group_arr(j))
                                    If Not IsNothing(li) Then
                                        li.Selected = True
                                    End If
                                End If
                            Next
                        End If
                        ' Forward views: Group shows view 0, Mobile Number view 1, E mail Address
                        ' view 2, and All Users (index 0) shows none.
                        If RadioButtonListForward_Type.SelectedIndex = 0 Then
                            MultiViewFW.ActiveViewIndex = -1
                        ElseIf RadioButtonListForward_Type.SelectedIndex = 1 Then
                            MultiViewFW.ActiveViewIndex = 0
                        ElseIf RadioButtonListForward_Type.SelectedIndex = 2 Then 'Email address
                            MultiViewFW.ActiveViewIndex = 2
                        ElseIf RadioButtonListForward_Type.SelectedIndex = 3 Then ' mobile number
                            MultiViewFW.ActiveViewIndex = 1

                        End If

                    End If

                ElseIf rw.service_type.Equals("General") Then '------------ fill dialog

                    ' For a General rule the keyword is always filled from the main row; the
                    ' return message is filled only when the detail row exists.
                    TextBox_KeywordV1.Text = rw.keyword_number
                    Dim rws As ds_service.tbl_general_serviceRow = service_ds.tbl_general_service.FindByservice_rule(key)
                    If Not IsNothing(rws) Then
                        TextBox_Return_Message.Text = rws.return_message

                    End If
                ElseIf rw.service_type.Equals("Proposal") Then
                    Dim rws As ds_service.tbl_proposal_serviceRow = service_ds.tbl_proposal_service.FindByservice_rule(key)
                    If Not IsNothing(rws) Then
                        TextBox_KeywordV3.Text = rw.keyword_number
                        TextBox_Item_name.Text = rws.proposal_item
                        TextBox_Current_rate.Text = rws.proposal_rate_current
                        ' Only the exact value "buy" selects the first proposal choice; every
                        ' other value selects the second.
                        If rws.proposal_type.Equals("buy") Then
                            RadioButtonList_Proposal_Type.SelectedIndex = 0
                        Else
                            RadioButtonList_Proposal_Type.SelectedIndex = 1
                        End If
                    End If
                ElseIf rw.service_type.Equals("Request") Then
                    Dim rws As ds_service.tbl_request_serviceRow = service_ds.tbl_request_service.FindByservice_rule(key)
                    If Not IsNothing(rws) Then
                        TextBox_KeywordV2.Text = rw.keyword_number
                        TextBox_Server_Address.Text = rws.request_address
                        TextBox_Server_Port.Text = rws.request_port

                        Dim lis_add_by As ListItem = DropDownList_Server_Address_by.Items.FindByValue(rws.request_address_by)
                        If Not IsNothing(lis_add_by) Then
                            ' Clearing the list selection first leaves the found item as the only
                            ' selected one in the drop-down.
                            DropDownList_Server_Address_by.SelectedIndex = -1
                            lis_add_by.Selected = True
                        End If
                        TextBox_Service_User.Text = rws.service_user
                        TextBox_Service_User_Password.Text = rws.user_password
                    End If
                End If
                ' A row was found, so the update is allowed.
                ButtonUpdate.Enabled = True
            Else
                ' No row for this key: the button is disabled and the text fields and lists are
                ' emptied, so nothing from an earlier rule stays on screen.
                ButtonUpdate.Enabled = False
                TextBox_Service_Name.Text = ""
                TextBox_description.Text = ""
                TextBox_Category.Text = ""
                TextBox_KeywordV1.Text = ""
                TextBox_Return_Message.Text = ""
                TextBox_Item_name.Text = ""
                TextBox_Current_rate.Text = ""
                TextBox_Server_Address.Text = ""
                TextBox_Server_Port.Text = ""
                DropDownList_Server_Address_by.SelectedIndex = -1
                TextBox_Service_User.Text = ""
                TextBox_Service_User_Password.Text = ""
                RadioButtonList_Keyword_Number.SelectedIndex = -1
                RadioButtonListForward_Type.SelectedIndex = -1
                TextBox_Service_Name.Text = ""
                TextBox_description.Text = ""
                TextBox_Category.Text = ""
                TextBox_Keyword_mobile_number.Text = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Re-shows the view of the current type, then relabels the keyword box: choice 1 means a
    ''' mobile number, any other choice means a keyword.
    ''' </summary>
    Private Sub RadioButtonList_Keyword_Number_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonList_Keyword_Number.SelectedIndexChanged
        If DropDownList_Service_Type.SelectedIndex > -1 Then
            select_control(DropDownList_Service_Type.SelectedItem.Value)

        End If
        If RadioButtonList_Keyword_Number.SelectedIndex = 1 Then
            Label15.Text = "Mobile Number"
        Else
            Label15.Text = "Keyword"
        End If
    End Sub

    ''' <summary>
    ''' Switching the forward type refetches the settings, re-shows the type view, updates the
    ''' keyword label and then shows the input view for the new forward type.
    ''' </summary>
    Private Sub RadioButtonListForward_Type_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListForward_Type.SelectedIndexChanged
        If DropDownList_Service_Type.SelectedIndex > -1 Then

            service_ds.Clear()
            service_ds.Merge(web_service.getSetting(default_setting.service_user(), default_setting.service_password(), default_setting.service_key(default_setting.service_user())))
            select_control(DropDownList_Service_Type.SelectedItem.Value)

        End If
        If RadioButtonList_Keyword_Number.SelectedIndex = 1 Then
            Label15.Text = "Mobile Number"
        Else
            Label15.Text = "Keyword"
        End If
        ' Uses the same index-to-view mapping as load_servive_data: -1 for All Users, 0 for Group,
        ' 2 for email, 1 for mobile.
        If RadioButtonListForward_Type.SelectedIndex = 0 Then
            MultiViewFW.ActiveViewIndex = -1
        ElseIf RadioButtonListForward_Type.SelectedIndex = 1 Then
            MultiViewFW.ActiveViewIndex = 0
        ElseIf RadioButtonListForward_Type.SelectedIndex = 2 Then
            MultiViewFW.ActiveViewIndex = 2
        ElseIf RadioButtonListForward_Type.SelectedIndex = 3 Then
            MultiViewFW.ActiveViewIndex = 1
        End If
    End Sub


    '===============================================================================

    Private Sub ButtonUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonUpdate.Click

        ' Nothing is saved unless a type is selected; the type decides which save function runs
        ' and which key prefix is used.
        If DropDownList_Service_Type.SelectedIndex > -1 Then
            select_control(DropDownList_Service_Type.SelectedItem.Value)
            Dim service_rule As String
            ' For a new rule the next free number for this type is computed, e.g. existing
            ' "Proposal;1" and "Proposal;4" give "5"; otherwise the selected number is reused and
            ' its rows are updated.
            If DropDownList_Service_Rule.SelectedValue = "new service rule" Then
                service_rule = new_service_rule(DropDownList_Service_Type.SelectedItem.Value)
            Else
                service_rule = DropDownList_Service_Rule.SelectedItem.Value
            End If

            ' The check box is stored as the lower-case text the loading code compares against.
            Dim disable As String
            If CheckBox_Is_disable_service.Checked Then
                disable = "true"
            Else
                disable = "false"
            End If

            ' A save that fails returns Nothing, and the half-changed rows are then not stored.
            Dim saved As Boolean = True
            ' Each save gets only the rule number; the function adds the type prefix. The keyword
            ' mode is passed as the fixed text "Keyword" for the General, Proposal and Request
            ' types.
            If DropDownList_Service_Type.SelectedItem.Value.Equals("General") Then
                saved = save_general_service(service_rule, TextBox_Service_Name.Text, "Keyword", TextBox_KeywordV1.Text, _
                TextBox_Return_Message.Text, RadioButtonListLogin.SelectedItem.Value, disable, TextBox_description.Text, TextBox_Category.Text)

            ElseIf DropDownList_Service_Type.SelectedItem.Value.Equals("Proposal") Then
                saved = save_proposal_service(service_rule, TextBox_Service_Name.Text, "Keyword", TextBox_KeywordV3.Text, _
                RadioButtonListLogin.SelectedItem.Value, disable, _
                RadioButtonList_Proposal_Type.SelectedItem.Value, TextBox_Item_name.Text, TextBox_Current_rate.Text, TextBox_description.Text, TextBox_Category.Text)
            ElseIf DropDownList_Service_Type.SelectedItem.Value.Equals("Request") Then
                saved = save_request_service(service_rule, TextBox_Service_Name.Text, "Keyword", TextBox_KeywordV2.Text, DropDownList_Server_Address_by.SelectedItem.Value, TextBox_Server_Address.Text, TextBox_Server_Port.Text, _
                                     RadioButtonListLogin.SelectedItem.Value, disable, TextBox_Service_User.Text, TextBox_Service_User_Password.Text, TextBox_description.Text, TextBox_Category.Text)

            ElseIf DropDownList_Service_Type.SelectedItem.Value.Equals("Broadcast/Forward") Then '---------- FOuard
                ' The forward text depends on the forward type: the mobile or email box, the
                ' ticked group values joined with "~", or an empty string for All Users.
                Dim Forward As String = ""
                If RadioButtonListForward_Type.SelectedIndex = 3 Then 'Mobile number
                    Forward = TextBox_mobile_number_mv_mobile.Text
                ElseIf RadioButtonListForward_Type.SelectedIndex = 2 Then 'Email Address
                    Forward = TextBox_EmailAddress_mv_email.Text
                ElseIf RadioButtonListForward_Type.SelectedIndex = 1 Then
                    ' Groups "1;staff" and "3;sales" ticked give "1;staff~3;sales~", the form
                    ' load_servive_data splits on "~".
                    For Each li As ListItem In ChklstGroups.Items
                        If li.Selected Then
                            Forward &= li.Value & "~"
                        End If
                    Next
                End If
                ' Broadcast/Forward is the only type whose keyword mode comes from the form rather
                ' than the fixed "Keyword" text.
                saved = save_forward_broadcast_service(service_rule, TextBox_Service_Name.Text, _
                RadioButtonList_Keyword_Number.SelectedItem.Value, TextBox_Keyword_mobile_number.Text, _
                RadioButtonListForward_Type.SelectedItem.Value, Forward, RadioButtonListLogin.SelectedItem.Value, _
                disable, TextBox_description.Text, TextBox_Category.Text)
            End If

            ' The whole dataset, with every type's rows, is sent back in one call, and only after
            ' the save function returned True.
            If saved Then web_service.updateSetting(default_setting.service_user(), default_setting.service_password(), service_ds, default_setting.service_key(default_setting.service_user()))
            DropDownList_Service_Rule.Visible = True
            select_control(DropDownList_Service_Type.SelectedItem.Value)

            ' The list is rebuilt after the save so a newly added number appears in it; it is then
            ' selected below.
            fill_service_rule(DropDownList_Service_Type.SelectedItem.Value)

            Dim li_ser_role As ListItem = DropDownList_Service_Rule.Items.FindByValue(service_rule)


            If Not IsNothing(li_ser_role) Then

                li_ser_role.Selected = True
            End If

            DropDownList_Service_Type.Enabled = True
            ' Reloading by the saved key shows the stored values and switches the button text to
            ' "Update Service".
            load_servive_data(DropDownList_Service_Type.SelectedItem.Value & ";" & service_rule)

        End If


    End Sub
    '================================Save General==============================================================


    Function save_general_service(ByVal service_rule As String, ByVal service_name As String, ByVal keyword_number_by As String, _
                ByVal Keyword_Number As String, ByVal Return_Message As String, _
                ByVal is_login_required As String, ByVal is_disable_service As String, _
                ByVal description As String, Optional ByVal category As String = "Genral")
        ' Any error jumps to err_handel and the function returns Nothing instead of True.
        ' ButtonUpdate_Click then leaves the store unchanged.
        On Error GoTo err_handel
        ' Both rows are found by the full key, e.g. "General;8"; the detail table uses the same
        ' service_rule key as the main table.
        Dim serv As ds_service.tbl_serviceRow = service_ds.tbl_service.FindByservice_rule("General;" & service_rule)
        Dim serv_det As ds_service.tbl_general_serviceRow = service_ds.tbl_general_service.FindByservice_rule("General;" & service_rule)

        ' Existing rows are updated only when both are found. If only one exists, the Else branch
        ' adds both, and adding a row whose key is already present raises an error that goes to
        ' err_handel.
        If Not IsNothing(serv) And Not IsNothing(serv_det) Then
            '------------------------------
            serv.service_type = "General"
            serv.service_rule = "General;" & service_rule
            serv.service_name = service_name
            serv.keyword_number_by = keyword_number_by
            serv.keyword_number = Keyword_Number
            serv.is_login_required = is_login_required
            serv.is_disable_service = is_disable_service
            serv.category = category
            serv.service_description = description
            serv.update_time = Now
            '------------------------------
            serv_det.service_rule = "General;" & service_rule
            serv_det.return_message = Return_Message
        Else
            ' A new rule gets its forward time set to now and auto-forwarding set to no groups,
            ' rule "Never" and disabled.
            serv = service_ds.tbl_service.Newtbl_serviceRow
            '------------------------------
            serv.service_type = "General"
            serv.service_rule = "General;" & service_rule
            serv.service_name = service_name
            serv.keyword_number_by = keyword_number_by
            serv.keyword_number = Keyword_Number
            serv.is_login_required = is_login_required
            serv.is_disable_service = is_disable_service
            serv.category = category
            serv.service_description = description
            serv.update_time = Now()
            serv.last_forward_time = Now()
            serv.auto_forward_groups = ""
            serv.auto_forward_rule = "Never"
            serv.is_disable_auto_forward = "true"
            service_ds.tbl_service.Addtbl_serviceRow(serv)

            serv_det = service_ds.tbl_general_service.Newtbl_general_serviceRow
            '------------------------------
            serv_det.service_rule = "General;" & service_rule
            serv_det.return_message = Return_Message
            service_ds.tbl_general_service.Addtbl_general_serviceRow(serv_det)
        End If
        ' The function has no declared return type, so it returns an Object: True here, Nothing
        ' from err_handel, and Nothing becomes False in the Boolean that ButtonUpdate_Click
        ' assigns it to.
        Return True
err_handel: Return Nothing
    End Function
    ''' <summary>
    ''' Finds the largest number already used by this type and returns the next one: rows
    ''' "General;2", "General;7" and "Proposal;9" give "8" for General, and an empty table gives
    ''' "1".
    ''' </summary>
    Private Function new_service_rule(ByVal type As String) As String
        Dim rule As Integer = 0

        If service_ds.tbl_service.Rows.Count > 0 Then

            Dim Ar() As String
            For i As Integer = 0 To service_ds.tbl_service.Rows.Count - 1
                Dim rws As ds_service.tbl_serviceRow = service_ds.tbl_service.Rows(i)
                If Not IsNothing(rws) Then
                    If rws.service_type.Equals(type) Then
                        Ar = rws.service_rule.Split(";")
                        If Ar.Length = 2 Then

                            ' Only keys that split into exactly two parts are counted; CInt of a
                            ' non-numeric suffix raises an error here, since this function has no
                            ' error handler.
                            If rule < CInt(Ar(UBound(Ar))) Then
                                rule = CInt(Ar(UBound(Ar)))
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' The Integer is returned as its decimal text, so the result is only the suffix N. The save
        ' functions add the "Type;" prefix.
        Return rule + 1
    End Function
    ''' <summary>
    ''' Saves a Proposal rule the same way as the General save: update both rows when both exist,
    ''' otherwise add a new pair, and return True, or Nothing on any error.
    ''' </summary>
    Function save_proposal_service(ByVal service_rule As String, ByVal service_name As String, ByVal keyword_number_by As String, _
    ByVal Keyword_Number As String, _
    ByVal is_login_required As String, ByVal is_disable_service As String, _
   ByVal proposal_type As String, ByVal proposal_item As String, ByVal proposal_rate_current As String, _
   ByVal description As String, Optional ByVal category As String = "Genral")
        On Error GoTo err_handel
        Dim serv As ds_service.tbl_serviceRow = service_ds.tbl_service.FindByservice_rule("Proposal;" & service_rule)
        Dim serv_det As ds_service.tbl_proposal_serviceRow = service_ds.tbl_proposal_service.FindByservice_rule("Proposal;" & service_rule)

        If Not IsNothing(serv) And Not IsNothing(serv_det) Then
            '------------------------------
            serv.service_type = "Proposal"
            serv.service_rule = "Proposal;" & service_rule
            serv.service_name = service_name
            serv.keyword_number_by = keyword_number_by
            serv.keyword_number = Keyword_Number
            serv.is_login_required = is_login_required
            serv.is_disable_service = is_disable_service
            serv.category = category
            serv.service_description = description
            serv.update_time = Now
            '------------------------------
            serv_det.service_rule = "Proposal;" & service_rule

            serv_det.proposal_type = proposal_type
            serv_det.proposal_item = proposal_item
            serv_det.proposal_rate_current = proposal_rate_current
            ' On update the stored range only widens: with min "90", max "110" and a new current
            ' rate "120", max becomes "120" and min is unchanged. CDbl of non-numeric text goes to
            ' err_handel.
            If CDbl(serv_det.proposal_rate_min) > CDbl(proposal_rate_current) Then
                serv_det.proposal_rate_min = proposal_rate_current
            End If
            If CDbl(serv_det.proposal_rate_max) < CDbl(proposal_rate_current) Then
                serv_det.proposal_rate_max = proposal_rate_current
            End If
        Else
            ' Both new rows are created before either is added, and the main row is added before
            ' the detail row.
            serv = service_ds.tbl_service.Newtbl_serviceRow
            serv_det = service_ds.tbl_proposal_service.Newtbl_proposal_serviceRow
            '------------------------------
            serv.service_type = "Proposal"
            serv.service_rule = "Proposal;" & service_rule
            serv.service_name = service_name
            serv.keyword_number_by = keyword_number_by
            serv.keyword_number = Keyword_Number
            serv.is_login_required = is_login_required
            serv.is_disable_service = is_disable_service
            serv.category = category
            serv.service_description = description

            serv.update_time = Now
            serv.last_forward_time = Now

            serv_det.service_rule = "Proposal;" & service_rule

            serv_det.proposal_type = proposal_type
            serv_det.proposal_item = proposal_item
            serv_det.proposal_rate_current = proposal_rate_current
            ' A new proposal starts with its minimum, maximum and current rates all equal to the
            ' given rate.
            serv_det.proposal_rate_min = proposal_rate_current
            serv_det.proposal_rate_max = proposal_rate_current


            serv.auto_forward_groups = ""
            serv.auto_forward_rule = "Never"
            serv.is_disable_auto_forward = "true"
            service_ds.tbl_service.Addtbl_serviceRow(serv)
            service_ds.tbl_proposal_service.Addtbl_proposal_serviceRow(serv_det)
        End If
        Return True
err_handel: Return Nothing
    End Function
    ''' <summary>
    ''' Saves a Request rule: the detail row holds the server address, how it is given, the port and
    ''' the service user's name and password, all stored as the given strings.
    ''' </summary>
    Function save_request_service(ByVal service_rule As String, ByVal service_name As String, ByVal keyword_number_by As String, _
 ByVal Keyword_Number As String, ByVal Request_address_by As String, ByVal Request_Address As String, ByVal Request_Port As String, _
 ByVal is_login_required As String, ByVal is_disable_service As String, _
 ByVal Service_User As String, ByVal User_Password As String, ByVal description As String, Optional ByVal category As String = "Genral")
        On Error GoTo err_handel
        Dim serv As ds_service.tbl_serviceRow = service_ds.tbl_service.FindByservice_rule("Request;" & service_rule)
        Dim serv_det As ds_service.tbl_request_serviceRow = service_ds.tbl_request_service.FindByservice_rule("Request;" & service_rule)
        ' As in the other save functions, both rows must exist for an update; otherwise a new pair
        ' keyed "Request;N" is added.
        If Not IsNothing(serv) And Not IsNothing(serv_det) Then
            '------------------------------
            serv.service_type = "Request"
            serv.service_rule = "Request;" & service_rule
            serv.service_name = service_name
            serv.keyword_number_by = keyword_number_by
            serv.keyword_number = Keyword_Number
            serv.is_login_required = is_login_required
            serv.is_disable_service = is_disable_service
            serv.category = category
            serv.service_description = description
            serv.update_time = Now
            '------------------------------
            serv_det.service_rule = "Request;" & service_rule
            serv_det.request_address_by = Request_address_by
            serv_det.request_address = Request_Address
            serv_det.request_port = Request_Port
            serv_det.service_user = Service_User
            serv_det.user_password = User_Password

        Else
            ' Here the detail row is added before the main row, with the same auto-forward
            ' defaults for the main row as the other types.
            serv = service_ds.tbl_service.Newtbl_serviceRow
            serv_det = service_ds.tbl_request_service.Newtbl_request_serviceRow
            '------------------------------
            serv.service_type = "Request"
            serv.service_rule = "Request;" & service_rule
            serv.service_name = service_name
            serv.keyword_number_by = keyword_number_by
            serv.keyword_number = Keyword_Number
            serv.is_login_required = is_login_required
            serv.is_disable_service = is_disable_service
            serv.category = category
            serv.service_description = description
            serv.update_time = Now
            serv.last_forward_time = Now
            '-----------------------
            serv_det.service_rule = "Request;" & service_rule
            serv_det.request_address_by = Request_address_by
            serv_det.request_address = Request_Address
            serv_det.request_port = Request_Port
            serv_det.service_user = Service_User
            serv_det.user_password = User_Password
            serv.auto_forward_groups = ""
            serv.auto_forward_rule = "Never"
            serv.is_disable_auto_forward = "true"
            service_ds.tbl_request_service.Addtbl_request_serviceRow(serv_det)
            service_ds.tbl_service.Addtbl_serviceRow(serv)
        End If
        Return True
err_handel: Return Nothing
    End Function

    ''' <summary>
    ''' Saves a Broadcast/Forward rule: the detail row stores the forward type and the forward
    ''' target text built by ButtonUpdate_Click.
    ''' </summary>
    Function save_forward_broadcast_service(ByVal service_rule As String, ByVal service_name As String, ByVal keyword_number_by As String, _
 ByVal Keyword_Number As String, ByVal Forward_Type As String, ByVal Forward As String, _
 ByVal is_login_required As String, ByVal is_disable_service As String, _
 ByVal description As String, Optional ByVal category As String = "Genral")
        On Error GoTo err_handel
        Dim serv As ds_service.tbl_serviceRow = service_ds.tbl_service.FindByservice_rule("Broadcast/Forward;" & service_rule)
        Dim serv_det As ds_service.tbl_forward_brodcast_serviceRow = service_ds.tbl_forward_brodcast_service.FindByservice_rule("Broadcast/Forward;" & service_rule)
        ' Both rows found means the rule exists and is updated in place; the key fields are
        ' rewritten with the same "Broadcast/Forward;N" value.
        If Not IsNothing(serv) And Not IsNothing(serv_det) Then
            '------------------------------
            serv.service_type = "Broadcast/Forward"
            serv.service_rule = "Broadcast/Forward;" & service_rule
            serv.service_name = service_name
            serv.keyword_number_by = keyword_number_by
            serv.keyword_number = Keyword_Number
            serv.is_login_required = is_login_required
            serv.is_disable_service = is_disable_service
            serv.category = category
            serv.service_description = description
            serv.update_time = Now
            '------------------------------
            serv_det.service_rule = "Broadcast/Forward;" & service_rule
            serv_det.forward_type = Forward_Type
            serv_det.forward = Forward

        Else
            ' A new Broadcast/Forward rule gets the same auto-forward defaults as the other types:
            ' no groups, rule "Never", auto-forward disabled.
            serv = service_ds.tbl_service.Newtbl_serviceRow
            serv_det = service_ds.tbl_forward_brodcast_service.Newtbl_forward_brodcast_serviceRow
            '------------------------------
            serv.service_type = "Broadcast/Forward"
            serv.service_rule = "Broadcast/Forward;" & service_rule
            serv.service_name = service_name
            serv.keyword_number_by = keyword_number_by
            serv.keyword_number = Keyword_Number
            serv.is_login_required = is_login_required
            serv.is_disable_service = is_disable_service
            serv.category = category
            serv.service_description = description
            serv.update_time = Now
            serv.last_forward_time = Now
            '-----------------------
            serv_det.service_rule = "Broadcast/Forward;" & service_rule
            serv_det.forward_type = Forward_Type
            serv_det.forward = Forward
            serv.auto_forward_groups = ""
            serv.auto_forward_rule = "Never"
            serv.is_disable_auto_forward = "true"
            service_ds.tbl_service.Addtbl_serviceRow(serv)
            service_ds.tbl_forward_brodcast_service.Addtbl_forward_brodcast_serviceRow(serv_det)
        End If
        ' Reaching this line means every assignment and Add succeeded, so ButtonUpdate_Click goes
        ' on to send the dataset with updateSetting.
        Return True
err_handel: Return Nothing
    End Function
    '====================================================================================================



End Class
