' Loads and saves user settings for two gateways, Netshell and Starlink, along with which one is
' the default and whether to route to the second gateway on error. On load, the form applies the
' colour theme, reads config.xml from the local application data folder into the typed
' DatasetSetting1, and fills the controls from the first row of each table, decrypting stored
' passwords. The OK button copies the controls back into those same rows, or into new rows when a
' table is empty, encrypts passwords, and writes the whole dataset to the same file. A shared
' ReaderWriterLock guards the read and the write, and errors in either path show a message box
' before the lock is released.
Imports System
Imports System.IO

Public Class FormSetting
    Private app_data_folder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    ''' <summary>
    ''' One instance per form, built from a fixed passphrase; it decrypts the passwords read from
    ''' config.xml and encrypts those written back, so both directions must use this same
    ''' construction.
    ''' </summary>
    Dim _CryptographyService As New Cryptography.CryptographyService("<CRYPTOGRAPHY_PASSPHRASE>")

    Private Sub FormSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Set_Theme()
        ' The enum type of the stored scheme picks the colour-table call. Any value that is
        ' neither an Office 2007 nor an Office 2010 scheme falls to the Windows 7 branch, and
        ' CType(CInt(...)) maps it into that enum by its numeric value.
        If TypeOf m_BaseColorScheme Is DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme Then
            ' A custom colour equal to Magenta makes the code apply the base scheme alone; any
            ' other colour is passed as a tint.
            If m_CoustomColour = Color.Magenta Then
                DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(CInt(m_BaseColorScheme), DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme))
            Else
                DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(CInt(m_BaseColorScheme), DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme), m_CoustomColour)
            End If
        ElseIf TypeOf m_BaseColorScheme Is DevComponents.DotNetBar.Rendering.eOffice2010ColorScheme Then
            If m_CoustomColour = Color.Magenta Then
                DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(Me, CType(CInt(m_BaseColorScheme), DevComponents.DotNetBar.Rendering.eOffice2010ColorScheme))
            Else
                DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(CType(CInt(m_BaseColorScheme), DevComponents.DotNetBar.Rendering.eOffice2010ColorScheme), m_CoustomColour)
            End If
        Else
            If m_CoustomColour = Color.Magenta Then
                DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(Me, CType(CInt(m_BaseColorScheme), DevComponents.DotNetBar.Rendering.eWindows7ColorScheme))
            Else
                DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(CType(CInt(m_BaseColorScheme), DevComponents.DotNetBar.Rendering.eWindows7ColorScheme), m_CoustomColour)
            End If
        End If
        ' Repaints after the colour table changes; user settings are filled in only after the
        ' theme is applied.
        Invalidate()
        load_user_setting()
    End Sub


    ''' <summary>
    ''' Shared by every FormSetting instance, so a load (reader) and an OK save (writer) on
    ''' different forms do not overlap on the dataset and file.
    ''' </summary>
    Private Shared lk As New Threading.ReaderWriterLock


    Public Sub load_user_setting()
        ' Any runtime error jumps to L1, which reports Err.Description and resumes at L0, where a
        ' still-held reader lock is released.
        On Error GoTo L1
        Do
            If lk.IsReaderLockHeld = False Then
                ' The loop is left after the first pass that takes the lock.
                lk.AcquireReaderLock(Threading.Timeout.Infinite)

                ' Emptied first so that a repeated load starts from blank tables and does not add
                ' to rows from an earlier read; without the file, the tables stay empty and later
                ' saves add new rows.
                DatasetSetting1.Clear()
                If System.IO.File.Exists(String.Concat(app_data_folder, "\Welranix Software\EasySMS\config.xml")) Then
                    DatasetSetting1.ReadXml(String.Concat(app_data_folder, "\Welranix Software\EasySMS\config.xml"))

                    If DatasetSetting1.tblNetshell.Rows.Count > 0 Then
                        Dim rNetShell = CType(DatasetSetting1.tblNetshell.Rows(0), DatasetSetting.tblNetshellRow)
                        If Not IsNothing(rNetShell) Then
                            TextBoxNetShellUser.Text = rNetShell.User
                            ' Only the exact string "false" counts as a stored password; "true",
                            ' "False" or any other text is treated as blank and disables the box.
                            If rNetShell.IsBlankPassword.Equals("false") Then
                                _CryptographyService.LicenseKey = "<CRYPTOGRAPHY_LICENSE_KEY>"
                                TextBoxNetshellPassword.Text = _CryptographyService.Decrypt(rNetShell.Password)
                                TextBoxNetshellPassword.Enabled = True
                                ' The Netshell and Starlink blocks both set this single checkbox,
                                ' so when both rows exist the Starlink row's flag decides its
                                ' final state.
                                CheckBoxBlankPassword.CheckState = CheckState.Unchecked
                            Else
                                TextBoxNetshellPassword.Text = ""
                                TextBoxNetshellPassword.Enabled = False
                                CheckBoxBlankPassword.CheckState = CheckState.Checked
                            End If
                        End If
                    End If

                    If DatasetSetting1.tblStarlink.Rows.Count > 0 Then
                        Dim rStarlink = CType(DatasetSetting1.tblStarlink.Rows(0), DatasetSetting.tblStarlinkRow)
                        If Not IsNothing(rStarlink) Then
                            TextBoxStarLinkUser.Text = rStarlink.User
                            If rStarlink.IsBlankPassword.Equals("false") Then
                                _CryptographyService.LicenseKey = "<CRYPTOGRAPHY_LICENSE_KEY>"
                                TextBoxStarLinkPassword.Text = _CryptographyService.Decrypt(rStarlink.Password)
                                TextBoxStarLinkPassword.Enabled = True
                                CheckBoxBlankPassword.CheckState = CheckState.Unchecked
                            Else
                                TextBoxStarLinkPassword.Text = ""
                                TextBoxStarLinkPassword.Enabled = False
                                CheckBoxBlankPassword.CheckState = CheckState.Checked
                            End If
                        End If
                    End If

                    If DatasetSetting1.tblDefault.Rows.Count > 0 Then
                        Dim rDefault = CType(DatasetSetting1.tblDefault.Rows(0), DatasetSetting.tblDefaultRow)
                        If Not IsNothing(rDefault) Then
                            CheckBoxDefaultRoute.Checked = rDefault.on_error_route_second_gateway
                            ' Only "starlink" selects RadioButton1; "netshell", an empty string or
                            ' any other value selects RadioButton2. For example, a file saved with
                            ' neither button checked stores "" and reloads as RadioButton2.
                            If rDefault.default_gateway.Equals("starlink") Then
                                RadioButton1.Checked = True
                                RadioButton2.Checked = False
                            Else
                                RadioButton1.Checked = False
                                RadioButton2.Checked = True
                            End If
                        End If
                    End If

                End If

                lk.ReleaseReaderLock()
                Exit Do
            End If
            Threading.Thread.SpinWait(10)
        Loop
L0:
        If lk.IsReaderLockHeld Then
            lk.ReleaseReaderLock()
        End If
        Return
L1:
        DevComponents.DotNetBar.MessageBoxEx.Show(Err.Description, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Resume L0

    End Sub

    Private Sub CheckBoxBlankPassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxBlankPassword.CheckedChanged
        ' One checkbox controls both password boxes: checking it clears and disables both, and
        ' unchecking it re-enables both without restoring any earlier text.
        If CheckBoxBlankPassword.CheckState <> CheckState.Unchecked Then
            TextBoxNetshellPassword.Text = ""
            TextBoxNetshellPassword.Enabled = False
            TextBoxStarLinkPassword.Text = ""
            TextBoxStarLinkPassword.Enabled = False
        Else
            TextBoxNetshellPassword.Enabled = True
            TextBoxStarLinkPassword.Enabled = True
        End If
    End Sub

    Private Sub ButtonXExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXExit.Click
        Me.Close()
    End Sub

    Private Sub ButtonXOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXOk.Click
        ' Set only by the error path, so the form stays open after a failed save and closes after
        ' a successful one.
        Dim lError As Boolean = False
        On Error GoTo L1
        Do
            If lk.IsWriterLockHeld = False Then
                lk.AcquireWriterLock(Threading.Timeout.Infinite)

                ' When this box is unchecked, nothing is written to the dataset or the file, and
                ' the form still closes.
                If CheckBoxSavePassword.CheckState = CheckState.Checked Then
                    Dim objRowDefault As DatasetSetting.tblDefaultRow
                    ' Updates the first row that was read by load_user_setting when one exists;
                    ' otherwise it builds and adds a new row. Saving therefore depends on the
                    ' dataset state left by the load.
                    If DatasetSetting1.tblDefault.Rows.Count > 0 Then

                        objRowDefault = CType(DatasetSetting1.tblDefault.Rows(0), DatasetSetting.tblDefaultRow)
                        If CheckBoxDefaultRoute.CheckState = CheckState.Checked Then
                            objRowDefault.on_error_route_second_gateway = True
                        Else
                            objRowDefault.on_error_route_second_gateway = False
                        End If
                        ' Mirrors the load mapping: RadioButton1 gives "starlink", RadioButton2
                        ' gives "netshell", and neither gives "".
                        If RadioButton1.Checked Then
                            objRowDefault.default_gateway = "starlink"
                        ElseIf RadioButton2.Checked Then
                            objRowDefault.default_gateway = "netshell"
                        Else
                            objRowDefault.default_gateway = ""
                        End If

                    Else

                        objRowDefault = DatasetSetting1.tblDefault.NewtblDefaultRow
                        If CheckBoxDefaultRoute.CheckState = CheckState.Checked Then
                            objRowDefault.on_error_route_second_gateway = True
                        Else
                            objRowDefault.on_error_route_second_gateway = False
                        End If
                        If RadioButton1.Checked Then
                            objRowDefault.default_gateway = "starlink"
                        ElseIf RadioButton2.Checked Then
                            objRowDefault.default_gateway = "netshell"
                        Else
                            objRowDefault.default_gateway = ""
                        End If
                        DatasetSetting1.tblDefault.Rows.Add(objRowDefault)

                    End If

                    Dim rStarlink As DatasetSetting.tblStarlinkRow
                    If DatasetSetting1.tblStarlink.Rows.Count > 0 Then
                        rStarlink = CType(DatasetSetting1.tblStarlink.Rows(0), DatasetSetting.tblStarlinkRow)
                        If Not IsNothing(rStarlink) Then

                            rStarlink.User = TextBoxStarLinkUser.Text
                            ' When the blank box is checked, only IsBlankPassword becomes "true".
                            ' An existing row keeps its previous encrypted Password, and a new row
                            ' gets no Password value at all.
                            If CheckBoxBlankPassword.CheckState = CheckState.Unchecked Then
                                _CryptographyService.LicenseKey = "<CRYPTOGRAPHY_LICENSE_KEY>"
                                rStarlink.Password = _CryptographyService.Encrypt(TextBoxStarLinkPassword.Text)
                                rStarlink.IsBlankPassword = "false"
                            Else
                                rStarlink.IsBlankPassword = "true"
                            End If

                        End If
                    Else

                        rStarlink = CType(DatasetSetting1.tblStarlink.NewRow, DatasetSetting.tblStarlinkRow)
                        If Not IsNothing(rStarlink) Then

                            rStarlink.User = TextBoxStarLinkUser.Text
                            If CheckBoxBlankPassword.CheckState = CheckState.Unchecked Then
                                _CryptographyService.LicenseKey = "<CRYPTOGRAPHY_LICENSE_KEY>"
                                rStarlink.Password = _CryptographyService.Encrypt(TextBoxStarLinkPassword.Text)
                                rStarlink.IsBlankPassword = "false"
                            Else
                                rStarlink.IsBlankPassword = "true"
                            End If

                        End If

                        ' The row is added after its fields are set. A new row is not part of the
                        ' table until this call, so WriteXml would otherwise omit it.
                        DatasetSetting1.tblStarlink.Rows.Add(rStarlink)

                    End If

                    Dim rNetShell As DatasetSetting.tblNetshellRow
                    If DatasetSetting1.tblNetshell.Rows.Count > 0 Then
                        rNetShell = CType(DatasetSetting1.tblNetshell.Rows(0), DatasetSetting.tblNetshellRow)
                        If Not IsNothing(rNetShell) Then
                            rNetShell.User = TextBoxNetShellUser.Text
                            ' The same blank-password checkbox governs both gateways, so the two
                            ' are always saved as both blank or both encrypted.
                            If CheckBoxBlankPassword.CheckState = CheckState.Unchecked Then
                                _CryptographyService.LicenseKey = "<CRYPTOGRAPHY_LICENSE_KEY>"
                                rNetShell.Password = _CryptographyService.Encrypt(TextBoxNetshellPassword.Text)
                                rNetShell.IsBlankPassword = "false"
                            Else
                                rNetShell.IsBlankPassword = "true"
                            End If
                        End If
                    Else

                        rNetShell = CType(DatasetSetting1.tblNetshell.NewRow, DatasetSetting.tblNetshellRow)
                        If Not IsNothing(rNetShell) Then
                            rNetShell.User = TextBoxNetShellUser.Text
                            If CheckBoxBlankPassword.CheckState = CheckState.Unchecked Then
                                _CryptographyService.LicenseKey = "<CRYPTOGRAPHY_LICENSE_KEY>"
                                rNetShell.Password = _CryptographyService.Encrypt(TextBoxNetshellPassword.Text)
                                rNetShell.IsBlankPassword = "false"
                            Else
                                rNetShell.IsBlankPassword = "true"
                            End If
                        End If

                        DatasetSetting1.tblNetshell.Rows.Add(rNetShell)
                    End If

                    ' Writes every table of the dataset to the file, replacing its contents. Any
                    ' exception here, such as a missing folder, goes to L1 and leaves the form
                    ' open.
                    DatasetSetting1.WriteXml(String.Concat(app_data_folder, "\Welranix Software\EasySMS\config.xml"))

                End If


                lk.ReleaseWriterLock()
                Exit Do
            End If
            Threading.Thread.SpinWait(10)
            Me.Close()
        Loop
L0:
        ' Reached both after a normal exit and through Resume L0 after an error; it releases the
        ' writer lock only if it is still held.
        If lk.IsWriterLockHeld Then
            lk.ReleaseWriterLock()
        End If
        If lError = False Then Me.Close()
        Exit Sub
L1:
        DevComponents.DotNetBar.MessageBoxEx.Show(Err.Description, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
        lError = True
        Resume L0
    End Sub
End Class
