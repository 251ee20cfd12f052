' Polls a NetShell web service for incoming SMS and lists the results in an Outlook add-in window.
' On each TimerRead tick, a background thread runs load_sms, which parses the service reply into
' ListView rows and writes progress to ListBox1. Worker-thread updates reach the controls through
' add_item and add_log, which re-invoke themselves on the UI thread. Checked rows can be saved as
' Outlook notes, or their numbers can be copied into the reply form. Load applies the colour
' scheme first and starts the read timer only after that succeeds.
Imports Outlook = Microsoft.Office.Interop.Outlook
Public Class FormInbox

    ''' <summary>
    ''' A single reply form is kept for the life of this window and reused; ButtonXReply_Click opens
    ''' it only when it is not already visible.
    ''' </summary>
    Dim replyForm As New FrmClient
    ''' <summary>
    ''' The lock is Shared, so all FormInbox instances use it; it guards the multi-line log writes
    ''' in add_log.
    ''' </summary>
    Public Shared lk As New Threading.ReaderWriterLock

    ''' <summary>
    ''' Color.Magenta selects the overloads that take no custom colour; any other value is passed as
    ''' the tint. If theming throws, the error is shown and the form closes before TimerRead is ever
    ''' enabled.
    ''' </summary>
    Private Sub FormInbox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Set_Theme()
        Try
            ' The branch depends on the runtime type of m_BaseColorScheme; a value that is neither
            ' the 2007 nor the 2010 enum falls through to the Windows 7 table.
            If TypeOf (globalSetting.m_BaseColorScheme) Is DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme Then
                If globalSetting.m_CoustomColour = Color.Magenta Then
                    DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(globalSetting.m_BaseColorScheme, DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme))
                Else
                    DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(globalSetting.m_BaseColorScheme, DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme), globalSetting.m_CoustomColour)
                End If
            ElseIf TypeOf (globalSetting.m_BaseColorScheme) Is DevComponents.DotNetBar.Rendering.eOffice2010ColorScheme Then
                If globalSetting.m_CoustomColour = Color.Magenta Then
                    DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(Me, globalSetting.m_BaseColorScheme)
                Else
                    DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(globalSetting.m_BaseColorScheme, globalSetting.m_CoustomColour)
                End If
            Else
                If globalSetting.m_CoustomColour = Color.Magenta Then
                    DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(Me, globalSetting.m_BaseColorScheme)
                Else
                    DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(globalSetting.m_BaseColorScheme, globalSetting.m_CoustomColour)
                End If
            End If
            Invalidate()
            TimerRead.Enabled = True
        Catch ex As Exception
            DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a worker thread. Records in the reply are split on "^", and each record is split on
    ''' "~". For example, "X~555" becomes a row with text "555" and a Tag holding the decoded "X".
    ''' Records that do not split into exactly two parts are skipped without a log entry. Any
    ''' runtime error jumps to l0 and is logged.
    ''' </summary>
    Private Sub load_sms()

        On Error GoTo l0
        load_user_setting()
        Dim i As Integer
        Dim gateway As New service.netshell.ServiceNeXT
        add_log("Client", "your sms receive request send to netshell")
        Dim reply As String = gateway.read(netshell_user, netshell_password)

        If reply.StartsWith("Error:") Then
            add_log("Server", reply)
            Exit Sub
        End If
        Dim str() As String
        str = reply.Split("^")

        If str.Length > 0 Then
            For i = 0 To str.Length - 1
                If str(i).Trim.Length > 0 Then

                    ' The match ignores case and surrounding spaces, and it logs the whole reply
                    ' rather than only this record.
                    If str(i).ToLower.Trim.Equals("no message is pending for reading.") Then
                        add_log("Server", reply)
                    Else
                        Dim spl() As String
                        spl = str(i).Trim.Split("~")

                        If spl.Length = 2 Then
                            add_log("Server", "New message receive from " & spl(UBound(spl, 1)))

                            Dim lt As New ListViewItem(spl(UBound(spl, 1)))
                            lt.SubItems.Add("NetShell")
                            lt.Selected = True
                            lt.Tag = pduDecoder.decoder.getString(spl(LBound(spl, 1)))
                            add_item(lt)

                        End If

                    End If

                End If

            Next
        End If
        Exit Sub
l0:
        add_log("NetShell Error", Err.Description)
    End Sub
    ''' <summary>
    ''' These delegates let add_item and add_log call themselves again through Invoke when they are
    ''' called off the UI thread.
    ''' </summary>
    Delegate Sub additemCallback(ByVal lt As ListViewItem)
    Delegate Sub addlogCallback(ByVal type As String, ByVal msg As String)
    ''' <summary>
    ''' Invoke blocks the calling worker until the UI thread has added the row and scrolled it into
    ''' view; errors are swallowed.
    ''' </summary>
    Public Sub add_item(ByVal lt As ListViewItem)
        On Error Resume Next
        If Me.ListView1.InvokeRequired Then
            Dim d As New additemCallback(AddressOf add_item)
            Me.ListView1.Invoke(d, lt)
        Else
            ListView1.Items.Add(lt)
            ListView1.TopItem = lt
        End If
    End Sub
    ''' <summary>
    ''' A message that starts with "Error:" has that prefix removed and its type replaced by
    ''' "Error". Whitespace-only messages write nothing. Otherwise the code writes a timestamped
    ''' header, then the text in chunks of up to 200 characters (450 characters give 200, 200 and
    ''' 50), then a separator line, and selects the last line so the list scrolls to it.
    ''' </summary>
    Public Sub add_log(ByVal type As String, ByVal msg As String)
        On Error GoTo l0
        If ListBox1.InvokeRequired Then
            Dim d As New addlogCallback(AddressOf add_log)
            ListBox1.Invoke(d, type, msg)
        Else
l2:
            ' IsWriterLockHeld reports whether the current thread holds the writer lock; while it
            ' does, this branch sleeps one second and retries from l2.
            If Not lk.IsWriterLockHeld Then
                lk.AcquireWriterLock(Threading.Timeout.Infinite)
                If msg.StartsWith("Error:") Then
                    type = "Error"
                    msg = msg.Substring(6).Trim
                End If
                If msg.Trim.Length > 0 Then
                    ListBox1.Items.Add(Now.ToString & " : " & type)
l1:
                    If msg.Length > 200 Then
                        ListBox1.Items.Add(msg.Substring(0, 200))
                        msg = msg.Substring(200)
                        GoTo l1
                    ElseIf msg.Trim.Length > 0 Then
                        ListBox1.Items.Add(msg)
                    End If
                    ListBox1.Items.Add("............................................................................................................................")
                    ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                End If
                lk.ReleaseLock()
            Else
                Threading.Thread.Sleep(1000)
                GoTo l2
            End If
        End If
' l0 is reached both by falling through after a normal run and after an error, so releasing here
' keeps an exception between acquire and release from leaving the lock held.
l0:
        If lk.IsWriterLockHeld Then lk.ReleaseLock()
    End Sub

    ''' <summary>
    ''' Shows the decoded body kept in Tag of the first selected row.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        On Error Resume Next
        If Me.ListView1.SelectedIndices.Count > 0 Then
            TextBox1.Text = Me.ListView1.SelectedItems(0).Tag
        End If
    End Sub

    ''' <summary>
    ''' The buttons are enabled by polling the checked count on every tick rather than by handling
    ''' check events.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next
        If Me.ListView1.CheckedIndices.Count > 0 Then
            Me.ButtonXSaveAsNote.Enabled = True
            Me.ButtonXReply.Enabled = True
        Else
            Me.ButtonXSaveAsNote.Enabled = False
            Me.ButtonXReply.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Each checked row becomes a note with the body "number : message" in the "SMS" category.
    ''' Because of Resume Next, a failing item is skipped and the log line is still written.
    ''' </summary>
    Private Sub ButtonXSaveAsNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXSaveAsNote.Click
        On Error Resume Next
        Dim i As Integer
        For i = 0 To Me.ListView1.CheckedItems.Count - 1
            Dim lt As ListViewItem = Me.ListView1.CheckedItems(i)
            Dim noteItem As Outlook.NoteItem = g_olApp.CreateItem(Outlook.OlItemType.olNoteItem)
            noteItem.Body = lt.Text & " : " & lt.Tag
            noteItem.Categories = "SMS"
            noteItem.Save()
        Next
        add_log("EasySMS", "Selected message save message to note folder")
    End Sub

    Private Sub ButtonXSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXSelectAll.Click
        On Error Resume Next
        Dim i As Integer
        For i = 0 To Me.ListView1.Items.Count - 1
            Me.ListView1.Items(i).Checked = True
        Next
    End Sub

    Private Sub ButtonXClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXClear.Click
        On Error Resume Next
        Dim i As Integer
        For i = 0 To Me.ListView1.Items.Count - 1
            Me.ListView1.Items(i).Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Checked numbers are de-duplicated in the order they were checked and joined with line
    ''' breaks, so 111, 222 and 111 produce "111", a line break, then "222". The log entry is
    ''' written after the modal dialog closes.
    ''' </summary>
    Private Sub ButtonXReply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXReply.Click
        On Error GoTo l1
        If Not Me.replyForm.Visible Then
            Me.AddOwnedForm(Me.replyForm)
            Dim i As Integer

            Dim res As New Queue
            For i = 0 To Me.ListView1.CheckedItems.Count - 1
                Dim lt As ListViewItem = Me.ListView1.CheckedItems(i)

                If Not res.Contains(lt.Text) Then
                    res.Enqueue(lt.Text)
                End If
            Next
            If res.Count > 0 Then
                Me.replyForm.txtMobile.Text = ""
l0:
                Me.replyForm.txtMobile.Text &= res.Dequeue & vbCrLf
                If res.Count <> 0 Then
                    GoTo l0
                End If
                ' Trim removes the line break left after the last number.
                Me.replyForm.txtMobile.Text = Me.replyForm.txtMobile.Text.Trim
            End If
            Me.replyForm.ShowDialog()
            add_log("EasySMS", "create new sms for selected number")
        End If
        Exit Sub
l1:
        DevComponents.DotNetBar.MessageBoxEx.Show(Err.GetException.Message, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Each tick starts a new background thread that is not waited on; IsBackground keeps it from
    ''' holding the process open on exit.
    ''' </summary>
    Private Sub TimerRead_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRead.Tick
        Try
            Dim t As New Threading.Thread(AddressOf Me.load_sms)
            t.IsBackground = True
            t.Start()

        Catch ex As Exception
            add_log("NetShell Error", Err.Description)
        End Try
    End Sub

End Class
