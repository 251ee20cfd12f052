' A form for sending one SMS text to a list of numbers, one per line, through one of two
' web-service gateways. The send button starts a background thread running send_message. That
' method first calls load_user_setting, which supplies the gateway choice and credentials, then
' sends to each valid, not-yet-seen number. If the chosen gateway's reply starts with "Error:" and
' OnErrorRoute is set, it retries through the other gateway. Replies go to the list box through
' add_log, which marshals onto the UI thread; successes are counted in ctr, and Timer1 shows that
' count along with the message-length and line counters.
Imports System.Data.OleDb
Imports System.Threading
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.DotNetBar
Imports System.Net

Public Class FrmClient
    Inherits DevComponents.DotNetBar.Office2007Form
    Private obj_application As Windows.Forms.Application

    ''' <summary>
    ''' Count of sends whose reply did not start with "Error:". It is incremented with Interlocked
    ''' on worker threads and read by Timer1_Tick on the UI thread, and it is never reset while the
    ''' form lives.
    ''' </summary>
    Dim ctr As Long = 0

    ''' <summary>
    ''' Both pickers are created once with the form and reused on every button click, so their state
    ''' persists between openings.
    ''' </summary>
    Private f_user As FormUser = New FormUser
    Private fgroup As FormGroup = New FormGroup

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Help_Button_Clicked(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles Me.HelpRequested
        ' Any failure, such as a missing guide file or no PDF viewer, is silently ignored.
        On Error Resume Next
        Dim file_name As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) & "\Welranix Software\EasySMS Outlook\User's Guide.pdf"
        Dim pr As New Process()
        pr.StartInfo.FileName = file_name
        pr.Start()
        Exit Sub
    End Sub
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FormClosing

        txtMobile.Text = ""
        txtSMS.Text = ""
    End Sub
    ''' <summary>
    ''' An error anywhere in theme setup shows the message and closes the form instead of leaving it
    ''' half-styled.
    ''' </summary>
    Private Sub FrmClient_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        Set_Theme()
        txtOrig.Text = "EasySMS"
        If TypeOf globalSetting.m_BaseColorScheme Is eOffice2007ColorScheme Then
            ' Magenta stands for "no custom colour": the base scheme is applied alone, and any
            ' other colour is passed to tint it.
            If globalSetting.m_CoustomColour = System.Drawing.Color.Magenta Then
                RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(globalSetting.m_BaseColorScheme, eOffice2007ColorScheme))
            Else : RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(globalSetting.m_BaseColorScheme, eOffice2007ColorScheme), globalSetting.m_CoustomColour)
            End If
        ElseIf TypeOf globalSetting.m_BaseColorScheme Is eOffice2010ColorScheme Then
            If globalSetting.m_CoustomColour = System.Drawing.Color.Magenta Then
                RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(Me, CType(globalSetting.m_BaseColorScheme, eOffice2010ColorScheme))
            Else : RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(CType(globalSetting.m_BaseColorScheme, eOffice2010ColorScheme), globalSetting.m_CoustomColour)
            End If
        Else
            ' Any scheme that is neither the 2007 nor the 2010 type is cast to
            ' eWindows7ColorScheme, and a failed cast lands in the error handler.
            If globalSetting.m_CoustomColour = System.Drawing.Color.Magenta Then
                RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(Me, CType(globalSetting.m_BaseColorScheme, eWindows7ColorScheme))
            Else : RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(CType(globalSetting.m_BaseColorScheme, eWindows7ColorScheme), globalSetting.m_CoustomColour)
            End If
        End If
        Me.Invalidate()
        Exit Sub
L0:
        DevComponents.DotNetBar.MessageBoxEx.Show(Err.Description, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs on the thread started by ButtonX1_Click. With On Error GoTo, the first exception ends
    ''' the whole batch, so later numbers are not attempted.
    ''' </summary>
    Private Sub send_message()
        On Error GoTo L0
        ' Must run first, because the gateway flag, OnErrorRoute and both sets of credentials are
        ' read after it.
        load_user_setting()
        If IsStarlinkDefaultGateway Then
            Dim starlink_server As New service.starlink.ServiceNeXT
            Dim str_groups() As String = txtMobile.Lines
            ' Used only as a set of numbers already handled in this batch. A number is enqueued
            ' after its attempt whether or not it succeeded, so a repeated line is skipped rather
            ' than retried.
            Dim queue As Queue = New Queue
            Dim mobile_num As String
            Dim a_mobile_num() As String
            Dim i As Integer
            Dim str_responce As String
            Dim str_mobile As String

            For i = 0 To str_groups.Length - 1
                str_mobile = str_groups(i)
                ' A line of the form "name:number" uses the part after the first colon, so
                ' "Ann:9876543210" sends to 9876543210 while the whole line is logged. A line with
                ' no colon is used as it is.
                a_mobile_num = str_groups(i).Split(":")
                If (a_mobile_num.Length = 1) Then : mobile_num = a_mobile_num(LBound(a_mobile_num))
                Else : mobile_num = a_mobile_num(LBound(a_mobile_num) + 1)
                End If
                ' Lines splits on CRLF and on the LF that Mono's text box puts in; Trim drops the spaces.
                mobile_num = mobile_num.Trim
                str_mobile = str_mobile.Trim
                If Me.IsValidAddress(mobile_num.Trim) Then
                    If Not queue.Contains(mobile_num.Trim) Then
                        add_log("Client", "your sms to mobile # " & str_mobile & " send to server")
                        ' The starlink service takes the plain message text and a flash flag.
                        str_responce = starlink_server.Send(txtOrig.Text, mobile_num, txtSMS.Text, starlink_user, starlink_password, CheckBoxXDeliveryReport.Checked.ToString, CheckBoxXFlashSMS.Checked.ToString, False)
                        If Not str_responce.StartsWith("Error:") Then
                            Interlocked.Increment(ctr)
                        Else
                            If OnErrorRoute Then
                                Dim netshell_server As New service.netshell.ServiceNeXT
                                Dim pdu_text As String = ""
                                If CheckBoxXFlashSMS.Checked Then
                                    ' The netshell service takes an encoded PDU instead of plain
                                    ' text, so the message is encoded here as a flash or ordinary
                                    ' 7-bit message with a one-week validity period.
                                    Dim flash_message As pduEncoder.FlashMessage = New pduEncoder.FlashMessage(txtSMS.Text, False, pduEncoder.ENUM_MESSAGE_VALADITY_PERIOD.ONEWEEK)
                                    pdu_text = flash_message.ToString()
                                Else
                                    Dim text_message As pduEncoder.TextMessage = New pduEncoder.TextMessage(txtSMS.Text, False, pduEncoder.ENUM_MESSAGE_VALADITY_PERIOD.ONEWEEK, pduEncoder.ENUM_MESSAGE_ENCODING.DEFAULT_7_BIT, pduEncoder.ENUM_MESSAGE_CLASS.UNKNOWNOREAL, pduEncoder.ENUM_MESSAGE_PROTOCOL_IDENTIFIER.UNKOWNOREAL)
                                    pdu_text = text_message.ToString()
                                End If

                                ' The fallback reply overwrites the first one, so only the second
                                ' gateway's answer reaches the log.
                                str_responce = netshell_server.send(txtOrig.Text, mobile_num, pdu_text, netshell_user, netshell_password, CheckBoxXDeliveryReport.Checked.ToString)
                                If Not str_responce.StartsWith("Error:") Then
                                    Interlocked.Increment(ctr)
                                End If
                            End If
                        End If
                        add_log("Server", str_responce)
                        queue.Enqueue(mobile_num.Trim)
                    End If
                Else
                    add_log("Error", "invalid mobile number: " & str_mobile & " unable to send.")
                End If
            Next
            queue = Nothing
        Else
            Dim netshell_server As New service.netshell.ServiceNeXT
            Dim str_groups() As String = txtMobile.Lines
            Dim queue As Queue = New Queue
            Dim mobile_num As String
            Dim a_mobile_num() As String
            Dim i As Integer
            Dim str_responce As String
            Dim str_mobile As String

            ' Mirrors the branch above with the gateways swapped: netshell is tried first and
            ' starlink is the fallback.
            For i = 0 To str_groups.Length - 1
                str_mobile = str_groups(i)
                a_mobile_num = str_groups(i).Split(":")
                If (a_mobile_num.Length = 1) Then : mobile_num = a_mobile_num(LBound(a_mobile_num))
                Else : mobile_num = a_mobile_num(LBound(a_mobile_num) + 1)
                End If
                mobile_num = mobile_num.Trim
                str_mobile = str_mobile.Trim
                If Me.IsValidAddress(mobile_num.Trim) Then
                    If Not queue.Contains(mobile_num.Trim) Then
                        add_log("Client", "your sms to mobile # " & str_mobile & " send to server")
                        Dim pdu_text As String = ""
                        If CheckBoxXFlashSMS.Checked Then
                            Dim flash_message As pduEncoder.FlashMessage = New pduEncoder.FlashMessage(txtSMS.Text, False, pduEncoder.ENUM_MESSAGE_VALADITY_PERIOD.ONEWEEK)
                            pdu_text = flash_message.ToString()
                        Else
                            Dim text_message As pduEncoder.TextMessage = New pduEncoder.TextMessage(txtSMS.Text, False, pduEncoder.ENUM_MESSAGE_VALADITY_PERIOD.ONEWEEK, pduEncoder.ENUM_MESSAGE_ENCODING.DEFAULT_7_BIT, pduEncoder.ENUM_MESSAGE_CLASS.UNKNOWNOREAL, pduEncoder.ENUM_MESSAGE_PROTOCOL_IDENTIFIER.UNKOWNOREAL)
                            pdu_text = text_message.ToString()
                        End If
                        str_responce = netshell_server.send(txtOrig.Text, mobile_num, pdu_text, netshell_user, netshell_password, CheckBoxXDeliveryReport.Checked.ToString)
                        If Not str_responce.StartsWith("Error:") Then
                            Interlocked.Increment(ctr)
                        Else
                            If OnErrorRoute Then
                                Dim starlink_server As New service.starlink.ServiceNeXT
                                str_responce = starlink_server.Send(txtOrig.Text, mobile_num, txtSMS.Text, starlink_user, starlink_password, CheckBoxXDeliveryReport.Checked.ToString, CheckBoxXFlashSMS.Checked.ToString, False)
                                If Not str_responce.StartsWith("Error:") Then
                                    Interlocked.Increment(ctr)
                                End If
                            End If
                        End If
                        add_log("Server", str_responce)
                        queue.Enqueue(mobile_num.Trim)
                    End If
                Else
                    add_log("Error", "invalid mobile number: " & str_mobile & " unable to send.")
                End If
            Next
            queue = Nothing
        End If
        Exit Sub
L0:
        DevComponents.DotNetBar.MessageBoxEx.Show(Err.Description, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

    ''' <summary>
    ''' Safe to call from any thread: off the UI thread it re-invokes itself synchronously on the
    ''' list box's thread.
    ''' </summary>
    Public Sub add_log(ByVal type As String, ByVal msg As String)
        ' A reply prefixed "Error:" is relabelled as type Error and has the prefix removed. This
        ' happens before the Invoke; the re-entered call checks the stripped text again.
        If msg.StartsWith("Error:") Then
            type = "Error"
            msg = msg.Substring(6).Trim
        End If
        If Me.ListBox1.InvokeRequired Then
            Dim d As New addlogCallback(AddressOf Me.add_log)
            Me.ListBox1.Invoke(d, New Object() {type, msg})
        Else
            ' Each entry is a timestamp-and-type header, the message wrapped at 45 characters, and
            ' a dotted separator. For example, a 100-character message gives chunks of 45, 45 and
            ' 10. Each chunk is cut before it is trimmed.
            Me.ListBox1.Items.Add(Now.ToString & " : " & type)
            While True
                If msg.Length > 45 Then
                    Me.ListBox1.Items.Add(Trim(msg.Substring(0, 45)))
                    msg = msg.Substring(45)
                Else
                    Me.ListBox1.Items.Add(Trim(msg))
                    Exit While
                End If
            End While
            Me.ListBox1.Items.Add("....................................................................................")
            ' Selecting the last item scrolls the list so the newest entry is visible.
            Me.ListBox1.SelectedIndex = Me.ListBox1.Items.Count - 1
        End If
    End Sub
    Public Delegate Sub addlogCallback(ByVal type As String, ByVal msg As String)

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Shows how the text splits into 160-character parts. For example, 350 characters gives
        ' 350 Mod 160 = 30 and (350 - 30) / 160 = 2, shown as "2 X 160 + [30]". 320 shows "2 X
        ' 160", and 50 shows "[50]".
        If txtSMS.Text.Length > 160 Then
            If txtSMS.Text.Length Mod 160 = 0 Then
                Me.Label4.Text = (txtSMS.Text.Length - (txtSMS.Text.Length Mod 160)) / 160 & " X 160"
            Else : Me.Label4.Text = (txtSMS.Text.Length - (txtSMS.Text.Length Mod 160)) / 160 & " X 160 + [" & (txtSMS.Text.Length Mod 160) & "]"
            End If
        ElseIf txtSMS.Text.Length = 160 Then
            Me.Label4.Text = "1 X 160"
        Else : Me.Label4.Text = "[" & txtSMS.Text.Length & "]"
        End If
        Dim IPs As IPAddress() = Dns.GetHostByName(Dns.GetHostName()).AddressList
        ' Shows only the first address that DNS returns for this host.
        Dim myIpAddress As String = IPs(0).ToString()

        labelStatus.Text = "IP ADDRESS : " & myIpAddress & "         |        Message # " & ctr

        ' Counts every line in the recipient box, including blank, invalid and duplicate ones, so
        ' it can be larger than the number actually sent.
        Me.Label6.Text = "Counter : " & Me.txtMobile.Lines.Length
        Me.Text = " EasySMS v" & My.Application.Info.Version.ToString

    End Sub
    ''' <summary>
    ''' A number is valid when it converts to a Long and is at least 10 characters long. Text that
    ''' will not convert jumps to L0 and returns False. A shorter numeric string such as "98765"
    ''' passes the conversion, skips the Return True and falls through to the same Return False.
    ''' </summary>
    Public Function IsValidAddress(ByVal str As String) As Boolean
        On Error GoTo L0
        Dim lng_mob As Long = CType(str, Long)
        If str.Length >= 10 Then
            Return True
        End If
