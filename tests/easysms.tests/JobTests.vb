' One test per job of the ribbon, each as the user runs it from the host's ribbon.
Imports System.IO
Imports System.Runtime.Remoting
Imports EasySMS
Imports Xunit
Imports MessageBoxEx = DevComponents.DotNetBar.MessageBoxEx

Public Class JobTests
    Inherits AddInTestBase

    Public Sub New(ByVal fx As AddInFixture)
        MyBase.New(fx)
    End Sub

    <Fact>
    Public Sub Start_RunsInitializeAndShowsDashboardAndHelp()
        Assert.Same(Fx.AddIn.Application, ModuleOutlook.g_olApp)
        Assert.Equal(DevComponents.DotNetBar.Rendering.eOffice2010ColorScheme.Silver, globalSetting.m_BaseColorScheme)
        Assert.True(Directory.Exists(ModuleOutlook.EasySMSApplicationDataFolder))
        Dim client = RemotingConfiguration.GetRegisteredWellKnownClientTypes().Single(Function(t) t.ObjectType Is GetType(service.netshell.ServiceNeXT))
        Assert.EndsWith("/netshell.rem", client.ObjectUrl)
        Assert.Equal("Microsoft.Outlook.Explorer", Ribbon.RibbonType)
        Assert.Equal(New String() {"Dashboard", "Help"}, Ribbon.Tabs(0).Groups.Select(Function(g) g.Label).ToArray())
    End Sub

    <Fact>
    Public Sub NewSms_InsertsContactsAndSendsPduTextThroughNetShell()
        ' Netshell becomes the default gateway with no error route, so both messages go through
        ' Netshell(), and the one to the account's own number lands in its inbox for the check
        ' after the dialog closes.
        WriteConfig("<tblDefault><on_error_route_second_gateway>false</on_error_route_second_gateway><default_gateway>netshell</default_gateway></tblDefault>")
        Click(Of FrmClient)("New SMS",
            Sub(c)
                ' With every field empty the send is refused, and the silenced message box records
                ' its text instead of blocking the modal loop.
                c.ButtonX1.PerformClick()
                Assert.Equal("Please enter mobile number, message, originator.", MessageBoxEx.LastText)
                ' 350 characters split as 2 × 160 + 30, which the size label must show. WaitFor
                ' keeps messages flowing because the label may change only after the text change
                ' is handled.
                c.txtSMS.Text = New String("a"c, 350)
                WaitFor(Function() c.Label4.Text = "2 X 160 + [30]", "the size label")

                ' The picker is expected to list only contacts with a mobile number, reduced to
                ' digits: '0300 111 0001' becomes 03001110001 and '0333 555-0105' becomes
                ' 03335550105. The third contact, with no number, and the IPM.DistList row are
                ' left out.
                Drive(Of FormUser)(Sub() c.ButtonXInsertNumbers.PerformClick(),
                    Sub(u)
                        Assert.Equal(New String() {"Nadia K. Shah;03001110001", "Sara Malik;03335550105"}, u.CheckedListBox1.Items.Cast(Of String).ToArray())
                        u.CheckedListBox1.SetItemChecked(0, True)
                    End Sub)
                ' The groups come from the contacts' comma-separated Categories, and checking a
                ' group adds every numbered contact in it.
                Drive(Of FormGroup)(Sub() c.ButtonXInsertGroups.PerformClick(),
                    Sub(g)
                        Assert.Equal(New String() {"NetShell", "Work", "Family"}, g.CheckedListBox1.Items.Cast(Of String).ToArray())
                        g.CheckedListBox1.SetItemChecked(1, True)
                        g.CheckedListBox1.SetItemChecked(2, True)
                    End Sub)
                ' The first contact was picked directly and is also in a checked group, yet it
                ' appears once. Entries take the form 'name : number' and are joined by CRLF.
                Assert.Equal("Nadia K. Shah : 03001110001" & vbCrLf & "Sara Malik : 0333555" & "0105", c.txtMobile.Text)

                c.txtSMS.Text = "Flash news"
                c.CheckBoxXFlashSMS.Checked = True
                ' Two numbers give two messages, so the status counts up to Message # 2.
                c.ButtonX1.PerformClick()
                WaitFor(Function() c.labelStatus.Text.EndsWith("Message # 2"), "two messages sent")
            End Sub)
        ' the one to the NetShell account's own number is in its inbox: PDU text of a flash SMS
        ' (TP-DCS 10, class 0) from the originator
        Dim record() As String = Netshell.read("system@netshell", NETSHELL_PASSWORD).Split("~"c)
        Assert.Equal("EasySMS", record(1))
        Assert.Equal("Flash news", pduDecoder.decoder.getString(record(0)))
        Assert.Equal("10", record(0).Substring(12, 2))
    End Sub

    <Fact>
    Public Sub ReceiveSms_ListsDecodedMessagesAndSavesRepliesToThem()
        SendToNetshellAccount("03335550105", "Hi from Hina")
        ' The note count is taken before the dialog opens, so the later check counts only the note
        ' saved here, whatever earlier tests left behind.
        Dim notes As Integer = If(Directory.Exists(Fx.NotesFolder), Directory.GetFiles(Fx.NotesFolder).Length, 0)
        Click(Of FormInbox)("Receive SMS",
            Sub(f)
                ' The dialog polls the inbox on its timer, and the base constructor drained the
                ' inbox, so only the message sent above is expected.
                WaitFor(Function() f.ListView1.Items.Count = 1, "the inbox poll")
                Dim item As ListViewItem = f.ListView1.Items(0)
                Assert.Equal("03335550105", item.Text)
                Assert.Equal("NetShell", item.SubItems(1).Text)
                Assert.Equal("Hi from Hina", item.Tag)
                Assert.Contains("New message receive from 03335550105", Lines(f.ListBox1))

                ' Save As Note and Reply are awaited with WaitFor because they may become enabled
                ' only after the check is handled.
                f.ButtonXSelectAll.PerformClick()
                Assert.True(item.Checked)
                WaitFor(Function() f.ButtonXSaveAsNote.Enabled, "Save As Note")
                f.ButtonXSaveAsNote.PerformClick()
                f.ButtonXClear.PerformClick()
                Assert.False(item.Checked)

                item.Checked = True
                WaitFor(Function() f.ButtonXReply.Enabled, "Reply")
                ' Reply opens a new-SMS dialog already addressed to the checked sender.
                Drive(Of FrmClient)(Sub() f.ButtonXReply.PerformClick(), Sub(c) Assert.Equal("03335550105", c.txtMobile.Text))
                ' Stopping the poll keeps the timer from reading the inbox again while Drive waits
                ' for the log to settle and closes the dialog.
                f.TimerRead.Enabled = False
            End Sub)
        ' The newest note by write time is the one Save As Note just created.
        Dim note As String = File.ReadAllText(Directory.GetFiles(Fx.NotesFolder).OrderBy(Function(n) File.GetLastWriteTime(n)).Last())
        Assert.Equal(notes + 1, Directory.GetFiles(Fx.NotesFolder).Length)
        Assert.Contains("Categories: SMS", note)
        Assert.Contains("03335550105 : Hi from Hina", note)
    End Sub

    <Fact>
    Public Sub GetReports_ListsBothGatewaysReportsWithTheirStatus()
        Dim pdu As New pduEncoder.TextMessage("report me", False, pduEncoder.ENUM_MESSAGE_VALADITY_PERIOD.ONEWEEK, pduEncoder.ENUM_MESSAGE_ENCODING.DEFAULT_7_BIT, pduEncoder.ENUM_MESSAGE_CLASS.UNKNOWNOREAL, pduEncoder.ENUM_MESSAGE_PROTOCOL_IDENTIFIER.UNKOWNOREAL)
        ' Three reports are set up: a valid PDU and a text that is not a PDU through Netshell(),
        ' and plain text through Starlink(). Each asks for a report, and only the non-PDU one is
        ' expected to fail.
        Netshell.send("EasySMS", "03335550105", pdu.ToString, "system@netshell", NETSHELL_PASSWORD, "True")
        Netshell.send("EasySMS", "03335550105", "not a pdu", "system@netshell", NETSHELL_PASSWORD, "True")
        Starlink.Send("EasySMS", "03335550105", "report me", "system@starlink", STARLINK_PASSWORD, "True", "False", False)
        Dim notes As Integer = If(Directory.Exists(Fx.NotesFolder), Directory.GetFiles(Fx.NotesFolder).Length, 0)
        Click(Of FormReport)("Get Reports",
            Sub(f)
                WaitFor(Function() f.ListView1.Items.Count = 3, "three reports")
                ' Rows are sorted as 'gateway status' strings because reports from the two
                ' gateways can arrive in either order. Three reports also mean three new notes
                ' below.
                Dim rows = f.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text & " " & i.SubItems(2).Text).OrderBy(Function(r) r).ToArray()
                Assert.Equal(New String() {"NetShell Fail", "NetShell Success", "StarLink Success"}, rows)
                Assert.Contains("Receive new delivery report from StarLink.", Lines(f.ListBox1))
                f.ButtonXSelectAll.PerformClick()
                WaitFor(Function() f.ButtonXSaveAsNote.Enabled, "Save As Note")
                f.ButtonXSaveAsNote.PerformClick()
            End Sub)
        Assert.Equal(notes + 3, Directory.GetFiles(Fx.NotesFolder).Length)
    End Sub

    <Fact>
    Public Sub AccountSetting_SavesBlankPasswordsAndLoadsThemBack()
        Click(Of FormSetting)("Account Setting",
            Sub(f)
                ' The second radio button makes netshell the default, as the final check on
                ' IsNetShellDefaultGateway shows.
                f.CheckBoxSavePassword.Checked = True
                f.CheckBoxBlankPassword.Checked = True
                f.RadioButton2.Checked = True
                f.CheckBoxDefaultRoute.Checked = False
                f.ButtonXOk.PerformClick()
                Assert.False(f.Visible)
            End Sub)
        Click(Of FormSetting)("Account Setting",
            Sub(f)
                f.load_user_setting()
                Assert.Equal("system@netshell", f.TextBoxNetShellUser.Text)
                Assert.True(f.CheckBoxBlankPassword.Checked)
                Assert.True(f.RadioButton2.Checked)
                Assert.False(f.CheckBoxDefaultRoute.Checked)
            End Sub)
        ' The module reads the same file: blank passwords load as empty strings and replace the
        ' passwords the base constructor set.
        ModuleOutlook.load_user_setting()
        Assert.Equal("", ModuleOutlook.netshell_password)
        Assert.Equal("", ModuleOutlook.starlink_password)
        Assert.True(ModuleOutlook.IsNetShellDefaultGateway)
    End Sub

    <Fact>
    Public Sub AccountBalance_ShowsTheGatewaysAccountInformation()
        ' No dialog opens here, so only the silenced message box text is checked, and the pattern
        ' accepts either gateway's account line.
        Button("Account Balance").PerformClick()
        Assert.Matches("(StarLink |NetShell) : account system@(starlink|netshell), mobile # \d+, balance \d+ credit\.", MessageBoxEx.LastText)
    End Sub

    <Fact>
    Public Sub ChangePassword_ChecksTheCurrentOneAndSavesTheNewOne()
        ' A stored blank password makes the empty string the current password, so 'wrong' is
        ' refused.
        WriteConfig("<tblNetshell><User>system@netshell</User><IsBlankPassword>true</IsBlankPassword></tblNetshell>")
        Click(Of Form_Change_Password)("Change Password",
            Sub(f)
                f.RadioButtonNetShell.Checked = True
                f.TextBoxCurrentPassword.Text = "wrong"
                f.ButtonXOk.PerformClick()
                Assert.Equal("The current password is not correct.", MessageBoxEx.LastText)
                f.TextBoxCurrentPassword.Text = ""
                f.TextBoxNewPassword.Text = "a"
                f.ButtonXOk.PerformClick()
                Assert.Equal("The new password and its confirmation do not match.", MessageBoxEx.LastText)
                ' An empty new password and an empty confirmation match, so the change is saved
                ' and the dialog closes itself, leaving Drive nothing to close.
                f.TextBoxNewPassword.Text = ""
                f.ButtonXOk.PerformClick()
                Assert.False(f.Visible)
            End Sub)
        ' written anew by the dialog (WriteConfig wrote one line, WriteXml indents)
        Assert.Contains(vbLf & "    <IsBlankPassword>true</IsBlankPassword>", File.ReadAllText(ConfigFile).Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub ReadmeAndUsersGuide_OpenTheInstallFolderFilesIgnoringErrors()
        ' Both files come from the folder that run.sh install fills. Opening them must show no
        ' message box, so any error on opening is swallowed.
        Assert.True(File.Exists("\Welranix Software\EasySMS Outlook\readme.txt"))
        Assert.True(File.Exists("\Welranix Software\EasySMS Outlook\User's Guide.pdf"))
        Button("Readme").PerformClick()
        Button("User's Guide").PerformClick()
        Assert.Null(MessageBoxEx.LastText)
    End Sub

    <Fact>
    Public Sub About_ShowsProductVersionAndLoadedAssemblies()
        Click(Of FormAbout)("About EasySMS",
            Sub(f)
                ' The title is 'About ' plus the product-name label, the version has four numeric
                ' parts, and the module list holds one line per loaded assembly.
                Assert.Equal("About " & f.LabelX1.Text, f.Text)
                Assert.Matches("^\d+\.\d+\.\d+\.\d+$", f.LabelX2.Text)
                Assert.Contains(vbNewLine & "EasySMS, 1.0.0.0", f.LabelXModule.Text)
            End Sub)
    End Sub
End Class
