' Lets a web administrator view, create and edit subscriber groups. Each group is of type Public
' or Personal, has an id of the form type;number, and subscribes to a set of services. On every
' request Page_Load reloads the whole settings dataset from the remote service into ServiceDs, so
' the event handlers that run after it work on freshly fetched data. fill_Group_id, which itself
' calls fill_service, rebuilds the group and service lists for one type, and load_group then fills
' the name, disable flag and checked services for one type;id key. ButtonUpdate_Click writes the
' form into the dataset with save_group, sends the whole dataset back through the service, and
' then rebuilds the form.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports imrs.engine

Public Class group
    Inherits System.Web.UI.Page

    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DropDownListGroupType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents CheckBoxIs_disable_group As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DropDownListGroupId As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TextBoxGroupName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CheckBoxList_Service As Global.System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents ButtonUpdate As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' In-memory copy of the remote settings, with tables tbl_setting, tbl_service and tbl_group;
    ''' it is rebuilt on each request and is the only state the handlers share.
    ''' </summary>
    Protected WithEvents ServiceDs As Global.imrs.engine.ds_service

    ''' <summary>
    ''' Remote service used both to fetch the settings dataset in Page_Load and to store it again in
    ''' ButtonUpdate_Click, using the same user, password and key each time.
    ''' </summary>
    Private web_service As New netshell_manager.ServiceGx

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            ' Casts the request's profile to the default profile type; the cast fails if the
            ' configured profile is of another type.
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As netshell_manager.Global
        Get
            Return CType(Me.Context.ApplicationInstance, netshell_manager.Global)
        End Get
    End Property