L0:
        Return False
    End Function
    Private Sub ButtonXInsertGroups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXInsertGroups.Click
        ' The Visible check keeps a second copy of the dialog from opening; SetFrm hands the
        ' picker a reference back to this form.
        If Not fgroup.Visible Then
            fgroup.SetFrm = Me
            Me.AddOwnedForm(fgroup)
            fgroup.ShowDialog()
        End If
    End Sub

    Private Sub ButtonXInsertNumbers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXInsertNumbers.Click
        If Not f_user.Visible Then
            f_user.SetFrm = Me
            Me.AddOwnedForm(f_user)
            f_user.ShowDialog()
        End If
    End Sub
    Private Sub ButtonX1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX1.Click

        Try
            ' All three fields must be non-empty. Numbers are checked later, per line, inside
            ' send_message.
            If (txtMobile.Text.Length > 0 And txtOrig.Text.Length > 0 And txtSMS.Text.Length > 0) Then
                Dim th As Thread = New Thread(New ThreadStart(AddressOf Me.send_message))
                ' A background thread does not keep the process alive, so closing the application
                ' abandons any sends still in progress. Each click starts a further independent
                ' thread.
                th.IsBackground = True
                th.Start()
            Else
                DevComponents.DotNetBar.MessageBoxEx.Show("Please enter mobile number, message, originator.", "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Information)


            End If

        Catch ex As Exception
            ' This catches only failures in starting the thread; errors during sending are handled
            ' inside send_message.
            DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

End Class
