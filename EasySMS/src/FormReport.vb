' Fetches SMS delivery reports from the NetShell and StarLink web services and shows them, and can
' save checked reports as Outlook notes. On load the form applies its colour scheme and starts one
' thread per gateway. Each thread splits its reply on "^" and passes every non-blank report to
' add_log, which runs its work on the UI thread. There it adds one ListView1 row per report with a
' Success or Fail status, and writes other messages to ListBox1. The shared ReaderWriterLock and
' the ctr counter are used only inside add_log.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic
Imports System.Threading
Imports Microsoft.Office.Interop

Imports System.Security.Cryptography
Partial Public Class FormReport

    ''' <summary>
    ''' Shared by all FormReport instances; add_log holds its writer lock while it changes the
    ''' lists.
    ''' </summary>
    Public Shared lk As New ReaderWriterLock
    ''' <summary>
    ''' Appended to the OADate text to form each report row's first column, and increased after each
    ''' NetShell or StarLink row. For example, OADate 45000.5 with ctr 3 gives "45000.53".
    ''' </summary>
    Private ctr As Long = 1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub FormReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Set_Theme()
        Try
            ' A custom colour of Magenta takes the overload that gets only the scheme. Any other
            ' colour is passed along with the base scheme.
            If TypeOf m_BaseColorScheme Is eOffice2007ColorScheme Then
                If m_CoustomColour = Color.Magenta Then
                    RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(m_BaseColorScheme, eOffice2007ColorScheme))
                Else
                    RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(m_BaseColorScheme, m_CoustomColour)
                End If
            ElseIf TypeOf m_BaseColorScheme Is eOffice2010ColorScheme Then
                If m_CoustomColour = Color.Magenta Then
                    RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(Me, CType(m_BaseColorScheme, eOffice2010ColorScheme))
                Else
                    RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(m_BaseColorScheme, m_CoustomColour)
                End If
            Else
                If m_CoustomColour = Color.Magenta Then
                    RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(Me, CType(m_BaseColorScheme, eWindows7ColorScheme))
                Else
                    RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(m_BaseColorScheme, m_CoustomColour)
                End If
            End If
            Invalidate()
            load_user_setting()
            ' Both fetches run on non-background threads, so the process stays alive until each
            ' web call finishes. Both threads report through add_log.
            Dim t As New System.Threading.Thread(AddressOf get_netshell_report)
            t.IsBackground = False
            t.Start()


            Dim t2 As New System.Threading.Thread(AddressOf get_starlink_report)
            t2.IsBackground = False
            t2.Start()

        Catch ex As Exception
            ' Any failure while applying the theme, loading settings or starting the threads shows
            ' the message and closes the form.
            MessageBoxEx.Show(ex.Message, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try

    End Sub

    Public Delegate Sub addlogCallback(ByVal type As String, ByVal msg As String)

    Public Sub add_log(ByVal type As String, ByVal msg As String)

        On Error GoTo L0
        ' On a worker thread, add_log calls itself again on the UI thread through Invoke, which
        ' blocks the caller until that call ends.
        If Me.ListBox1.InvokeRequired Then
            Dim d As New addlogCallback(AddressOf Me.add_log)
            Me.ListBox1.Invoke(d, New Object() {type, msg})
        Else
            Do Until Not FormReport.lk.IsWriterLockHeld
                Thread.Sleep(1000)
            Loop
            lk.AcquireWriterLock(Timeout.Infinite)

            ' An "Error:" prefix turns the entry into type Error and cuts the six-character
            ' prefix, so "Error: timeout" becomes "timeout".
            If msg.StartsWith("Error:", StringComparison.Ordinal) Then
                type = "Error"
                msg = msg.Substring(6).Trim
            ElseIf msg.Equals("no report is pending for reading.") Then
                type = "Event"


            End If
            ' A blank message adds nothing, not even the separator line.
            If msg.Trim.Length > 0 Then


                ' This type check is case-sensitive, while the StarLink check below lowercases the
                ' type first.
                If type.Equals("netshell") Then


                    Dim reportItem As New ListViewItem(Now.ToOADate & ctr)
                    reportItem.SubItems.Add("NetShell")
                    ' The status comes from comparing the whole report text with the two failure
                    ' messages in netshell_status.
                    If netshell_status(msg) Then
                        reportItem.SubItems.Add("Success")
                    Else
                        reportItem.SubItems.Add("Fail")
                    End If
                    reportItem.Selected = True
                    ' Tag holds the full report text, which ListView1_SelectedIndexChanged shows
                    ' in TextBox1.
                    reportItem.Tag = msg
                    ListView1.Items.Add(reportItem)
                    ListView1.TopItem = reportItem
                    ListBox1.Items.Add("Receive new delivery report from NetShell.")
                    ctr = ctr + 1
                ElseIf type.ToLower.Equals("starlink") Then

                    Dim reportItem As New ListViewItem(Now.ToOADate & ctr)
                    reportItem.SubItems.Add("StarLink")
                    If starlink_status(msg) Then
                        reportItem.SubItems.Add("Success")
                    Else
                        reportItem.SubItems.Add("Fail")
                    End If
                    reportItem.Tag = msg
                    reportItem.Selected = True
                    ListView1.Items.Add(reportItem)
                    ListView1.TopItem = reportItem
                    ListBox1.Items.Add("Receive new delivery report from StarLink.")
                    ctr = ctr + 1

                Else

                    ' Other types get a timestamped header, then the message in pieces of at most
                    ' 200 characters. A 450-character message gives 200, 200 and 50.
                    ListBox1.Items.Add(Now.ToString & " : " & type)
                    Do
                        If msg.Length > 200 Then
                            ListBox1.Items.Add(msg.Substring(0, 200))
                            msg = msg.Substring(200)

                        Else
                            ' A last piece that is only whitespace is dropped.
                            If msg.Trim.Length > 0 Then
                                ListBox1.Items.Add(msg)
                            End If
                            Exit Do
                        End If
                    Loop
                End If
                ListBox1.Items.Add("............................................................................................................................")
                ' Selecting the last entry scrolls the list to the newest line.
                ListBox1.SelectedIndex = ListBox1.Items.Count - 1
            End If
            lk.ReleaseLock()
        End If
' Both the normal path and the error path end here, and the lock is released if it is still held
' so later calls are not blocked.
L0:
        If lk.IsWriterLockHeld Then lk.ReleaseLock()

    End Sub
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        On Error Resume Next
        If ListView1.SelectedIndices.Count > 0 Then
            ' The detail box shows the stored report text of the first selected row.
            TextBox1.Text = ListView1.SelectedItems(0).Tag
        End If

    End Sub
    ''' <summary>
    ''' The save button's state is polled on each tick rather than set when an item is checked.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next
        If ListView1.CheckedIndices.Count > 0 Then
            ButtonXSaveAsNote.Enabled = True
        Else
            ButtonXSaveAsNote.Enabled = False
        End If

    End Sub
    Private Sub get_netshell_report()
        On Error GoTo L0
        Dim gateway As New service.netshell.ServiceNeXT
        add_log("Client", "your request for delevery report send to netshell server")
        ' The reply is one string of "^"-separated reports, and empty pieces are skipped.
        Dim reply As String = gateway.account_reports(netshell_user, netshell_password)


        Dim reports As String() = reply.Split("^")
        If reports.Length > 0 Then

            For i As Integer = 0 To reports.Length - 1 Step 1

                If reports(i).Trim.Length > 0 Then
                    add_log("netshell", (reports(i).Trim))
                End If
            Next
        End If
        Return

L0:
        ' A failed call is logged with type "NetShell Error", so it goes to ListBox1 rather than
        ' the report list.
        add_log("NetShell Error", Err.Description)

    End Sub
    Private Sub get_starlink_report()
        On Error GoTo L0
        Dim gateway As New service.starlink.ServiceNeXT
        add_log("Client", "your request for delevery report send to starlink server")
        Dim reply As String = gateway.AccountReports(starlink_user, starlink_password)

        Dim reports As String() = reply.Split("^")
        If reports.Length > 0 Then

            For i As Integer = 0 To reports.Length - 1 Step 1

                If reports(i).Trim.Length > 0 Then
                    add_log("starlink", (reports(i).Trim))
                End If
            Next
        End If
        Return

L0:
        ' A failed call is logged with type "StarLink Error", so it goes to ListBox1 rather than
        ' the report list.
        add_log("StarLink Error", Err.Description)
    End Sub
    ''' <summary>
    ''' Only the two exact messages naming netshell_user count as failure. Any other text, including
    ''' text not recognised, counts as Success.
    ''' </summary>
    Public Function netshell_status(ByVal str As String) As Boolean

        If str.Equals("message recive from " & netshell_user & ", unable to send message due to time out.") Then

            Return (False)
        End If

        If str.Equals("bad message recive from " & netshell_user & ", unable to send message.") Then

            Return (False)
        End If


        Return True

    End Function
    ''' <summary>
    ''' Follows the same rule as netshell_status, but with starlink_user in the two failure
    ''' messages.
    ''' </summary>
    Public Function starlink_status(ByVal str As String) As Boolean

        If str.Equals("message recive from " & starlink_user & ", unable to send message due to time out.") Then
            Return (False)
        End If

        If str.Equals("bad message recive from " & starlink_user & ", unable to send message.") Then
            Return (False)
        End If

        Return True

    End Function

    Private Sub ButtonXSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXSelectAll.Click
        On Error Resume Next
        ' Checking every row makes the save button active on the next timer tick.
        For i As Integer = 0 To ListView1.Items.Count - 1 Step 1
            ListView1.Items(i).Checked = True
        Next

    End Sub

    Private Sub ButtonXClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXClear.Click
        On Error Resume Next
        For i As Integer = 0 To ListView1.Items.Count - 1 Step 1

            ListView1.Items(i).Checked = False

        Next
    End Sub

    Private Sub ButtonXSaveAsNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXSaveAsNote.Click
        On Error Resume Next
        Dim ind As Integer
        ' Each checked row becomes one Outlook note. Under On Error Resume Next, a failure on one
        ' note does not stop the others.
        For ind = 0 To ListView1.CheckedItems.Count - 1 Step 1
            Dim item As ListViewItem = ListView1.CheckedItems(ind)

            Dim noteItem As Outlook.NoteItem = g_olApp.CreateItem(Outlook.OlItemType.olNoteItem)
            ' SubItems(1) holds the gateway name, so the body reads "NetShell : report text" or
            ' "StarLink : report text".
            noteItem.Body = item.SubItems(1).Text & " : " & item.Tag
            noteItem.Categories = "Delivery Report"
            noteItem.Save()
        Next
        ' This is logged once after the loop, whether or not every note was saved.
        add_log("EasySMS", "Selected delivery report save to note folder")
    End Sub
End Class
