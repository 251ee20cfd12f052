' Echoes each sent line into the mailbox text box, then packs the message and sends it to the
' netshell_manager.ServiceGx web service with credentials from default_setting. Every non-null
' message the service returns is appended under its source address. The whole chat history lives
' only in TextBoxMailBox.Text and grows with each click.
Imports System.Web
Imports messageProtocol
Imports Microsoft.VisualBasic

Partial Public Class messenger
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' A new service proxy is created with each page instance, so every postback gets its own.
    ''' </summary>
    Protected WebServ As New netshell_manager.ServiceGx
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
    End Sub

    Private Sub ButtonSend_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSend.Click

        ' A mailbox that holds only whitespace counts as empty, so the log starts without a
        ' leading line break.
        If TextBoxMailBox.Text.Trim.Length > 0 Then
            With TextBoxMailBox
                .Text = .Text & vbCrLf & " >>>>>>>>>>>> " & Now.ToString & vbCrLf & " send: " & TextBoxMessage.Text
            End With
        Else
            TextBoxMailBox.Text = " >>>>>>>>>>>> " & Now.ToString & vbCrLf & " send: " & TextBoxMessage.Text
        End If


        Dim msg As New message
        msg.messageString = TextBoxMessage.Text.Trim
        msg.messageType = "text/request"
        msg.sourceAddress = Request.UserHostName.ToString & "@messenger"

        ' The packed request goes out in one call with the service user's name, password and the
        ' key looked up for that user. The reply is an array of messages and may be Nothing.
        Dim receivedMessageStack() As messageProtocol.message = WebServ.getMessage(default_setting.service_user, default_setting.service_password, msg.Pack, default_setting.service_key(default_setting.service_user))

        ' AndAlso stops Length from being read when the reply is Nothing.
        If IsNothing(receivedMessageStack) = False AndAlso receivedMessageStack.Length > 0 Then
            For i As Long = 0 To receivedMessageStack.Length - 1
                ' Null entries are skipped, and the others are appended in array order.
                If IsNothing(receivedMessageStack(i)) = False Then
                    If TextBoxMailBox.Text.Length > 0 Then
                        With TextBoxMailBox
                            .Text = .Text & vbCrLf & " receive:" & receivedMessageStack(i).sourceAddress & ": " & receivedMessageStack(i).messageString
                        End With
                    Else
                        TextBoxMailBox.Text = " receive:" & receivedMessageStack(i).sourceAddress & ": " & receivedMessageStack(i).messageString
                    End If
                End If

            Next

        End If

    End Sub
End Class
