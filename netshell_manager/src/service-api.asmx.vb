Option Strict Off
Option Explicit On

Imports System.Security.Permissions
Imports System.Security.Cryptography
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports imrs.engine
Imports System.Web
Imports System.Web.Security
Imports System.Web.Configuration
Imports System.Configuration
Imports System.Net.Mail
Imports System.Net.Configuration

''' <summary>
''' Exposes an engine-backed web service whose methods each follow the same sequence: call
''' initialize to make sure the "system" and "default" forms users exist in web.config, check the
''' caller through IsAllowUser, then build a fresh imrs.engine.ServiceGx on dataPath with its key
''' set and forward the call. getMessage is open to any user who passes IsAllowUser, while the
''' setting and proposal methods also require the user name to be exactly "default" or "system". If
''' a check fails, the method returns without a value, so callers get Nothing or False. Any
''' exception inside a method is replaced by a generic one that names only that method.
''' </summary>
<WebService(Namespace:="http://www.service.example/"), _
WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class ServiceGx
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Every engine instance created here reads and writes under this folder inside the application
    ''' root.
    ''' </summary>
    Private dataPath As String = HttpRuntime.AppDomainAppPath & "\App_Data\imrs.engine\"
#Region "message interface"
    ''' <summary>
    ''' Feeds packectDATA to the engine and turns the queue it returns into an array, dropping any
    ''' Nothing entries; an empty queue returns Nothing rather than an empty array.
    ''' </summary>
    <WebMethod()> Public Function getMessage(ByVal user As String, ByVal password As String, ByVal packectDATA As Byte(), ByVal key As String) As messageProtocol.message()
        Try
            initialize()
            If IsAllowUser(user, password, key) Then
                Dim _service As New imrs.engine.ServiceGx(dataPath)
                _service.key = "<ENGINE_KEY>"
                ' The engine gets its SMTP host, port and credentials from the
                ' system.net/mailSettings section of the application's web.config, read on every
                ' call before getMessage runs.
                Dim cfg As System.Configuration.Configuration = System.Web.Configuration.WebConfigurationManager.OpenWebConfiguration(System.Web.HttpContext.Current.Request.ApplicationPath)
                Dim mailSettings As MailSettingsSectionGroup = cfg.GetSectionGroup("system.net/mailSettings")
                _service.smtp_host = mailSettings.Smtp.Network.Host
                _service.smtp_port = mailSettings.Smtp.Network.Port
                _service.smtp_user = mailSettings.Smtp.Network.UserName
                _service.smtp_password = mailSettings.Smtp.Network.Password

                Dim q As Queue = _service.getMessage(packectDATA)
                If q.Count > 0 Then
                    Dim msgArray(q.Count - 1) As messageProtocol.message
                    Dim I As Long = 0
                    Do
                        If q.Count > 0 Then
                            Dim m As messageProtocol.message = CType(q.Dequeue, messageProtocol.message)
                            If Not IsNothing(m) Then
                                msgArray(I) = m
                                I += 1
                            End If
                        Else
                            Exit Do
                        End If
                    Loop
                    ReDim Preserve msgArray(CInt(I) - 1)
                    Return msgArray
                End If

            End If
        Catch ex As Exception
            ' The original exception, including a null user or missing mail settings, is dropped;
            ' the caller sees only this fixed message.
            Throw New System.Exception("webservice error:function getMessage()")
        End Try
    End Function

#End Region

#Region "ds setting"
    <WebMethod()> Public Function updateSetting(ByVal user As String, ByVal password As String, ByVal obj As imrs.engine.ds_service, ByVal key As String) As Boolean
        Try
            initialize()
            ' VB's And evaluates both sides, so user.Equals runs even when authentication fails;
            ' the name match is case-sensitive.
            If IsAllowUser(user, password, key) And (user.Equals("default") Or user.Equals("system")) Then
                Dim _service As New imrs.engine.ServiceGx(dataPath)
                _service.key = "<ENGINE_KEY>"
                Return _service.update_setting(obj)
            End If
        Catch ex As Exception
            Throw New System.Exception("webservice error:function updateSetting()")
        End Try
    End Function
    ''' <summary>
    ''' Same gate as updateSetting; returns the engine's current setting object.
    ''' </summary>
    <WebMethod()> Public Function getSetting(ByVal user As String, ByVal password As String, ByVal key As String) As imrs.engine.ds_service
        Try
            initialize()
            If IsAllowUser(user, password, key) And (user.Equals("default") Or user.Equals("system")) Then
                Dim _service As New imrs.engine.ServiceGx(dataPath)
                _service.key = "<ENGINE_KEY>"
                Return _service.setting
            End If
        Catch ex As Exception
            Throw New System.Exception("webservice error:function getSetting()")
        End Try
    End Function
#End Region

