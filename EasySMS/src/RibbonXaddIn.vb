' Ribbon handlers for an Outlook add-in: most buttons open one of six dialog forms built with the
' ribbon, or open an installed readme or guide through the shell. The balance button is the one
' involved path. It clears the shared bstr text, loads user settings and starts one thread per SMS
' gateway. It then polls bstr from the click handler until either thread appends a line through
' print_log. print_log guards bstr with a lock because both threads write it while the handler
' reads it.
Imports Microsoft.Office.Tools.Ribbon
Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Public Class RibbonXaddIn
    ''' <summary>
    ''' Each form is built once with the ribbon and reused, so a dialog keeps its state between
    ''' openings.
    ''' </summary>
    Dim FInbox As New FormInbox
    Dim FReport As New FormReport
    Dim FAbout As New FormAbout
    Dim FSetting As New FormSetting
    Dim FClient As New FrmClient
    Dim FChangePassword As New Form_Change_Password
    ''' <summary>
    ''' Reply text gathered from the gateway threads; empty means no reply has arrived yet.
    ''' </summary>
    Dim bstr As String = ""

    Private Sub RibbonXaddIn_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    Private Sub ButtonAboutEasySMS_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonAboutEasySMS.Click
        On Error Resume Next
        ' The Visible check skips a second ShowDialog while the form is already showing; any error
        ' is ignored.
        If FAbout.Visible = False Then FAbout.ShowDialog()
    End Sub

    Private Sub ButtonReadme_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonReadme.Click
        On Error Resume Next
        ' Starting a process on a document path opens it in the program the shell associates with
        ' the file type; a missing file fails silently under Resume Next.
        Dim file As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) + "\Welranix Software\EasySMS Outlook\readme.txt"
        Dim myProcess As New Process
        myProcess.StartInfo.FileName = file
        myProcess.Start()
    End Sub

    Private Sub ButtonUser_Guide_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonUser_Guide.Click
        On Error Resume Next
        Dim file As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) + "\Welranix Software\EasySMS Outlook\User's Guide.pdf"
        Dim myProcess As New Process
        myProcess.StartInfo.FileName = file
        myProcess.Start()
    End Sub

    Private Sub ButtonSetting_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonSetting.Click
        On Error Resume Next
        If FSetting.Visible = False Then FSetting.ShowDialog()
    End Sub

    Private Sub ButtonNew_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonNew.Click
        On Error Resume Next
        If FClient.Visible = False Then FClient.ShowDialog()
    End Sub

    Private Sub ButtonAccountBalance_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonAccountBalance.Click
        Try
            bstr = ""
            ' Settings must load before the threads start, since the threads read the gateway user
            ' names and passwords from ModuleOutlook.
            load_user_setting()
            Dim starlink As New Threading.Thread(AddressOf get_starlink_balance)
            ' Foreground threads keep the process alive until each gateway call returns, even
            ' after the handler stops waiting.
            starlink.IsBackground = False
            starlink.Start()

            Dim netshell As New Threading.Thread(AddressOf get_netshell_balance)
            netshell.IsBackground = False
            netshell.Start()
            Dim i As Integer = 0
            ' Polls once a second on the ribbon thread, which stays blocked meanwhile. The first
            ' non-empty bstr is shown and the handler returns, so a reply arriving later is not
            ' displayed. After eight empty checks, about eight seconds, it returns with no
            ' message.
            Do While True
                If bstr.Trim.Length = 0 Then
                    Threading.Thread.Sleep(1000)
                    i += 1
                Else
                    MessageBoxEx.Show(bstr, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                If i = 8 Then Return
            Loop
        Catch ex As Exception
            MessageBoxEx.Show(ex.Message, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub get_starlink_balance()
        ' A failed call jumps to l0 and is logged as an Error line, so the polling loop still gets
        ' text to show.
        On Error GoTo l0
        Dim gateway As New service.starlink.ServiceNeXT
        Dim balance As String = gateway.AccountInformation(ModuleOutlook.starlink_user, ModuleOutlook.starlink_password)
        print_log("StarLink ", balance)
        Return
l0:
        print_log("Error", Err.Description)
    End Sub

    Private Sub get_netshell_balance()
        On Error GoTo l0
        Dim gateway As New service.netshell.ServiceNeXT
        Dim balance As String = gateway.account_information(ModuleOutlook.netshell_user, ModuleOutlook.netshell_password)
        print_log("NetShell", balance)
        Return
l0:
        print_log("Error", Err.Description)
    End Sub
    ''' <summary>
    ''' Called by both gateway threads; the label and message become one line of bstr.
    ''' </summary>
    Public Sub print_log(ByVal type As String, ByVal msg As String)
        ' A reply starting "Error:" is relabelled, e.g. "Error: timeout" becomes "Error : timeout".
        If msg.StartsWith("Error:") Then
            type = "Error"
            msg = msg.Substring(6).Trim
        End If
        ' E.g. type "NetShell" and msg "250" append "NetShell : 250" and a line break. Both
        ' gateway threads append here, one at a time.
        SyncLock Me
            bstr += type + " : " + msg + vbCrLf
        End SyncLock
    End Sub

    Private Sub ButtonChangePassword_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonChangePassword.Click
        On Error Resume Next
        If FChangePassword.Visible = False Then FChangePassword.ShowDialog()
    End Sub

    Private Sub ButtonReceiveSMS_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonReceiveSMS.Click
        On Error Resume Next
        If FInbox.Visible = False Then FInbox.ShowDialog()
    End Sub

    Private Sub ButtonGetReport_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonGetReport.Click
        On Error Resume Next
        If FReport.Visible = False Then FReport.ShowDialog()
    End Sub
End Class
