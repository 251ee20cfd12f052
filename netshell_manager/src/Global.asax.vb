Imports System.Web
Imports Microsoft.VisualBasic
Imports System.Web.SessionState
Imports System.ComponentModel

Public Class [Global]
    Inherits System.Web.HttpApplication

    Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Component Designer Generated Code "

    'Required by the Component Designer
    Private components As IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        '
        ' [INIT EMBEDDED REMOTING] WEB-CONFIG Remoting Configuration file 
        ' in aspx server
        ' remember to read the web.config and to configure what you want
        ' otherwise only basic remoting is performed 
        '
        System.Runtime.Remoting.RemotingConfiguration.Configure(HttpContext.Current.Server.MapPath("web.config"), False)
        '
        ' [STOP EMBEDDED REMOTING]
        '
    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session is started
    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires at the beginning of each request
    End Sub

    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires upon attempting to authenticate the use
    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when an error occurs
    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session ends
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application ends
    End Sub

End Class
