Imports System.Data
Imports System.Net.Mail
Imports System.Web.Security
Imports System.Configuration
Imports System.Web.Configuration
Imports System.Web.UI.WebControls
Imports imrs.engine
Imports System.Web

''' <summary>
''' Admin page that lists and manages two kinds of profile in one grid: web users from the forms
''' credentials in the application's web.config, and mobile users from the remote settings service.
''' Index 1 of the profile-type dropdown picks the mobile source; any other index picks web users.
''' Every handler rebuilds a fresh "user" table with key, login_name and cmd columns and rebinds the
''' grid, because nothing is cached between postbacks.
''' </summary>
Public Class profile_manager
    Inherits System.Web.UI.Page

    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DropDownList_Profile_type As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DataGridService As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Typed dataset created anew for each request in InitializeComponent. Handlers that use it
    ''' clear it first and then fill it from the service, so it only ever holds the latest
    ''' downloaded settings. Removals are made on this copy and then sent back whole.
    ''' </summary>
    Protected WithEvents ServiceDs As imrs.engine.ds_service

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ServiceDs = New imrs.engine.ds_service
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here

        If User.Identity.IsAuthenticated Then
            ' Both failure paths send the visitor to the login page with a message and a ReturnUrl
            ' pointing back here. Response.Redirect(url) ends the response, so the listing below
            ' never runs for them.
            If default_setting.is_web_admin(User.Identity.Name) = False Then
                Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=profile_manager.aspx")
            End If
        Else
            Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=profile_manager.aspx")
        End If

        ' The first request always lists web users without checking the dropdown. Postbacks get
        ' their listing from the event handlers instead.
        If Not (IsPostBack) Then
            Try
                Dim l_AuthenticationSection As AuthenticationSection
                Dim ds As New DataSet
                Dim l_dr As DataRow
                Dim l_DataTable As DataTable

                l_DataTable = New DataTable("user")
                ' Column order differs from the other handlers (cmd before login_name). Binding is
                ' by name, so the grid is unaffected.
                l_DataTable.Columns.Add("key")
                l_DataTable.Columns.Add("cmd")
                l_DataTable.Columns.Add("login_name")

                ' The credentials are read from the saved web.config of the application root, not
                ' from the runtime settings. A file that was just saved is therefore listed as
                ' saved.
                Dim config As System.Configuration.Configuration = _
                WebConfigurationManager.OpenWebConfiguration( _
                HttpRuntime.AppDomainAppVirtualPath & "/")

                l_AuthenticationSection = config.GetSection("system.web/authentication")
                If Not IsNothing(l_AuthenticationSection) Then
                    For ind As Integer = 0 To l_AuthenticationSection.Forms.Credentials.Users.Count - 1
                        Dim l_user As FormsAuthenticationUser
                        l_user = l_AuthenticationSection.Forms.Credentials.Users.Item(ind)
                        If Not IsNothing(l_user) Then
                            ' Both reserved names are compared in lower case, so "System" or
                            ' "DEFAULT" is hidden too. These accounts never appear in the grid and
                            ' so cannot be picked for a command.
                            If Not l_user.Name.ToLower.Equals("system") And Not l_user.Name.ToLower.Equals("default") Then
                                l_dr = l_DataTable.NewRow
                                ' The key has the form source;name, for example "web;operator1".
                                ' The helper methods split it on ';' and need exactly two parts.
                                l_dr("key") = "web;" + l_user.Name
                                l_dr("login_name") = l_user.Name
                                l_dr("cmd") = "genrate password"
                                l_DataTable.Rows.Add(l_dr)
                            End If
                        End If
                    Next
                    ' The table is added only when the authentication section exists. Otherwise
                    ' Tables("user") below yields Nothing and the grid binds empty.
                    ds.Tables.Add(l_DataTable)
                End If
                Me.DataGridService.DataSource = ds.Tables("user")
                ' Page-level DataBind binds every control on the page, the grid included.
                Me.DataBind()
            Catch ex As Exception
                ' The original exception is wrapped with its full text, including its stack trace,
                ' in the message. Callers only see a plain Exception type.
                Throw New Exception(ex.ToString)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Switches the grid between mobile and web profiles. Paging restarts at 0 because the new list
    ''' can be shorter than the current page position.
    ''' </summary>
    Private Sub DropDownList_Profile_type_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropDownList_Profile_type.SelectedIndexChanged
        Try
            ' Clearing first keeps rows from an earlier fill out of the merge.
            ServiceDs.Clear()

            Dim ds As New DataSet
            Dim l_dr As DataRow
            Dim l_DataTable As DataTable

            l_DataTable = New DataTable("user")
            l_DataTable.Columns.Add("key")
            l_DataTable.Columns.Add("login_name")
            l_DataTable.Columns.Add("cmd")
            If Me.DropDownList_Profile_type.SelectedIndex = 1 Then
                Dim objectService As New netshell_manager.ServiceGx
                ' Downloads the settings dataset using the configured service account and a key
                ' derived from that account name. The result is merged into the typed copy so its
                ' tbl_user rows can be read with typed accessors.
                ServiceDs.Merge(objectService.getSetting(default_setting.service_user, default_setting.service_password, default_setting.service_key(default_setting.service_user)))

                If ServiceDs.tbl_user.Rows.Count > 0 Then
                    For ind As Integer = 0 To ServiceDs.tbl_user.Rows.Count - 1
                        Dim l_tbl_profileRow As ds_service.tbl_userRow
                        l_tbl_profileRow = CType(ServiceDs.tbl_user.Rows(ind), ds_service.tbl_userRow)
                        If Not IsNothing(l_tbl_profileRow) Then
                            ' The "admin" login is hidden from the mobile list. Unlike the web
                            ' filter, this comparison is exact and case-sensitive.
                            If Not l_tbl_profileRow.login_name = "admin" Then
                                l_dr = l_DataTable.NewRow
                                ' Mobile rows get the "mobile;" prefix and the "edit" command
                                ' text, while web rows get "web;" and the password command text.
                                l_dr("key") = "mobile;" + l_tbl_profileRow.login_name
                                l_dr("login_name") = l_tbl_profileRow.login_name
                                l_dr("cmd") = "edit"
                                l_DataTable.Rows.Add(l_dr)
                            End If
                        End If
                    Next
                End If
            Else
                Dim config As System.Configuration.Configuration = _
                WebConfigurationManager.OpenWebConfiguration( _
                HttpRuntime.AppDomainAppVirtualPath & "/")

                Dim l_AuthenticationSection As AuthenticationSection = config.GetSection("system.web/authentication")
                If Not IsNothing(l_AuthenticationSection) Then
                    For ind As Integer = 0 To l_AuthenticationSection.Forms.Credentials.Users.Count - 1
                        Dim l_user As FormsAuthenticationUser
                        l_user = l_AuthenticationSection.Forms.Credentials.Users.Item(ind)
                        If Not IsNothing(l_user) Then
                            If Not l_user.Name.ToLower.Equals("system") And Not l_user.Name.ToLower.Equals("default") Then
                                l_dr = l_DataTable.NewRow
                                l_dr("key") = "web;" + l_user.Name
                                l_dr("login_name") = l_user.Name
                                l_dr("cmd") = "genrate password"
                                l_DataTable.Rows.Add(l_dr)
                            End If
                        End If
                    Next
                End If
            End If
            ds.Tables.Add(l_DataTable)
            Me.DataGridService.CurrentPageIndex = 0
            Me.DataGridService.DataSource = ds.Tables("user")
            Me.DataBind()
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Runs a grid row command for the current source, then relists that source. For mobile
    ''' profiles, "edit" opens the profile page and "remove" deletes the row remotely. For web
    ''' profiles, "edit" regenerates the password and "remove" deletes the user from web.config. The
    ''' settings are fetched before the command, so a remove always works on current data.
    ''' </summary>
    Private Sub ItemCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles DataGridService.ItemCommand
        Try
            ServiceDs.Clear()
            Dim ds As New DataSet
            Dim l_dr As DataRow
            Dim l_DataTable As DataTable

            l_DataTable = New DataTable("user")
            l_DataTable.Columns.Add("key")
            l_DataTable.Columns.Add("login_name")
            l_DataTable.Columns.Add("cmd")

            If Me.DropDownList_Profile_type.SelectedIndex = 1 Then
                Dim objectService As New netshell_manager.ServiceGx
                ServiceDs.Merge(objectService.getSetting(default_setting.service_user, default_setting.service_password, default_setting.service_key(default_setting.service_user)))

                If e.CommandName = "edit" Then
                    ' Passing False means the response is not ended. The rest of this handler
                    ' still runs and rebinds the grid before the browser follows the redirect.
                    Response.Redirect("mobile_profile.aspx?profile_key=" + e.CommandArgument, False)
                ElseIf e.CommandName = "remove" Then
                    ' Marks the matching row deleted in ServiceDs only. The next line sends the
                    ' whole dataset, including that pending deletion, back to the service.
                    remove_mobile_profile(e.CommandArgument, ServiceDs)
                    objectService.updateSetting(default_setting.service_user, default_setting.service_password, ServiceDs, default_setting.service_key(default_setting.service_user))
                    ' AcceptChanges must come after the upload and before the listing loop. It
                    ' drops the deleted row from the table; a row left in Deleted state would
                    ' throw when its login_name is read below.
                    ServiceDs.AcceptChanges()
                    Me.DataGridService.CurrentPageIndex = 0
                End If

                If ServiceDs.tbl_user.Rows.Count > 0 Then
                    For ind As Integer = 0 To ServiceDs.tbl_user.Rows.Count - 1
                        Dim l_tbl_profileRow As ds_service.tbl_userRow
                        l_tbl_profileRow = CType(ServiceDs.tbl_user.Rows(ind), ds_service.tbl_userRow)
                        If Not IsNothing(l_tbl_profileRow) Then
                            If Not l_tbl_profileRow.login_name = "admin" Then
                                l_dr = l_DataTable.NewRow
                                l_dr("key") = "mobile;" + l_tbl_profileRow.login_name
                                l_dr("login_name") = l_tbl_profileRow.login_name
                                l_dr("cmd") = "edit"
                                l_DataTable.Rows.Add(l_dr)
                            End If
                        End If
                    Next
                End If
            Else
                If e.CommandName = "edit" Then
                    ' In the web branch the "edit" command stands for password regeneration: a new
                    ' password is saved to web.config and mailed to the user.
                    genrate_new_password(e.CommandArgument)
                ElseIf e.CommandName = "remove" Then
                    remove_web_profile(e.CommandArgument)
                    Me.DataGridService.CurrentPageIndex = 0
                End If

                ' The configuration is reopened after the command, so a removed user no longer
                ' appears in the rebuilt list.
                Dim config As System.Configuration.Configuration = _
                WebConfigurationManager.OpenWebConfiguration( _
                HttpRuntime.AppDomainAppVirtualPath & "/")

                Dim l_AuthenticationSection As AuthenticationSection = config.GetSection("system.web/authentication")
                If Not IsNothing(l_AuthenticationSection) Then
                    For ind As Integer = 0 To l_AuthenticationSection.Forms.Credentials.Users.Count - 1
                        Dim l_user As FormsAuthenticationUser
                        l_user = l_AuthenticationSection.Forms.Credentials.Users.Item(ind)
                        If Not IsNothing(l_user) Then
                            If Not l_user.Name.ToLower.Equals("system") And Not l_user.Name.ToLower.Equals("default") Then
                                l_dr = l_DataTable.NewRow
                                l_dr("key") = "web;" + l_user.Name
                                l_dr("login_name") = l_user.Name
                                l_dr("cmd") = "genrate password"
                                l_DataTable.Rows.Add(l_dr)
                            End If
                        End If
                    Next
                End If
            End If
            ds.Tables.Add(l_DataTable)
            Me.DataGridService.DataSource = ds.Tables("user")
            Me.DataBind()
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Paging handler. It rebuilds the same list as the dropdown handler for the current source,
    ''' because the grid keeps no data source across postbacks. Then it moves the grid to the
    ''' requested page.
    ''' </summary>
    Private Sub PageIndexChanged(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGridService.PageIndexChanged
        Try
            Dim l_dr As DataRow
            Dim ds As New DataSet
            Dim l_DataTable As DataTable

            ServiceDs.Clear()
            l_DataTable = New DataTable("user")
            l_DataTable.Columns.Add("key")
            l_DataTable.Columns.Add("login_name")
            l_DataTable.Columns.Add("cmd")

            If Me.DropDownList_Profile_type.SelectedIndex = 1 Then
                Dim objectService As New netshell_manager.ServiceGx
                ServiceDs.Merge(objectService.getSetting(default_setting.service_user, default_setting.service_password, default_setting.service_key(default_setting.service_user)))

                If ServiceDs.tbl_user.Rows.Count > 0 Then
                    For ind As Integer = 0 To ServiceDs.tbl_user.Rows.Count - 1
                        Dim l_tbl_profileRow As ds_service.tbl_userRow
                        l_tbl_profileRow = CType(ServiceDs.tbl_user.Rows(ind), ds_service.tbl_userRow)
                        If Not IsNothing(l_tbl_profileRow) Then
                            If Not l_tbl_profileRow.login_name = "admin" Then
                                l_dr = l_DataTable.NewRow
                                l_dr("key") = "mobile;" + l_tbl_profileRow.login_name
                                l_dr("login_name") = l_tbl_profileRow.login_name
                                l_dr("cmd") = "edit"
                                l_DataTable.Rows.Add(l_dr)
                            End If
                        End If
                    Next
                End If
            Else
                Dim config As System.Configuration.Configuration = _
                WebConfigurationManager.OpenWebConfiguration( _
                HttpRuntime.AppDomainAppVirtualPath & "/")

                Dim l_AuthenticationSection As AuthenticationSection = config.GetSection("system.web/authentication")
                If Not IsNothing(l_AuthenticationSection) Then
                    For ind As Integer = 0 To l_AuthenticationSection.Forms.Credentials.Users.Count - 1
                        Dim l_user As FormsAuthenticationUser
                        l_user = l_AuthenticationSection.Forms.Credentials.Users.Item(ind)
                        If Not IsNothing(l_user) Then
                            If Not l_user.Name.ToLower.Equals("system") And Not l_user.Name.ToLower.Equals("default") Then
                                l_dr = l_DataTable.NewRow
                                l_dr("key") = "web;" + l_user.Name
                                l_dr("login_name") = l_user.Name
                                l_dr("cmd") = "genrate password"
                                l_DataTable.Rows.Add(l_dr)
                            End If
                        End If
                    Next
                End If
            End If
            ds.Tables.Add(l_DataTable)
            Me.DataGridService.DataSource = ds.Tables("user")
            ' The index is set before DataBind so the grid renders the requested page. Rebinding
            ' with the old index would show the previous page again.
            Me.DataGridService.CurrentPageIndex = e.NewPageIndex
            Me.DataBind()
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes a web user named by a "web;name" key from the forms credentials and saves
    ''' web.config. Only a key with exactly two parts is acted on; the name is the last part. An
    ''' unknown name, or a missing authentication section, leaves the file untouched and still
    ''' returns True.
    ''' </summary>
    Function remove_web_profile(ByVal key As String)
        Try
            Dim l_arr() As String
            l_arr = key.Split(";")
            If (l_arr.Length = 2) Then
                Dim config As System.Configuration.Configuration = _
                WebConfigurationManager.OpenWebConfiguration( _
                HttpRuntime.AppDomainAppVirtualPath & "/")
                Dim l_AuthenticationSection As AuthenticationSection = config.GetSection("system.web/authentication")

                If Not IsNothing(l_AuthenticationSection) Then
                    Dim l_user As FormsAuthenticationUser = l_AuthenticationSection.Forms.Credentials.Users.Get(l_arr(UBound(l_arr, 1)))
                    If Not IsNothing(l_user) Then
                        l_AuthenticationSection.Forms.Credentials.Users.Remove(l_arr(UBound(l_arr, 1)))
                        config.Save()
                        ' After the file is saved, the shared helper is called to handle the
                        ' application restart, so later requests read the changed credentials.
                        default_setting.restart_after_config_save()
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Gives the web user named in the key a new random password, stores it in web.config in the
    ''' configured format, and mails it to the user name as an address. Keys without exactly two
    ''' parts, or unknown users, are skipped and True is still returned.
    ''' </summary>
    Function genrate_new_password(ByVal key As String)
        Try
            Dim l_arr() As String
            l_arr = key.Split(";")
            If (l_arr.Length = 2) Then

                Dim config As System.Configuration.Configuration = _
                WebConfigurationManager.OpenWebConfiguration( _
                HttpRuntime.AppDomainAppVirtualPath & "/")

                Dim l_AuthenticationSection As AuthenticationSection = config.GetSection("system.web/authentication")

                If Not IsNothing(l_AuthenticationSection) Then
                    Dim l_user As FormsAuthenticationUser = l_AuthenticationSection.Forms.Credentials.Users.Get(l_arr(UBound(l_arr, 1)))

                    If Not IsNothing(l_user) Then
                        ' The password is two cryptographically random 31-bit values written out
                        ' as decimal digits and joined together. Masking with Integer.MaxValue
                        ' clears the sign bit, so each part is 0 to 2147483647. For example, 12345
                        ' and 678 give "12345678", and the total length is at most 20 digits.
                        Dim random As New System.Security.Cryptography.RNGCryptoServiceProvider
                        Dim l_bytes(3) As Byte
                        random.GetBytes(l_bytes)
                        Dim password As String = BitConverter.ToInt32(l_bytes, 0) And Integer.MaxValue
                        random.GetBytes(l_bytes)
                        password &= BitConverter.ToInt32(l_bytes, 0) And Integer.MaxValue

                        ' The new password is stored in whatever format the credentials section
                        ' declares. That lets FormsAuthentication.Authenticate on the login page
                        ' compare it correctly: SHA1 and MD5 store a hash, and any other format
                        ' stores the password as typed.
                        If l_AuthenticationSection.Forms.Credentials.PasswordFormat = FormsAuthPasswordFormat.SHA1 Then
                            l_user.Password = FormsAuthentication.HashPasswordForStoringInConfigFile(password, "SHA1")

                        ElseIf l_AuthenticationSection.Forms.Credentials.PasswordFormat = FormsAuthPasswordFormat.MD5 Then
                            l_user.Password = FormsAuthentication.HashPasswordForStoringInConfigFile(password, "MD5")
                        Else
                            l_user.Password = password
                        End If
                        ' Saving and the restart step happen before the mail is sent. If sending
                        ' fails, the new password is already in force and the exception is
                        ' rethrown wrapped.
                        config.Save(ConfigurationSaveMode.Modified)
                        default_setting.restart_after_config_save()
                        'send password recovery mail  
                        Dim l_Client As SmtpClient = New SmtpClient
                        ' The recipient is the user name itself, so this only reaches a web user
                        ' whose login name is a valid mail address. The sender is a fixed local
                        ' part at the process's user domain name.
                        Dim l_message As New MailMessage("servicegx@" + System.Environment.UserDomainName, l_arr(UBound(l_arr, 1)))

                        l_message.Subject = "WEB SERVICE PASSWORD RECOVERY!"
                        Dim l_body As String
                        ' The body carries the new password in plain text, followed by a
                        ' lower-cased timestamp and user name.
                        l_body = "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.0 Transitional//EN""><HTML><HEAD><TITLE>WEB SERVICE PASSWORD RECOVERY </TITLE><META http-equiv=content-type content=text/html;charset=iso-8859-1><LINK rev=made href=""mailto:support@helpdesk.example""><META content=""MSHTML 6.00.2900.2802"" name=GENERATOR></HEAD><BODY text=black vLink=#0000AA link=#0000EE bgColor=#eeeeee><P align=right><TABLE cellSpacing=2 cellPadding=2 width=""100%"" border=0> <TBODY><TR><TD align=right><b>WEB SERVICE PASSWORD RECOVERY </b> </TD><TD align=left width=150><b>&nbsp;</b></TD></TR></TBODY></TABLE><P><TABLE cellSpacing=1 cellPadding=8 width=""100%"" border=0> <TBODY><TR><TD vAlign=top align=right width=""85%"" bgColor=#e0e0e0> <P>&nbsp;<P>&nbsp;<P>&nbsp;<P>DEAR USER ,<P>&nbsp;YOUR NEW PASSWORD FOR SERVICE IS " & password & "</TD><TD vAlign=top align=left width=""15%"" bgColor=#d8d8d8><p align=""center""><b>login with new password using your registered user name with service</b></p><p align=""center""><b>after login must change password</b></p><p>&nbsp;</TD></TR><TR><TD vAlign=top align=right width=""85%"" bgColor=#e0e0e0><P>please do not reply above address this email automatically generate for your help.</P><P>WEB SERVICE TEAM</P></TD> <TD vAlign=top align=left width=""15%"" bgColor=#d8d8d8>&nbsp;</TD></TR></TBODY></TABLE><HR><FONT size=1><P align=right>servicegx password recovery mail generated on " & Now.ToLongDateString.ToLower & " " & Now.ToLongTimeString.ToLower & " for " & l_arr(UBound(l_arr, 1)).ToLower & " </FONT></P></BODY></HTML>"
                        l_message.IsBodyHtml = True
                        l_message.Body = l_body
                        l_message.Priority = MailPriority.High

                        ' A parameterless SmtpClient takes its host and port from the
                        ' application's mail settings in configuration.
                        l_Client.Send(l_message)
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Marks the mobile profile named by a "mobile;name" key as deleted in the given dataset, found
    ''' by its login_name key. No service call is made here; the caller uploads the change. A
    ''' missing profile leaves the data unchanged.
    ''' </summary>
    Function remove_mobile_profile(ByVal key As String, ByVal ds As ds_service)
        ' Any runtime error jumps to the label at the end. The function then returns Nothing
        ' instead of raising, and the caller ignores the result either way.
        On Error GoTo err_
        Dim l_arr() As String
        l_arr = key.Split(";")
        If (l_arr.Length = 2) Then
            Dim l_tbl_profileRow As imrs.engine.ds_service.tbl_userRow
            l_tbl_profileRow = ds.tbl_user.FindBylogin_name(l_arr(UBound(l_arr, 1)))
            If Not IsNothing(l_tbl_profileRow) Then
                l_tbl_profileRow.Delete()
            End If
        End If
        ' Returns True whether or not a matching row was found.
        Return True
err_:
    End Function

End Class