#Region "ds proposal"
    ''' <summary>
    ''' Same gate as updateSetting; the engine's own return value is passed through.
    ''' </summary>
    <WebMethod()> Public Function updateProposal(ByVal user As String, ByVal password As String, ByVal obj As imrs.engine.ds_proposal, ByVal key As String) As Boolean
        Try
            initialize()
            If IsAllowUser(user, password, key) And (user.Equals("default") Or user.Equals("system")) Then
                Dim _service As New imrs.engine.ServiceGx(dataPath)
                _service.key = "<ENGINE_KEY>"
                Return _service.updateProposal(obj)
            End If
        Catch ex As Exception
            Throw New System.Exception("webservice error:function updateProposal()")
        End Try
    End Function
    ''' <summary>
    ''' Same gate as updateSetting; returns the engine's stored proposal.
    ''' </summary>
    <WebMethod()> Public Function getProposal(ByVal user As String, ByVal password As String, ByVal key As String) As imrs.engine.ds_proposal
        Try
            initialize()
            If IsAllowUser(user, password, key) And (user.Equals("default") Or user.Equals("system")) Then
                Dim _service As New imrs.engine.ServiceGx(dataPath)
                _service.key = "<ENGINE_KEY>"
                Return _service.getProposal
            End If
        Catch ex As Exception
            Throw New System.Exception("webservice error:function getProposal()")
        End Try
    End Function

#End Region
#Region "user authencation"
    ''' <summary>
    ''' Any exception from the key or credential check, such as a null key, is turned into False.
    ''' </summary>
    Private Function IsAllowUser(ByVal user As String, ByVal password As String, ByVal key As String) As Boolean
        Try
            ' Both checks are always evaluated; the user must match the machine-bound key and the
            ' credentials listed in web.config's forms section.
            Return is_secure_webservice(user, key) And System.Web.Security.FormsAuthentication.Authenticate(user, password)
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "utility"

    ''' <summary>
    ''' Adds the "system" and "default" users to the forms credentials when they are missing,
    ''' storing each password in the section's configured format. Every web method calls it before
    ''' authenticating, so both accounts exist before the first check.
    ''' </summary>
    Private Function initialize() As Boolean
        Try

            Dim cfg As System.Configuration.Configuration = WebConfigurationManager.OpenWebConfiguration(HttpRuntime.AppDomainAppVirtualPath & "/")
            Dim cfgSector As AuthenticationSection = cfg.GetSection("system.web/authentication")
            If Not IsNothing(cfgSector) Then
                ' The starting count is later compared with the new count to tell whether anything
                ' was added.
                Dim user_count As Integer = cfgSector.Forms.Credentials.Users.Count
                Dim cfgUser As FormsAuthenticationUser = cfgSector.Forms.Credentials.Users.Get("system")
                If IsNothing(cfgUser) Then
                    ' Passwords must be stored in the same form that
                    ' FormsAuthentication.Authenticate compares against: a SHA1 or MD5 hash, or
                    ' clear text for other formats.
                    If cfgSector.Forms.Credentials.PasswordFormat = FormsAuthPasswordFormat.SHA1 Then
                        cfgUser = New FormsAuthenticationUser("system", FormsAuthentication.HashPasswordForStoringInConfigFile("<SYSTEM_PASSWORD>", "SHA1"))
                        cfgSector.Forms.Credentials.Users.Add(cfgUser)
                    ElseIf cfgSector.Forms.Credentials.PasswordFormat = FormsAuthPasswordFormat.MD5 Then
                        cfgUser = New FormsAuthenticationUser("system", FormsAuthentication.HashPasswordForStoringInConfigFile("<SYSTEM_PASSWORD>", "MD5"))
                        cfgSector.Forms.Credentials.Users.Add(cfgUser)
                    Else
                        cfgUser = New FormsAuthenticationUser("system", "<SYSTEM_PASSWORD>")
                        cfgSector.Forms.Credentials.Users.Add(cfgUser)
                    End If
                End If
                cfgUser = cfgSector.Forms.Credentials.Users.Get("default")
                If IsNothing(cfgUser) Then
                    If cfgSector.Forms.Credentials.PasswordFormat = FormsAuthPasswordFormat.SHA1 Then
                        cfgUser = New FormsAuthenticationUser("default", FormsAuthentication.HashPasswordForStoringInConfigFile("<DEFAULT_SERVICE_PASSWORD>", "SHA1"))
                        cfgSector.Forms.Credentials.Users.Add(cfgUser)
                    ElseIf cfgSector.Forms.Credentials.PasswordFormat = FormsAuthPasswordFormat.MD5 Then
                        cfgUser = New FormsAuthenticationUser("default", FormsAuthentication.HashPasswordForStoringInConfigFile("<DEFAULT_SERVICE_PASSWORD>", "MD5"))
                        cfgSector.Forms.Credentials.Users.Add(cfgUser)
                    Else
                        cfgUser = New FormsAuthenticationUser("default", "<DEFAULT_SERVICE_PASSWORD>")
                        cfgSector.Forms.Credentials.Users.Add(cfgUser)
                    End If
                End If
                ' Saved only when a user was added: Mono rewrites an unchanged section without its <forms> element.
                If cfgSector.Forms.Credentials.Users.Count > user_count Then
                    cfg.Save(ConfigurationSaveMode.Modified)
                    ' Called only after a successful save, so an unchanged configuration causes no
                    ' restart.
                    default_setting.restart_after_config_save()
                End If
            End If
            Return True
        Catch ex As Exception
            ' Unlike the web methods, this keeps the full exception text as the message.
            Throw New System.Exception(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' The expected key is the SHA1 hash of the user name, the server's machine name and a fixed
    ''' suffix. The hash comes back as uppercase hex and String.Equals is case-sensitive, so a key
    ''' from one server fails on another.
    ''' </summary>
    Private Function is_secure_webservice(ByVal user As String, ByVal key As String)
        Return key.Equals(System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(user & Environment.MachineName & "<SERVICE_KEY_SALT>", "SHA1"))
    End Function
#End Region
End Class
