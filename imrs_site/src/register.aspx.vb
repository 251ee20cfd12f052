Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Security

Imports System.Web.Configuration
Imports imrs.engine

''' <summary>
''' Admin page that registers either a web user in the forms-authentication credentials of
''' web.config or a mobile user row in the service dataset. The query string parameter new_profile
''' chooses which.
''' </summary>
Public Class register
    Inherits System.Web.UI.Page

    Protected WithEvents Label_user_registration As System.Web.UI.WebControls.Label
    Protected WithEvents Label_message As System.Web.UI.WebControls.Label
    Protected WithEvents LabelLogin As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox_User_Name As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Label_Password As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox_Password As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox_retype_password As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Button_register As System.Web.UI.WebControls.Button
    Protected WithEvents RegularExpressionValidator_User As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents CompareValidator1 As System.Web.UI.WebControls.CompareValidator
    Protected WithEvents RegularExpressionValidator1 As System.Web.UI.WebControls.RegularExpressionValidator

    Public str As String

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Applies the same admin gate as the other admin pages, then sets the validators for the
    ''' profile type. Validators run on postback, so this must happen on every load before
    ''' Page.IsValid is read.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        If Me.User.Identity.IsAuthenticated Then
            If default_setting.is_web_admin(Me.User.Identity.Name) = False Then
                Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=register.aspx")
            End If
        Else
            Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=register.aspx")
        End If
        Dim profile_type As String
        ' A missing new_profile means a web user. Any other value, not only "mobile", selects the
        ' mobile rules and the mobile branch on submit.
        profile_type = Request.QueryString("new_profile")
        If IsNothing(profile_type) Then
            profile_type = "web"

        End If
        If profile_type = "web" Then
            ' RegularExpressionValidator matches the whole input, so a password must be a letter
            ' followed by 5 to 15 word characters, e.g. "a12345" passes and "1abcde" fails.
            RegularExpressionValidator1.ValidationExpression = "[a-zA-Z]\w{5,15}"
            RegularExpressionValidator1.ErrorMessage = "password start with letter  and length must  be between  6 to 15 ."
            RegularExpressionValidator_User.ValidationExpression = "\w+([-+.]\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*"
            Label_user_registration.Text = "Web User Registration"
        Else
            ' Mobile mode only requires non-empty input for the password and the user name.
            RegularExpressionValidator1.ValidationExpression = ".+"
            RegularExpressionValidator1.ErrorMessage = "*"
            Label_user_registration.Text = "Mobile User Registration"
            RegularExpressionValidator_User.ValidationExpression = ".+"
        End If
    End Sub

    ''' <summary>
    ''' All failures in either branch, including the wrapped exception thrown from the web branch,
    ''' end in the outer Catch with a generic "is not registered" message.
    ''' </summary>
    Private Sub Button_Register_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_register.Click
        Try
            ' Server-side check of the validators configured in Page_Load. Client-side validation
            ' alone cannot be relied on.
            If (Page.IsValid) Then

                Dim profile_type As String
                profile_type = Request.QueryString("new_profile")
                If IsNothing(profile_type) Then
                    profile_type = "web"

                End If
                If profile_type.Equals("web") Then
                    Try
                        ' Opens the application's own web.config for editing. The
                        ' AppDomainAppVirtualPath plus "/" targets the root configuration of this
                        ' application.
                        Dim conf As System.Configuration.Configuration = WebConfigurationManager.OpenWebConfiguration(System.Web.HttpRuntime.AppDomainAppVirtualPath + "/")
                        Dim auth As AuthenticationSection = CType(conf.GetSection("system.web/authentication"), AuthenticationSection)
                        If Not IsNothing(auth) Then

                            Dim item As FormsAuthenticationUser
                            ' A name already present in the credentials store is reported as a
                            ' duplicate instead of being overwritten.
                            item = auth.Forms.Credentials.Users.Get(Me.TextBox_User_Name.Text)

                            If IsNothing(item) Then
                                ' The password is stored in whatever form the credentials section
                                ' declares: an SHA1 or MD5 hash from
                                ' HashPasswordForStoringInConfigFile, or the plain text for any
                                ' other format.
                                If auth.Forms.Credentials.PasswordFormat = FormsAuthPasswordFormat.SHA1 Then
                                    item = New FormsAuthenticationUser(Me.TextBox_User_Name.Text, System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(Me.TextBox_Password.Text, "SHA1"))
                                    auth.Forms.Credentials.Users.Add(item)
                                ElseIf auth.Forms.Credentials.PasswordFormat = FormsAuthPasswordFormat.MD5 Then
                                    item = New FormsAuthenticationUser(Me.TextBox_User_Name.Text, System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(Me.TextBox_Password.Text, "MD5"))
                                    auth.Forms.Credentials.Users.Add(item)
                                Else
                                    item = New FormsAuthenticationUser(Me.TextBox_User_Name.Text, Me.TextBox_Password.Text)
                                    auth.Forms.Credentials.Users.Add(item)
                                End If
                                ' Modified mode writes only the changed sections. The new user
                                ' must be saved before the restart call and before the redirect,
                                ' or it is lost.
                                conf.Save(System.Configuration.ConfigurationSaveMode.Modified)
                                default_setting.restart_after_config_save()
                                'transfer to new profile
                                Response.Redirect("new_profile.aspx?profile=web&key=" + Me.TextBox_User_Name.Text)
                            Else
                                Me.Label_message.Text = "user '" + Me.TextBox_User_Name.Text + "' is already exites"
                                Me.TextBox_Password.Text = ""
                                Me.TextBox_retype_password.Text = ""
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.ToString)
                    End Try
                    'register a new mobile user
                Else

                    Dim ws As New netshell_manager.ServiceGx
                    Dim da As New ds_service
                    ' The mobile path loads the entire settings dataset, adds one row, and posts
                    ' the whole dataset back. Users added elsewhere between these two calls are
                    ' not merged.
                    da.Merge(ws.getSetting(default_setting.service_user(), default_setting.service_password(), default_setting.service_key(default_setting.service_user())))
                    Dim user As ds_service.tbl_userRow
                    user = da.tbl_user.FindBylogin_name(Me.TextBox_User_Name.Text)

                    If IsNothing(user) Then
                        user = da.tbl_user.Newtbl_userRow
                        user.login_name = Me.TextBox_User_Name.Text
                        ' Mobile passwords are always stored as an SHA1 hash, whatever the
                        ' web.config format is.
                        user.password = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(Me.TextBox_Password.Text, "SHA1")
                        user.user_name = Me.TextBox_User_Name.Text

                        user.email = ""
                        user.address = ""
                        user.phone = ""
                        user.fax = ""
                        user.mobile = ""
                        ' These are the defaults for every new mobile user. Membership is
                        ' "Public;1;default", the profile starts now with an expiry of "10 days",
                        ' the profile is enabled, and usage is counter-bound at 20 allowed with 0
                        ' used.
                        user.groups = "Public;1;default"
                        user.profile_active = Now
                        user.profile_expire = "10 days"
                        user.is_disable_profile = "false"
                        user.is_counter_bound = "true"
                        user.allow_counter = 20
                        user.Counter = 0

                        ' The row is added to the local dataset first. The service only sees the
                        ' new user when updateSetting sends da.
                        da.tbl_user.Addtbl_userRow(user)
                        ws.updateSetting(default_setting.service_user(), default_setting.service_password(), da, default_setting.service_key(default_setting.service_user()))

                        'transfer to complete page
                        Response.Redirect("new_profile.aspx?profile=mobile&key=" + user.login_name)
                    Else
                        ' Duplicate login names leave the dataset untouched. Only the password
                        ' fields are cleared, so the name stays for correction.
                        Me.Label_message.Text = "user '" + Me.TextBox_User_Name.Text + "' is already exites"
                        Me.TextBox_Password.Text = ""
                        Me.TextBox_retype_password.Text = ""
                    End If

                End If

            End If
        Catch ex As Exception
            Me.Label_message.Text = "user '" + Me.TextBox_User_Name.Text + "' is not registered"
        End Try

    End Sub

    Private Sub TextBoxLogin_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Label_message.Text = ""
    End Sub
End Class
