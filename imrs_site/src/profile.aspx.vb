Imports imrs.engine

Partial Class profile
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Service proxy used to read and write the whole settings dataset.
    ''' </summary>
    Dim web_service As New netshell_manager.ServiceGx
    Protected WithEvents ServiceDs As imrs.engine.ds_service

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ServiceDs = New imrs.engine.ds_service
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Only web administrators may stay on this page. Every request then reloads ServiceDs, so the
    ''' later handlers work on a fresh copy of the settings.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If User.Identity.IsAuthenticated Then
            If Not is_web_admin(User.Identity.Name) Then
                ' The one-argument Redirect ends the response, so nothing below runs for a user
                ' who is not an administrator.
                Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=mobile_profile.aspx")

            End If
        Else
            Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=mobile_profile.aspx")
        End If
        ' Clear before Merge, so the fetched rows land in an empty dataset rather than being
        ' combined with earlier rows.
        ServiceDs.Clear()
        ServiceDs.Merge(web_service.getSetting(service_user(), service_password(), service_key(service_user())))
        If Not IsPostBack Then
            fill_group()
            fill_Login_name()
            ' profile_key is expected as exactly two ";"-separated parts, and the last part is the
            ' login name. Example: "7;abc" splits to {"7","abc"}, which selects and loads login
            ' "abc". Any other part count is ignored.
            Dim profile_key As String = Request.QueryString("profile_key")
            If Not IsNothing(profile_key) Then
                Dim key() As String
                Dim login_item As System.Web.UI.WebControls.ListItem
                key = profile_key.Split(";"c)
                If key.Length = 2 Then
                    login_item = DropDownListLoginName.Items.FindByValue(key(UBound(key)))
                    If Not IsNothing(login_item) Then
                        login_item.Selected = True
                    End If
                    load_user_profile(key(UBound(key)))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each item's text and value are both "group_id;group_name". A user's groups field stores
    ''' these same strings joined with "~", which is how load_user_profile finds them again.
    ''' </summary>
    Private Sub fill_group()
        CheckBoxListGroups.Items.Clear()
        If ServiceDs.tbl_group.Rows.Count > 0 Then
            Dim count As Integer
            For count = 0 To ServiceDs.tbl_group.Rows.Count - 1
                Dim row As imrs.engine.ds_service.tbl_groupRow
                row = CType(ServiceDs.tbl_group.Rows(count), imrs.engine.ds_service.tbl_groupRow)
                If Not IsNothing(row) Then
                    CheckBoxListGroups.Items.Add(row.group_id & ";" & row.group_name)
                End If

            Next
        End If
    End Sub
    Private Sub fill_Login_name()
        DropDownListLoginName.Items.Clear()
        If ServiceDs.tbl_user.Rows.Count > 0 Then
            Dim count As Integer
            For count = 0 To ServiceDs.tbl_user.Rows.Count - 1
                Dim row As imrs.engine.ds_service.tbl_userRow
                row = CType(ServiceDs.tbl_user.Rows(count), imrs.engine.ds_service.tbl_userRow)
                If Not IsNothing(row) Then
                    ' The admin login is left out of the list whatever its letter case.
                    If Not row.login_name.ToLower.Equals("admin") Then
                        DropDownListLoginName.Items.Add(row.login_name)
                    End If
                End If

            Next
        End If
    End Sub

    Private Sub DropDownListLoginName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropDownListLoginName.SelectedIndexChanged
        load_user_profile(DropDownListLoginName.SelectedItem.Value)
    End Sub
    ''' <summary>
    ''' All fields are cleared before the lookup, so an unknown login leaves an empty form. The row
    ''' is found by login_name. Any exception is caught and ignored, which can leave the form partly
    ''' filled.
    ''' </summary>
    Private Sub load_user_profile(ByVal key As String)
        Try
            Dim count As Integer
            Dim group_array() As String
            Dim list_item As System.Web.UI.WebControls.ListItem
            Dim row As imrs.engine.ds_service.tbl_userRow

            TextBoxUserName.Text = ""
            TextBoxAddress.Text = ""
            TextBoxPhone.Text = ""
            TextBoxFax.Text = ""
            TextBoxMobile.Text = ""
            TextBoxEmail.Text = ""

            CheckBoxIsDisableProfile.Checked = False
            CheckboxCounterBound.Checked = False

            DropDownListProfileExpire.SelectedIndex = -1
            CheckBoxListGroups.SelectedIndex = -1
            DropDownListAllowMessage.SelectedIndex = -1

            If ServiceDs.tbl_user.Rows.Count > 0 Then
                row = ServiceDs.tbl_user.FindBylogin_name(key)
                If Not IsNothing(row) Then
                    TextBoxUserName.Text = row.user_name
                    TextBoxAddress.Text = row.address
                    TextBoxPhone.Text = row.phone
                    TextBoxFax.Text = row.fax
                    TextBoxMobile.Text = row.mobile
                    TextBoxEmail.Text = row.email
                    ' ButtonUpdate writes a trailing "~". For example "1;Sales~2;Ops~" splits to
                    ' {"1;Sales","2;Ops",""}, and the empty last element matches no item.
                    group_array = row.groups.Split("~"c)

                    If group_array.Length > 0 Then
                        For count = LBound(group_array) To UBound(group_array)
                            list_item = Me.CheckBoxListGroups.Items.FindByValue(group_array(count))
                            If Not IsNothing(list_item) Then
                                list_item.Selected = True
                            End If
                        Next
                    End If

                    list_item = DropDownListProfileExpire.Items.FindByValue(row.profile_expire)
                    If Not IsNothing(list_item) Then
                        list_item.Selected = True
                    End If

                    ' Flags are stored as the strings "true"/"false" and compared
                    ' case-sensitively, so a value such as "True" reads as unchecked.
                    If row.is_disable_profile.Equals("true") Then
                        CheckBoxIsDisableProfile.Checked = True
                    Else
                        CheckBoxIsDisableProfile.Checked = False
                    End If

                    If row.is_counter_bound.Equals("true") Then
                        CheckboxCounterBound.Checked = True
                    Else
                        CheckboxCounterBound.Checked = False
                    End If

                    TextBoxSMSCount.Text = CStr(row.Counter)
                    ' allow_counter is matched by its text. The -1 stored for profiles without a
                    ' counter bound selects an item only if the list has one with value "-1".
                    list_item = DropDownListAllowMessage.Items.FindByValue(CStr(row.allow_counter))
                    If Not IsNothing(list_item) Then
                        list_item.Selected = True
                    End If

                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the flag strings and the "~"-joined group list, writes them into the user's row in
    ''' ServiceDs, and sends the whole dataset back to the service. It then rebuilds the lists from
    ''' the locally edited dataset.
    ''' </summary>
    Private Sub ButtonUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUpdate.Click
        Dim s_i As System.Web.UI.WebControls.ListItem
        Dim login_name As String
        Dim is_disable_profile As String
        Dim is_counter_bound As String
        Dim groups As String

        If DropDownListLoginName.SelectedIndex > -1 Then
            groups = ""
            If CheckBoxIsDisableProfile.Checked Then
                is_disable_profile = "true"
            Else
                is_disable_profile = "false"
            End If
            If CheckboxCounterBound.Checked Then
                is_counter_bound = "true"
            Else
                is_counter_bound = "false"
            End If
            login_name = DropDownListLoginName.SelectedItem.Value
            For Each s_i In CheckBoxListGroups.Items
                If s_i.Selected Then
                    ' Each selected group is appended followed by "~", so a non-empty result
                    ' always ends with "~".
                    groups &= s_i.Value & "~"
                End If
            Next
            ' Val takes only the leading number, so "12abc" gives 12 and "" gives 0. CLng on the
            ' allow-message value has no such tolerance for non-numeric text.
            update_user_profile(login_name, TextBoxUserName.Text, TextBoxAddress.Text, TextBoxPhone.Text, TextBoxFax.Text, TextBoxEmail.Text, TextBoxMobile.Text, groups, DropDownListProfileExpire.SelectedItem.Value, is_disable_profile, is_counter_bound, CLng(DropDownListAllowMessage.SelectedValue), CLng(Val(TextBoxSMSCount.Text)))

            web_service.updateSetting(service_user(), service_password(), ServiceDs, service_key(service_user()))

            ' Refilling the lists drops the current selection, so the edited login is selected
            ' again and its profile reloaded below.
            fill_group()
            fill_Login_name()
            Dim login_item As System.Web.UI.WebControls.ListItem
            login_item = DropDownListLoginName.Items.FindByValue(login_name)
            If Not IsNothing(login_item) Then
                login_item.Selected = True
            End If
            load_user_profile(login_name)

        End If
    End Sub
    ''' <summary>
    ''' Copies the given values into the row for login. It returns True whether or not the login
    ''' exists. A runtime error jumps to err_handle and leaves the function with its default result,
    ''' False.
    ''' </summary>
    Public Function update_user_profile(ByVal login As String, Optional ByVal user_name As String = "", Optional ByVal address As String = "", Optional ByVal phone As String = "", Optional ByVal fax As String = "", Optional ByVal email As String = "", Optional ByVal mobile As String = "", Optional ByVal groups As String = "", Optional ByVal profile_expire As String = "15 days", Optional ByVal is_disable_profile As String = "false", Optional ByVal is_counter_bound As String = "true", Optional ByVal allow As Long = 20, Optional ByVal counter As Long = 0) As Boolean
        On Error GoTo err_handle
        Dim row As imrs.engine.ds_service.tbl_userRow
        row = ServiceDs.tbl_user.FindBylogin_name(login)
        If Not IsNothing(row) Then
            row.user_name = user_name
            row.address = address
            row.phone = phone
            row.fax = fax
            row.email = email
            row.mobile = mobile
            row.groups = groups
            row.profile_expire = profile_expire
            row.is_disable_profile = is_disable_profile
            row.is_counter_bound = is_counter_bound
            ' When the profile has no counter bound, allow_counter is forced to -1 and allow is
            ' ignored. For example, is_counter_bound "false" with allow 20 stores -1. The "false"
            ' check is case-sensitive.
            If is_counter_bound.Equals("false") Then
                row.allow_counter = -1
            Else
                row.allow_counter = allow
            End If
            row.Counter = counter
        End If
        Return True
err_handle:
    End Function

End Class
