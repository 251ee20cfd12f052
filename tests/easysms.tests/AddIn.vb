' The add-in started as the host starts it (ThisAddIn on an Outlook stand-in with test contacts,
' settings and notes in a folder of its own), and the user's moves: clicking a ribbon button,
' working in the dialog it opens, waiting for the worker threads' log lines.
' Needs the gateway stand-in (127.0.0.1:8084, GATEWAY_DATA its data folder), EasySMS's install
' folder (run.sh install) and a display.
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Ribbon
Imports EasySMS
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class AddInFixture
    Public ReadOnly AddIn As ThisAddIn
    Public ReadOnly NotesFolder As String

    Public Sub New()
        Dim home As String = Path.Combine(Path.GetTempPath(), "easysms-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(home)
        ' LocalApplicationData, where the add-in keeps config.xml
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", home)
        Dim contacts As String = Path.Combine(home, "contacts.txt")
        File.WriteAllText(contacts, "FirstName" & vbTab & "MiddleName" & vbTab & "LastName" & vbTab & "MobileTelephoneNumber" & vbTab & "Categories" & vbTab & "MessageClass" & vbLf &
                          "Friends" & vbTab & vbTab & vbTab & vbTab & "Family" & vbTab & "IPM.DistList" & vbLf &
                          "Nadia" & vbTab & "K." & vbTab & "Shah" & vbTab & "0300 111 0001" & vbTab & "NetShell, Work" & vbLf &
                          "Sara" & vbTab & vbTab & "Malik" & vbTab & "0333 555-0105" & vbTab & "Family" & vbLf &
                          "Bilal" & vbTab & vbTab & "Ahmed" & vbTab & vbTab & "Work" & vbLf)
        NotesFolder = Path.Combine(home, "Notes")
        AddIn = New ThisAddIn(New Microsoft.Office.Interop.Outlook.Application(contacts, NotesFolder))
        AddIn.ThisAddIn_Startup(AddIn, EventArgs.Empty)
        ' message boxes record their text instead of waiting for a click
        DevComponents.DotNetBar.MessageBoxEx.Silent = True
    End Sub
End Class

<CollectionDefinition("add-in")>
Public Class AddInCollection
    Implements ICollectionFixture(Of AddInFixture)
End Class

<Collection("add-in")>
Public MustInherit Class AddInTestBase
    Protected ReadOnly Fx As AddInFixture
    Protected ReadOnly Ribbon As OfficeRibbon
    Protected Shared ReadOnly GatewayData As String = If(Environment.GetEnvironmentVariable("GATEWAY_DATA"), "../../../../out/gateway")
    Protected Const NETSHELL_PASSWORD As String = "YOUR_NETSHELL_PASSWORD"
    Protected Const STARLINK_PASSWORD As String = "YOUR_STARLINK_PASSWORD"
    Protected Const NETSHELL_MOBILE As String = "03001110001" ' system@netshell's own number

    Protected Sub New(ByVal fx As AddInFixture)
        Me.Fx = fx
        ' the settings the add-in starts with, before any config.xml
        ModuleOutlook.netshell_user = "system@netshell" : ModuleOutlook.netshell_password = NETSHELL_PASSWORD
        ModuleOutlook.starlink_user = "system@starlink" : ModuleOutlook.starlink_password = STARLINK_PASSWORD
        ModuleOutlook.IsStarlinkDefaultGateway = True : ModuleOutlook.IsNetShellDefaultGateway = False
        ModuleOutlook.OnErrorRoute = False
        File.Delete(ConfigFile)
        DevComponents.DotNetBar.MessageBoxEx.LastText = Nothing
        ' what earlier runs left for the accounts
        Netshell.read("system@netshell", NETSHELL_PASSWORD)
        Netshell.account_reports("system@netshell", NETSHELL_PASSWORD)
        Starlink.AccountReports("system@starlink", STARLINK_PASSWORD)
        Ribbon = fx.AddIn.CreateRibbonObjects()(0)
    End Sub

    Protected Shared ReadOnly Property ConfigFile As String
        Get
            Return ModuleOutlook.EasySMSApplicationDataFolder & "\config.xml"
        End Get
    End Property

    ''' <summary>config.xml holding the given rows (tblNetshell, tblStarlink, tblDefault elements).</summary>
    Protected Shared Sub WriteConfig(ByVal rows As String)
        File.WriteAllText(ConfigFile, "<?xml version=""1.0"" standalone=""yes""?><DatasetSetting>" & rows & "</DatasetSetting>")
    End Sub

    Protected Shared Function Netshell() As service.netshell.ServiceNeXT
        Return New service.netshell.ServiceNeXT
    End Function

    Protected Shared Function Starlink() As service.starlink.ServiceNeXT
        Return New service.starlink.ServiceNeXT
    End Function

    Protected Function Button(ByVal label As String) As RibbonButton
        For Each tab As RibbonTab In Ribbon.Tabs
            For Each group As RibbonGroup In tab.Groups
                For Each item As RibbonControl In group.Items
                    If item.Label IsNot Nothing AndAlso item.Label.Trim = label Then Return CType(item, RibbonButton)
                Next
            Next
        Next
        Throw New ArgumentException("no ribbon button " & label)
    End Function

    ''' <summary>
    ''' Runs start (a click that opens a modal T); once T shows, work(T) runs inside its modal loop
    ''' and T is closed (if work has not closed it).
    ''' </summary>
    Protected Shared Sub Drive(Of T As Form)(ByVal start As Action, ByVal work As Action(Of T))
        Dim failure As Exception = Nothing
        Dim done As Boolean = False
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                   If dialog Is Nothing Then Return
                                   timer.Stop()
                                   Try
                                       work(dialog)
                                   Catch ex As Exception
                                       failure = ex
                                   End Try
                                   done = True
                                   ' the dialogs' worker threads log into ListBox1: let them finish first
                                   Dim log As ListBox = dialog.Controls.Find("ListBox1", True).OfType(Of ListBox)().FirstOrDefault()
                                   If log IsNot Nothing AndAlso dialog.Visible Then Settle(log)
                                   If dialog.Visible Then dialog.Close()
                               End Sub
        timer.Start()
        start()
        timer.Dispose()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
        Assert.True(done, GetType(T).Name & " did not open")
    End Sub

    Protected Sub Click(Of T As Form)(ByVal label As String, ByVal work As Action(Of T))
        Dim b As RibbonButton = Button(label)
        Drive(Of T)(Sub() b.PerformClick(), work)
    End Sub

    ''' <summary>Keeps the dialog's messages flowing until condition holds (at most 20 s).</summary>
    Protected Shared Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal what As String)
        Dim until As Date = Now.AddSeconds(20)
        Do Until condition()
            Assert.True(Now < until, "timed out waiting for " & what)
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Keeps the dialog's messages flowing until list has not grown for a second, so no worker thread still logs into the dialog when it closes.</summary>
    Protected Shared Sub Settle(ByVal list As ListBox)
        Dim count As Integer = -1, since As Date = Now
        Do Until Now - since > TimeSpan.FromSeconds(1)
            If list.Items.Count <> count Then count = list.Items.Count : since = Now
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    Protected Shared Function Lines(ByVal list As ListBox) As String
        Return String.Join(vbLf, list.Items.Cast(Of Object).Select(Function(o) o.ToString))
    End Function

    ''' <summary>A message to a NetShell account's mobile number, as another sender's phone sends it.</summary>
    Protected Shared Sub SendToNetshellAccount(ByVal originator As String, ByVal text As String)
        Dim pdu As New pduEncoder.TextMessage(text, False, pduEncoder.ENUM_MESSAGE_VALADITY_PERIOD.ONEWEEK, pduEncoder.ENUM_MESSAGE_ENCODING.DEFAULT_7_BIT, pduEncoder.ENUM_MESSAGE_CLASS.UNKNOWNOREAL, pduEncoder.ENUM_MESSAGE_PROTOCOL_IDENTIFIER.UNKOWNOREAL)
        Assert.StartsWith("message sent", Netshell().send(originator, NETSHELL_MOBILE, pdu.ToString, "default@netshell", "<DEFAULT_SERVICE_PASSWORD>", "False"))
    End Sub
End Class
