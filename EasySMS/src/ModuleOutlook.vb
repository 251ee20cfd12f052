' Holds state shared across the program: the single Outlook session g_olApp, the per-user data
' folder, gateway credentials and routing flags. initialize must run first: it applies the Office
' theme, creates the data folder and applies a remoting configuration file. load_user_setting then
' reads config.xml from that folder, decrypting stored passwords and choosing the default gateway.
' GetFolderPath and OpenMAPIFolder turn a MAPI folder into a backslash path and back, and
' Set_Theme maps the registry's Office theme to a colour scheme in globalSetting for forms to
' apply.
Imports System.IO
Imports Microsoft.Office.Interop.Outlook
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Security.Permissions
Imports service.netshell
Imports service.starlink
Imports System.Runtime.InteropServices
Imports office = Microsoft.Office.Core
Imports System.Runtime.Remoting
Imports System.Security.Principal
Imports System.Threading
Imports System.Reflection
Imports System.ComponentModel
Imports Microsoft.Win32
Imports Cryptography
Imports DevComponents.DotNetBar

''' <summary>
''' manage outlook session
''' </summary>
''' <remarks>Microsoft.Office.Interop.Outlook</remarks>

Module ModuleOutlook

    ''' <summary>
    ''' One shared decryption service; load_user_setting sets its LicenseKey before each Decrypt
    ''' call.
    ''' </summary>
    Dim _CryptographyService As CryptographyService = New CryptographyService("YOUR_ENCRYPTION_KEY")

    ' Minimize the number of instances of Outlook launched by the code to 1.
    Public g_olApp As Outlook.Application
    Public m_ProgID As String
    ''' <summary>
    ''' Set by initialize; load_user_setting looks for config.xml here, so it must run after
    ''' initialize.
    ''' </summary>
    Public EasySMSApplicationDataFolder As String
    ''' <summary>
    ''' Reader lock that load_user_setting holds while reading config.xml and updating the settings
    ''' globals.
    ''' </summary>
    Dim lk As New ReaderWriterLock

    ' setting
    Public netshell_user As String = "system@netshell"
    Public netshell_password As String = "YOUR_NETSHELL_PASSWORD"
    Public starlink_user As String = "system@starlink"
    Public starlink_password As String = "YOUR_STARLINK_PASSWORD"
    ''' <summary>
    ''' These defaults stay in effect until config.xml supplies rows; load_user_setting always sets
    ''' one gateway flag True and the other False, and OnErrorRoute comes from the second-gateway
    ''' routing column.
    ''' </summary>
    Public IsStarlinkDefaultGateway As Boolean = True
    Public IsNetShellDefaultGateway As Boolean = False
    Public OnErrorRoute As Boolean = False

    ''' <summary>
    ''' Gets the full, qualified path of the folder
    ''' </summary>
    ''' <param name="objFolder">MapiFolder</param>
    ''' <returns>path string</returns>

    Public Function GetFolderPath(ByVal objFolder As Outlook.MAPIFolder) As String
        ' Errors are trapped so the upward walk can end at the first failure instead of throwing.
        On Error Resume Next

        Dim strFolderPath As String
        Dim objStart As MAPIFolder
        Dim objTmp As MAPIFolder

        ' ### Start at the bottom
        strFolderPath = "\" & objFolder.Name
        ' If objFolder is Nothing, the line above errors, the loop never runs and Nothing is
        ' returned.
        objStart = objFolder

        While (Err.Number = 0)

            ' Parent is followed until reading it or storing it as a MAPIFolder raises an error,
            ' as happens past the top folder. Each step prepends "\" and the parent's name, so
            ' Inbox under a store named Mailbox yields "\Mailbox\Inbox".
            objTmp = objStart.Parent
            If Err.Number <> 0 Then Exit While

            strFolderPath = "\" & objTmp.Name & strFolderPath
            objStart = objTmp
        End While

        Return strFolderPath

    End Function

    ''' <summary>
    ''' Opens a folder when given a fully qualified path
    ''' </summary>
    ''' <param name="strPath">string mapi folder path</param>
    ''' <returns>MAPIFolder</returns>

    Public Function OpenMAPIFolder(ByVal strPath As String) As Outlook.MAPIFolder

On Error Resume Next

        Dim objRoot As MAPIFolder
        Dim intPos As Integer
        Dim strPart As String

        ' A leading "\" makes the path absolute: it is stripped and the first segment is looked up
        ' among the profile's top-level folders; otherwise lookup starts at the active explorer's
        ' current folder.
        If Left$(strPath, Len("\")) = "\" Then
            strPath = Mid$(strPath, Len("\") + 1)
        Else
            objRoot = g_olApp.ActiveExplorer.CurrentFolder
        End If

        ' ### Iterate over the top-level folders
        While strPath <> ""

            ' Each pass takes the text up to the next "\" as one folder name, so
            ' "\Mailbox\Inbox\Sub" opens Mailbox, then Inbox, then Sub; a nonzero InStr counts as
            ' True.
            intPos = InStr(strPath, "\")
            If intPos Then
                strPart = Left$(strPath, intPos - 1)
                strPath = Mid$(strPath, intPos + Len("\"))
            Else
                strPart = strPath
                strPath = ""
            End If

            If objRoot Is Nothing Then
                ' ### Look for folder in the profile
                Dim objNs As [NameSpace]
                objNs = g_olApp.GetNamespace("MAPI")
                objRoot = objNs.Folders(strPart)
' Only this profile-level branch turns error trapping off, so on an absolute path a later missing
' folder raises to the caller, while on a relative path errors stay suppressed.
On Error GoTo 0
            Else
                objRoot = objRoot.Folders(strPart)
            End If

        End While

        ' An empty relative path returns the current folder; "\" alone returns Nothing because no
        ' lookup runs.
        Return objRoot

    End Function

    ''' <summary>
    ''' Call from startup
    ''' </summary>
    ''' <returns>True if success</returns>

    Public Function initialize() As Boolean

        Set_Theme()
        Dim localfolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

        If System.IO.Directory.Exists(localfolder & "\Welranix Software") = False Then System.IO.Directory.CreateDirectory(localfolder & "\Welranix Software")
        If System.IO.Directory.Exists(localfolder & "\Welranix Software\EasySMS") = False Then System.IO.Directory.CreateDirectory(localfolder & "\Welranix Software\EasySMS")

        ' The per-user folder path is stored for load_user_setting.
        EasySMSApplicationDataFolder = localfolder & "\Welranix Software\EasySMS"

        ' The result is that of loadConfigFile, which returns True unless it throws.
        Return loadConfigFile()

    End Function

    ''' <summary>
    ''' load program config file. 
    ''' </summary>

    Private Function loadConfigFile() As Boolean

        Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) & "\Welranix Software\EasySMS Outlook"
        ' GetFiles throws if the shared folder under Common Program Files is missing, and the
        ' exception propagates out of initialize.
        Dim filepaths() As String = IO.Directory.GetFiles(folder)
        Dim index As Integer
        Dim countConfigfile As Integer = 0

        For index = 0 To filepaths.Length - 1

            ' The extension test is case-sensitive, and Exit For means only the first match in the
            ' order GetFiles returns is applied; ensureSecurity is passed as False.
            If IO.Path.GetExtension(filepaths(index)).Equals(".config") Then

                countConfigfile = countConfigfile + 1
                RemotingConfiguration.Configure(folder & "\" & IO.Path.GetFileName(filepaths(index)), False)
                Exit For

            End If

        Next
        Return True
    End Function

    ''' <summary>
    ''' load user setting
    ''' </summary>
    ''' <returns>True or False</returns>

    Public Function load_user_setting() As Boolean

On Error GoTo ErrorHandler

        Set_Theme()

        Dim Settings As DatasetSetting
        Settings = New DatasetSetting
        Dim row As DatasetSetting.tblNetshellRow
        Dim row2 As DatasetSetting.tblStarlinkRow
        Dim row3 As DatasetSetting.tblDefaultRow

pending:
        If lk.IsReaderLockHeld() = False Then
            ' IsReaderLockHeld reports only on the calling thread; AcquireReaderLock with Infinite
            ' waits for as long as a writer holds the lock.
            lk.AcquireReaderLock(Timeout.Infinite)
            Settings.Clear()
            ' If config.xml is absent, the globals keep their current values and the function
            ' still returns True.
            If File.Exists(EasySMSApplicationDataFolder & "\config.xml") = True Then
                Settings.ReadXml(EasySMSApplicationDataFolder & "\config.xml")
                If Settings.tblNetshell.Rows.Count > 0 Then
                    ' Only the first row of each table is used.
                    row = Settings.tblNetshell.Rows.Item(0)
                    If Not IsNothing(row) Then
                        netshell_user = row.User

                        ' The stored password is decrypted only when IsBlankPassword equals
                        ' "false"; in every other case the password is set to empty.
                        If row.IsBlankPassword.Equals("false") Then

                            _CryptographyService.LicenseKey = "YOUR_LICENSE_KEY"
                            netshell_password = _CryptographyService.Decrypt(row.Password)
                        Else
                            netshell_password = ""
                        End If

                    End If
                End If

                If Settings.tblStarlink.Rows.Count > 0 Then
                    row2 = Settings.tblStarlink.Rows.Item(0)
                    If Not IsNothing(row2) Then
                        starlink_user = row2.User
                        If row2.IsBlankPassword.Equals("false") Then
                            _CryptographyService.LicenseKey = "YOUR_LICENSE_KEY"
                            starlink_password = _CryptographyService.Decrypt(row2.Password)
                        Else
                            starlink_password = ""
                        End If

                    End If
                End If

                If Settings.tblDefault.Rows.Count > 0 Then

                    row3 = Settings.tblDefault.Rows.Item(0)
                    If Not IsNothing(row3) Then
                        OnErrorRoute = row3.on_error_route_second_gateway
                        ' Only the exact value "starlink" selects that gateway; any other value
                        ' selects netshell.
                        If row3.default_gateway.Equals("starlink") Then

                            IsStarlinkDefaultGateway = True
                            IsNetShellDefaultGateway = False

                        Else

                            IsStarlinkDefaultGateway = False
                            IsNetShellDefaultGateway = True

                        End If
                    End If
                End If
            End If
            lk.ReleaseReaderLock()
            ' Assigning to the function name sets the return value; on the error path it stays
            ' False.
            load_user_setting = True
        Else
            Thread.SpinWait(10)
            GoTo pending
        End If

L0:
        ' Both the normal path and the error handler reach this point; the release runs only if
        ' the lock is still held, as after a failure inside the locked section.
        If lk.IsReaderLockHeld() Then
            lk.ReleaseReaderLock()
        End If
        Exit Function

ErrorHandler:
        ' Any error, such as a failed XML read or decryption, shows a message and resumes at L0,
        ' so the function returns False.
        MessageBoxEx.Show(Err.Description, ("EasySMS Outlook"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Resume L0
    End Function

    ''' <summary>
    ''' set theme
    ''' </summary>
    Friend Sub Set_Theme()

        ' Check Register for given key (Check that Office 2010 is installed)
        Dim Key As RegistryKey = Nothing
        Dim KeyName As String = "Theme"
        Dim KeyValue As String = String.Empty
        Try

            ' The Theme value is read from the current user's Office 14.0 Common key, which is
            ' opened read-only.
            Key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\14.0\Common", False)
            ' When the key is missing, Silver is set here, and the GetValue call that follows on
            ' Nothing raises an exception that the empty Catch absorbs, so Silver remains.
            If (Key Is Nothing) Then

                ' Office 2010 is not installed

                globalSetting.m_BaseColorScheme = Rendering.eOffice2010ColorScheme.Silver
            End If

            ' Office 2010 is installed, get selected Theme
            KeyValue = Key.GetValue(KeyName)

            ' Value 2 maps to Silver, 3 to Black and anything else to Blue; the string read from
            ' the registry is converted to a number for these comparisons.
            If KeyValue = 2 Then
                globalSetting.m_BaseColorScheme = Rendering.eOffice2010ColorScheme.Silver
            ElseIf KeyValue = 3 Then
                globalSetting.m_BaseColorScheme = Rendering.eOffice2010ColorScheme.Black
            Else
                globalSetting.m_BaseColorScheme = Rendering.eOffice2010ColorScheme.Blue
            End If

        Catch ex As System.Exception
        Finally
            ' Release Resources
            If (Key IsNot Nothing) Then
                ' Finally closes the key on every path, including after an exception.
                Key.Close()
            End If
        End Try
    End Sub

End Module
