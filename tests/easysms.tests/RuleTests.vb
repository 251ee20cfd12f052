' The rules the jobs rest on: which numbers are sent to, the other gateway on an error answer,
' reading the inbox records, the report status, loading the settings, the Cryptography licence.
Imports System.IO
Imports EasySMS
Imports Xunit
Imports MessageBoxEx = DevComponents.DotNetBar.MessageBoxEx

Public Class RuleTests
    Inherits AddInTestBase

    Public Sub New(ByVal fx As AddInFixture)
        MyBase.New(fx)
    End Sub

    ''' <summary>
    ''' Matches outbox lines that end in a tab plus text. The other tab-separated fields hold the
    ''' gateway, the account, the originator and the number.
    ''' </summary>
    Private Shared Function Outbox(ByVal text As String) As String()
        Return File.ReadAllLines(Path.Combine(GatewayData, "outbox.txt")).Where(Function(l) l.EndsWith(vbTab & text)).ToArray()
    End Function

    ''' <summary>
    ''' Counts log entries of one kind, since each entry's header line ends in ' : Client', ' :
    ''' Server' or ' : Error'.
    ''' </summary>
    Private Shared Function Rows(ByVal c As FrmClient, ByVal type As String) As Integer
        Return c.ListBox1.Items.Cast(Of Object).Count(Function(i) i.ToString.EndsWith(" : " & type))
    End Function

    <Fact>
    Public Sub Send_TakesEachValidNumberOnce()
        Dim text As String = "once " & Guid.NewGuid().ToString("N")
        Click(Of FrmClient)("New SMS",
            Sub(c)
                ' Four lines with mixed CRLF and LF breaks: a 'name : number' entry, the same
                ' number bare, a number that is too short and one with a letter. Expected: one
                ' send and two error entries.
                c.txtMobile.Text = "Sara : 03335550105" & vbCrLf & "03335550105" & vbLf & "12345" & vbCrLf & "0333555010x"
                c.txtSMS.Text = text
                c.ButtonX1.PerformClick()
                WaitFor(Function() Rows(c, "Error") = 2, "the two invalid numbers")
                Assert.Equal(1, Rows(c, "Client"))
                Assert.Contains("invalid mobile number: 12345 unable to send.", Lines(c.ListBox1))
            End Sub)
        ' With no config.xml, the starlink default set by the base constructor carries the only
        ' message.
        Assert.Single(Outbox(text))
        Assert.Contains(vbTab & "starlink" & vbTab & "system@starlink" & vbTab & "EasySMS" & vbTab & "03335550105" & vbTab, Outbox(text)(0))
    End Sub

    <Fact>
    Public Sub Send_TriesTheOtherGatewayOnAnErrorOnlyWhenRouteOnErrorIsSet()
        ' NetShell refuses the blank password; StarLink keeps the working account it starts with
        Dim netshell_blank As String = "<tblNetshell><User>system@netshell</User><IsBlankPassword>true</IsBlankPassword></tblNetshell>"
        ' Unique texts tell the routed message and the lost one apart in the outbox.
        Dim routed As String = "routed " & Guid.NewGuid().ToString("N")
        Dim lost As String = "lost " & Guid.NewGuid().ToString("N")
        Click(Of FrmClient)("New SMS",
            Sub(c)
                c.txtMobile.Text = "03335550105"
                ' This is written after the dialog opens, so the send must read the error route
                ' and the default gateway at send time.
                WriteConfig(netshell_blank & "<tblDefault><on_error_route_second_gateway>true</on_error_route_second_gateway><default_gateway>netshell</default_gateway></tblDefault>")
                c.txtSMS.Text = routed
                ' Netshell refuses the blank password, so with routing on the message goes out
                ' through starlink and is still counted.
                c.ButtonX1.PerformClick()
                WaitFor(Function() Rows(c, "Server") = 1, "the answer")
                Assert.Contains("message sent to mobile # 03335550105", Lines(c.ListBox1))
                WaitFor(Function() c.labelStatus.Text.EndsWith("Message # 1"), "the count")

                WriteConfig(netshell_blank & "<tblDefault><on_error_route_second_gateway>false</on_error_route_second_gateway><default_gateway>netshell</default_gateway></tblDefault>")
                c.txtSMS.Text = lost
                c.ButtonX1.PerformClick()
                ' With routing off, the refusal is logged, closed by the dotted separator, and
                ' nothing is sent.
                WaitFor(Function() Rows(c, "Error") = 1, "the error")
                Assert.EndsWith("invalid user or password." & vbLf & "....................................................................................", Lines(c.ListBox1))
                ' Gives any late status update time to land before checking that the count stayed
                ' at one.
                Threading.Thread.Sleep(300)
                Application.DoEvents()
                Assert.EndsWith("Message # 1", c.labelStatus.Text)
            End Sub)
        Assert.Contains(vbTab & "starlink" & vbTab, Outbox(routed).Single())
        Assert.Empty(Outbox(lost))
    End Sub

    <Fact>
    Public Sub Inbox_ListsEachNumberTextRecordAndLogsWhatElseComes()
        ' This originator contains '~', the inbox record separator, so its record gets three
        ' fields and is expected not to be listed. The other two senders give plain number~text
        ' records.
        SendToNetshellAccount("0333~555", "three fields")
        SendToNetshellAccount("03215550104", "first")
        SendToNetshellAccount("03335550105", "second")
        Click(Of FormInbox)("Receive SMS",
            Sub(f)
                WaitFor(Function() f.ListView1.Items.Count = 2, "the inbox poll")
                Assert.Equal(New String() {"03215550104 first", "03335550105 second"}, f.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.Tag.ToString).ToArray())
                ' An empty poll is logged. Then a blank netshell password in config.xml gets the
                ' next poll refused, and the items already listed are kept.
                WaitFor(Function() Lines(f.ListBox1).Contains("no message is pending for reading."), "the next poll")
                WriteConfig("<tblNetshell><User>system@netshell</User><IsBlankPassword>true</IsBlankPassword></tblNetshell>")
                WaitFor(Function() Lines(f.ListBox1).Contains("invalid user or password."), "a refused poll")
                f.TimerRead.Enabled = False
                Assert.Equal(2, f.ListView1.Items.Count)
            End Sub)
    End Sub

    <Fact>
    Public Sub ReportStatus_FailsOnlyTheAccountsTimeOutAndBadMessageTexts()
        ' A status is false only for a time-out or bad-message text naming that gateway's own
        ' configured user. The same texts naming another account count as success.
        Using f As New FormReport
            Assert.False(f.netshell_status("message recive from system@netshell, unable to send message due to time out."))
            Assert.False(f.netshell_status("bad message recive from system@netshell, unable to send message."))
            Assert.True(f.netshell_status("message recive from system@netshell, delivered to mobile # 03335550105."))
            Assert.True(f.netshell_status("bad message recive from default@netshell, unable to send message."))
            Assert.False(f.starlink_status("message recive from system@starlink, unable to send message due to time out."))
            Assert.False(f.starlink_status("bad message recive from system@starlink, unable to send message."))
            Assert.True(f.starlink_status("message recive from system@netshell, unable to send message due to time out."))
        End Using
    End Sub

    <Fact>
    Public Sub ShortGatewayReplies_AreLoggedAndShownAsTheyCome()
        Using c As New FrmClient
            ' A reply starting with 'Error: ' is logged as an Error entry holding the rest of the
            ' text, while 'OK' is logged as a Server entry.
            c.add_log("Server", "OK")
            c.add_log("Server", "Error: busy")
            Assert.Contains(" : Server" & vbLf & "OK" & vbLf, Lines(c.ListBox1))
            Assert.Contains(" : Error" & vbLf & "busy" & vbLf, Lines(c.ListBox1))
        End Using
        Dim r As RibbonXaddIn = CType(Ribbon, RibbonXaddIn)
        ' print_log appends 'gateway : reply' plus CRLF to the private field bstr, which is read
        ' here by reflection.
        r.print_log("NetShell", "250")
        Assert.Equal("NetShell : 250" & vbCrLf, GetType(RibbonXaddIn).GetField("bstr", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(r))
    End Sub

    <Fact>
    Public Sub Settings_LoadBlankPasswordsAndTheDefaultGateway()
        ' With no config.xml, the settings the base constructor set stay as they are.
        ModuleOutlook.load_user_setting()
        Assert.Equal(NETSHELL_PASSWORD, ModuleOutlook.netshell_password)
        Assert.True(ModuleOutlook.IsStarlinkDefaultGateway)

        ' IsBlankPassword takes precedence over the stored Password, the netshell values stay
        ' untouched, and an empty default_gateway selects netshell.
        WriteConfig("<tblStarlink><User>guest@starlink</User><Password>x</Password><IsBlankPassword>true</IsBlankPassword></tblStarlink><tblDefault><on_error_route_second_gateway>true</on_error_route_second_gateway><default_gateway></default_gateway></tblDefault>")
        ModuleOutlook.load_user_setting()
        Assert.Equal("guest@starlink", ModuleOutlook.starlink_user)
        Assert.Equal("", ModuleOutlook.starlink_password)
        Assert.Equal(NETSHELL_PASSWORD, ModuleOutlook.netshell_password)
        Assert.True(ModuleOutlook.IsNetShellDefaultGateway)
        Assert.False(ModuleOutlook.IsStarlinkDefaultGateway)
        Assert.True(ModuleOutlook.OnErrorRoute)

        WriteConfig("<tblDefault><on_error_route_second_gateway>false</on_error_route_second_gateway><default_gateway>starlink</default_gateway></tblDefault>")
        ModuleOutlook.load_user_setting()
        Assert.True(ModuleOutlook.IsStarlinkDefaultGateway)
        Assert.False(ModuleOutlook.OnErrorRoute)
        Assert.Null(MessageBoxEx.LastText)
    End Sub

    <Fact>
    Public Sub Passwords_AreRefusedByTheUnlicensedCryptography()
        ' A non-blank password needs the Cryptography licence, so the save is refused, the dialog
        ' stays open and no config.xml is written.
        Click(Of FormSetting)("Account Setting",
            Sub(f)
                f.CheckBoxSavePassword.Checked = True
                f.CheckBoxBlankPassword.Checked = False
                f.TextBoxNetshellPassword.Text = "secret"
                f.ButtonXOk.PerformClick()
                Assert.Contains("not licensed", MessageBoxEx.LastText)
                Assert.True(f.Visible)
            End Sub)
        Assert.False(File.Exists(ConfigFile))

        WriteConfig("<tblNetshell><User>system@netshell</User><IsBlankPassword>true</IsBlankPassword></tblNetshell>")
        MessageBoxEx.LastText = Nothing
        ' Changing to a non-blank password is refused in the same way.
        Click(Of Form_Change_Password)("Change Password",
            Sub(f)
                f.RadioButtonNetShell.Checked = True
                f.TextBoxNewPassword.Text = "secret"
                f.TextBoxConfirmPassword.Text = "secret"
                f.ButtonXOk.PerformClick()
                Assert.Contains("not licensed", MessageBoxEx.LastText)
                Assert.True(f.Visible)
            End Sub)

        ' A stored non-blank password cannot be loaded either: loading shows the message and keeps
        ' the password set at startup.
        WriteConfig("<tblNetshell><User>system@netshell</User><Password>c2VjcmV0</Password><IsBlankPassword>false</IsBlankPassword></tblNetshell>")
        MessageBoxEx.LastText = Nothing
        ModuleOutlook.load_user_setting()
        Assert.Contains("not licensed", MessageBoxEx.LastText)
        Assert.Equal(NETSHELL_PASSWORD, ModuleOutlook.netshell_password)
    End Sub
End Class