#Region " Web Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ServiceDs = New imrs.engine.ds_service
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If User.Identity.IsAuthenticated Then
            ' Authenticated users who are not web administrators are sent to the login page as
            ' well, with a return address back to this page.
            If Not default_setting.is_web_admin(User.Identity.Name) Then
                Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=group.aspx")
            End If
        Else
            Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=group.aspx")
        End If

        ' Clearing before the merge stops rows from the previous request from mixing with the
        ' fetched ones; this runs on postbacks too, so the click and selection handlers see the
        ' service's current data.
        ServiceDs.Clear()
        ServiceDs.Merge(web_service.getSetting(default_setting.service_user, default_setting.service_password, default_setting.service_key(default_setting.service_user)))

        If Not IsPostBack Then
            ' group_rule is a full group key such as "Public;3": the part before the semicolon
            ' picks the type and the part after it picks the entry in the id list.
            Dim key As String = Request.QueryString("group_rule")
            If Not IsNothing(key) Then
                Dim token As String() = key.Split(";")
                If token.Length = 2 Then
                    ' With exactly two tokens, LBound and UBound give token(0), the type, and
                    ' token(1), the id.
                    fill_Group_id(token(LBound(token)))
                    Dim item As ListItem = DropDownListGroupId.Items.FindByValue(token(UBound(token)))
                    If Not IsNothing(item) Then
                        item.Selected = True
                    End If
                    load_group(key)
                Else
                    ' A key without exactly one semicolon only fills the Public service list and
                    ' loads no group.
                    fill_service("Public")
                End If
            Else
                key = Request.QueryString("new_group")
                If Not IsNothing(key) Then
                    ' Only the "public" value is trimmed before comparing; "personal" must match
                    ' exactly, and any other value leaves the form unfilled.
                    If key.Trim.Equals("public") Then
                        fill_Group_id("Public")
                        fill_service("Public")
                        load_group("Public;new group")
                    ElseIf key.Equals("personal") Then
                        fill_Group_id("Personal")
                        fill_service("Personal")
                        load_group("Personal;new group")
                    End If
                Else
                    fill_Group_id("Public")
                    ' fill_Group_id always adds "new group" as the first item, so the default view
                    ' opens the form for a new public group.
                    If DropDownListGroupId.Items.Count > 0 Then
                        load_group("Public;" & DropDownListGroupId.Items(0).Value)
                        DropDownListGroupId.Items(0).Selected = True
                    Else
                        load_group("%%%")
                    End If
                End If
            End If
            Me.DataBind()
        End If
    End Sub

    Private Sub fill_service(ByVal type As String)
        CheckBoxList_Service.Items.Clear()
        Dim i As Integer
        Dim item As ListItem
        Dim row As ds_service.tbl_serviceRow
        ' Assumes tbl_setting holds at least one row; its default_service is excluded from the
        ' offered services.
        Dim set_row As ds_service.tbl_settingRow = ServiceDs.tbl_setting.Rows(0)
        If ServiceDs.tbl_service.Rows.Count > 0 Then
            For i = 0 To ServiceDs.tbl_service.Rows.Count - 1
                row = ServiceDs.tbl_service.Rows(i)

                If Not IsNothing(row) And Not IsNothing(set_row) Then
                    ' A service is offered only if it is not the default service and its
                    ' is_login_required field is the string "true".
                    If Not set_row.default_service.Equals(row.service_rule + ";" + row.service_name) And row.is_login_required = "true" Then
                        If type.Equals("Public") Then
                            ' For Public groups every service type except Broadcast/Forward is
                            ' offered; for any other group type only services whose
                            ' keyword_number_by is Keyword are offered.
                            If Not row.service_type.Equals("Broadcast/Forward") Then
                                ' Items are keyed by "rule;name", the same form that load_group
                                ' matches against service_subscribe, and the lookup keeps
                                ' duplicates out.
                                If IsNothing(CheckBoxList_Service.Items.FindByValue(row.service_rule & ";" & row.service_name)) Then
                                    CheckBoxList_Service.Items.Add(row.service_rule & ";" & row.service_name)
                                End If
                            End If
                        Else
                            If row.keyword_number_by.Equals("Keyword") Then
                                If IsNothing(CheckBoxList_Service.Items.FindByValue(row.service_rule & ";" & row.service_name)) Then
                                    Dim item1 As New ListItem
                                    item1.Text = row.service_rule & ";" & row.service_name
                                    item1.Value = row.service_rule & ";" & row.service_name
                                    CheckBoxList_Service.Items.Add(item1)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' Keeps the type dropdown in step with the list just built.
        item = DropDownListGroupType.Items.FindByValue(type)
        If Not IsNothing(item) Then
            item.Selected = True
        End If

    End Sub

    Private Sub fill_Group_id(ByVal type As String)
        ' Rebuilding the service list first means a later load_group call checks boxes against
        ' services that fit this group type.
        fill_service(type)
        DropDownListGroupId.Items.Clear()
        DropDownListGroupId.Items.Add("new group")
        If ServiceDs.tbl_group.Rows.Count > 0 Then
            Dim tokens() As String
            For i As Integer = 0 To ServiceDs.tbl_group.Rows.Count - 1
                Dim row As ds_service.tbl_groupRow = ServiceDs.tbl_group.Rows(i)
                If Not IsNothing(row) Then
                    If row.group_type.Equals(type) Then
                        ' Only the numeric part after the semicolon is shown; for example, the
                        ' stored id "Public;4" appears as "4", and ids without exactly one
                        ' semicolon are skipped.
                        tokens = row.group_id.Split(";")
                        If tokens.Length = 2 Then
                            If IsNothing(DropDownListGroupId.Items.FindByValue(tokens(UBound(tokens)))) Then
                                DropDownListGroupId.Items.Add(tokens(UBound(tokens)))
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub load_group(ByVal key As String)
        '-----------default all no select -----------
        Dim item As ListItem
        ' Clears every check first so that boxes from a previously shown group do not stay
        ' selected.
        For Each item In CheckBoxList_Service.Items
            item.Selected = False
        Next

        '-----------load group setting-------------
        If key.Equals("Personal;new group") Then
            ButtonUpdate.Text = "Add Group"
            ' New groups start disabled in the form.
            CheckBoxIs_disable_group.Checked = True
            TextBoxGroupName.Text = "[new personal group]"
        ElseIf key.Equals("Public;new group") Then
            TextBoxGroupName.Text = "[new public group]"
            ButtonUpdate.Text = "Add Group"
            CheckBoxIs_disable_group.Checked = True
        Else
            ButtonUpdate.Text = "Update Group"
            TextBoxGroupName.Text = ""
            CheckBoxIs_disable_group.Checked = False
            ' key must be the full stored group_id (type;id), the table's lookup key; if no row is
            ' found, the name stays empty, the group is shown as enabled and no service is
            ' checked.
            Dim group_row As ds_service.tbl_groupRow = ServiceDs.tbl_group.FindBygroup_id(key)
            If Not IsNothing(group_row) Then
                TextBoxGroupName.Text = group_row.group_name
                If group_row.is_disable_group.Equals("true") Then
                    CheckBoxIs_disable_group.Checked = True
                Else
                    CheckBoxIs_disable_group.Checked = False
                End If

                ' service_subscribe is a "~"-separated list with a trailing "~"; for example,
                ' "a;x~b;y~" splits to "a;x", "b;y" and "", and the empty token matches no item
                ' because every item value contains a semicolon.
                Dim tokens() As String = group_row.service_subscribe.Split("~")
                If tokens.Length > 0 Then
                    For j As Integer = LBound(tokens) To UBound(tokens)
                        Dim item1 As ListItem = CheckBoxList_Service.Items.FindByValue(tokens(j))
                        If Not IsNothing(item1) Then
                            item1.Selected = True
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub DropDownListGroupType_SelectedIndexChanged( _
            ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles DropDownListGroupType.SelectedIndexChanged
        If DropDownListGroupType.SelectedIndex > -1 Then
            ' Switching type rebuilds both lists and then loads the first id entry, which is "new
            ' group", so the form resets to adding a group of the new type.
            fill_Group_id(DropDownListGroupType.SelectedItem.Value)
            If DropDownListGroupId.Items.Count > 0 Then
                load_group(DropDownListGroupType.SelectedItem.Value & ";" & DropDownListGroupId.Items(0).Value)
                DropDownListGroupId.Items(0).Selected = True
            Else
                load_group("%%%")
            End If
        End If
    End Sub

    Private Sub DropDownListGroupId_SelectedIndexChanged( _
            ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles DropDownListGroupId.SelectedIndexChanged
        ' Combines the current type and id into the stored key form before loading.
        load_group(DropDownListGroupType.SelectedItem.Value & ";" & DropDownListGroupId.SelectedItem.Value)
    End Sub

    Private Sub ButtonUpdate_Click( _
            ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles ButtonUpdate.Click
        If DropDownListGroupType.SelectedIndex > -1 Then
            Dim service_subscribe As String = ""
            Dim group_id As String
            ' For a new group, the next free number for the type becomes its id; existing groups
            ' keep the id shown in the list.
            If DropDownListGroupId.SelectedValue = "new group" Then
                group_id = new_group_rule(DropDownListGroupType.SelectedItem.Value)
            Else
                group_id = DropDownListGroupId.SelectedItem.Value
            End If
            Dim is_disable_group As String
            If CheckBoxIs_disable_group.Checked Then
                is_disable_group = "true"
            Else
                is_disable_group = "false"
            End If
            For Each item_service As ListItem In CheckBoxList_Service.Items
                If item_service.Selected Then
                    ' Builds the same "~"-terminated list that load_group splits; for example,
                    ' checking "a;x" and "b;y" gives "a;x~b;y~".
                    service_subscribe = service_subscribe & item_service.Value & "~"
                End If
            Next

            ' save_group changes only the in-memory dataset; the next line sends the whole
            ' dataset, including this change, to the remote service.
            save_group(DropDownListGroupType.SelectedItem.Value, group_id, TextBoxGroupName.Text, service_subscribe, is_disable_group)
            web_service.updateSetting(default_setting.service_user, default_setting.service_password, ServiceDs, default_setting.service_key(default_setting.service_user))
            DropDownListGroupId.Visible = True
            ' Rebuilding the id list picks up a newly added group's number so that it can be
            ' reselected and reloaded as an existing group.
            fill_Group_id(DropDownListGroupType.SelectedItem.Value)
            Dim item As ListItem = DropDownListGroupId.Items.FindByValue(group_id)
            If Not IsNothing(item) Then
                item.Selected = True
            End If
            DropDownListGroupType.Enabled = True
            load_group(DropDownListGroupType.SelectedItem.Value & ";" & group_id)
        End If
    End Sub

    Public Function save_group(ByVal group_type As String, ByVal group_id As String, ByVal group_name As String, ByVal service_subscribe As String, ByVal is_desable_group As String) As Boolean
        ' Any error while finding, editing or adding the row jumps to exit_add, so the function
        ' returns False instead of raising.
        On Error GoTo exit_add
        ' group_id here is only the numeric part; the stored key is formed by prefixing the type,
        ' for example "Personal" and "2" give "Personal;2".
        Dim group_row As ds_service.tbl_groupRow = ServiceDs.tbl_group.FindBygroup_id(group_type & ";" & group_id)
        If Not IsNothing(group_row) Then
            group_row.group_name = group_name

            group_row.is_disable_group = is_desable_group
            group_row.service_subscribe = service_subscribe
        Else
            ' create new group row
            group_row = ServiceDs.tbl_group.Newtbl_groupRow
            group_row.group_type = group_type
            group_row.group_id = group_type & ";" & group_id
            group_row.group_name = group_name
            group_row.is_disable_group = is_desable_group
            group_row.service_subscribe = service_subscribe

            ' A new row is created only when no row has this key, so saving an existing group
            ' updates that row in place.
            ServiceDs.tbl_group.Addtbl_groupRow(group_row)
        End If
        Return True
exit_add:
    End Function

    ''' <summary>
    ''' Returns one more than the largest numeric id among groups of this type, or 1 if there are
    ''' none; for example, ids "Public;3" and "Public;7" give 8. Each two-part id of the type must
    ''' convert with CInt.
    ''' </summary>
    Private Function new_group_rule(ByVal type As String) As String
        Dim max_value As Integer = 0
        If ServiceDs.tbl_group.Rows.Count > 0 Then
            Dim tokens() As String
            For i As Integer = 0 To ServiceDs.tbl_group.Rows.Count - 1
                Dim row As ds_service.tbl_groupRow = ServiceDs.tbl_group.Rows(i)
                If Not IsNothing(row) Then
                    If row.group_type.Equals(type) Then
                        tokens = row.group_id.Split(";")
                        If tokens.Length = 2 Then
                            If max_value < CInt(tokens(UBound(tokens))) Then
                                max_value = CInt(tokens(UBound(tokens)))
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return max_value + 1
    End Function

End Class
