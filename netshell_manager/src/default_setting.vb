Imports Microsoft.VisualBasic
Imports System.Web.Security

Public Module default_setting
    ''' <summary>
    ''' Backs both app_data_directory and Xml_File_Path, so a value set through the property is what
    ''' both return; it stays Nothing until first set.
    ''' </summary>
    Private strDirectory As String
    Private objectSecurity As New System.Web.Security.FormsAuthentication
    Private Cache As New System.Web.Caching.Cache
    Private strServiceManager As String = "<SERVER_MANAGER_SECRET>" 'for system only
    Public Function app_data_directory() As String
        Return strDirectory
    End Function
    ''' <summary>
    ''' Typed Object but stored in a String field, so a set value is converted to its string form,
    ''' and one with no such conversion throws InvalidCastException.
    ''' </summary>
    Property Xml_File_Path() As Object
        Get
            Return strDirectory
        End Get
        Set(ByVal value As Object)
            strDirectory = value
        End Set
    End Property
    Property Server_Manager() As Object
        Get
            Return strServiceManager
        End Get
        Set(ByVal value As Object)
            strServiceManager = value
        End Set
    End Property
    Property Security() As Object
        Get
            Return objectSecurity
        End Get
        Set(ByVal value As Object)
            objectSecurity = value
        End Set
    End Property
    Property web_service_cache() As Object
        Get
            Return Cache
        End Get
        Set(ByVal value As Object)
            Cache = value
        End Set
    End Property
    ''' <summary>
    ''' True only for "system" in any case ("SYSTEM" too); any other name falls off the end and
    ''' returns False, and Nothing throws on ToLower.
    ''' </summary>
    Public Function is_web_admin(ByVal user As String) As Boolean
        If user.ToLower.Equals("system") Then Return True
    End Function
    Public Function service_user() As String
        Return "default"
    End Function
    Public Function service_password() As String
        Return "<DEFAULT_SERVICE_PASSWORD>"
    End Function
    Public Function service_key(ByVal user As String) As String
        ' The hash mixes in the machine name, so one user gets a different key on each server; the
        ' result is the SHA1 digest as upper-case hex, 40 characters.
        Return FormsAuthentication.HashPasswordForStoringInConfigFile(user & Environment.MachineName & "<SERVICE_KEY_SALT>", "SHA1")
    End Function
    ' Mono does not restart the site on its own web.config saves; restart it so that changed credentials take effect,
    ' a second later, so that the current response is sent first.
    Public Sub restart_after_config_save()
        ' Unloading the AppDomain also drops this module's fields, so Xml_File_Path and the others
        ' return to their initial values after the restart.
        Threading.ThreadPool.QueueUserWorkItem(Sub(state)
                                                   Threading.Thread.Sleep(1000)
                                                   System.Web.HttpRuntime.UnloadAppDomain()
                                               End Sub)
    End Sub

End Module
