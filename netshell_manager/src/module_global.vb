Imports Microsoft.VisualBasic
Imports service.netshell
Public Module module_global

    Public service As New ServiceNeXT()

    ' The signed-in account is kept in the visitor's session, so each visitor works with their own.
    Public Property netshell_user() As Object
        Get
            Return System.Web.HttpContext.Current.Session("netshell_user") & ""
        End Get
        Set(ByVal value As Object)
            System.Web.HttpContext.Current.Session("netshell_user") = CStr(value)
        End Set
    End Property

    Public Property netshell_password() As Object
        Get
            Return System.Web.HttpContext.Current.Session("netshell_password") & ""
        End Get
        Set(ByVal value As Object)
            System.Web.HttpContext.Current.Session("netshell_password") = CStr(value)
        End Set
    End Property

    Public Function isAdministrator() As Boolean
        ' false by default
        isAdministrator = False
        ' the default is user@netshell
        ' operatore operator@netshell
        ' system has administrator access also if is a daemon
        If netshell_user.Trim.Equals("system@netshell") Or netshell_user.Trim.Equals("default@netshell") Then
            isAdministrator = True
        End If

    End Function


End Module
