Imports Microsoft.VisualBasic
Imports service.netshell
Public Module module_global

    Public _user As String = ""
    Public _password As String = ""
    Public service As New ServiceNeXT()

    Public Property netshell_user() As Object
        Get
            Return _user
        End Get
        Set(ByVal value As Object)
            _user = CStr(value)
        End Set
    End Property

    Public Property netshell_password() As Object
        Get
            Return _password
        End Get
        Set(ByVal value As Object)
            _password = CStr(value)
        End Set
    End Property

    Public Function isAdministrator() As Boolean
        ' false by default
        isAdministrator = False
        ' the default is user@netshell
        ' operatore operator@netshell
        ' system has administrator access also if is a daemon
        If _user.Trim.Equals("system@netshell") Or _user.Trim.Equals("default@netshell") Then
            isAdministrator = True
        End If

    End Function


End Module
