Imports System.IO

''' <summary>
''' Changes the saved password of the NetShell or the StarLink account in config.xml: the current
''' password must match the saved one, the new one is typed twice and saved as FormSetting saves it
''' (encrypted, or flagged blank when empty).
''' </summary>
Public Class Form_Change_Password
    Private app_data_folder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    Dim _CryptographyService As New Cryptography.CryptographyService("<CRYPTOGRAPHY_PASSPHRASE>")

    Private Sub Form_Change_Password_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Set_Theme()
        If TypeOf m_BaseColorScheme Is DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme Then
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
        Invalidate()
        ' The form is reused on every click, so no password stays in it from the last time.
        TextBoxCurrentPassword.Text = ""
        TextBoxNewPassword.Text = ""
        TextBoxConfirmPassword.Text = ""
    End Sub

    Private Sub ButtonXExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves the new password of the chosen account. Any error, such as the Cryptography licence
    ''' refusal, is shown and the form stays open.
    ''' </summary>
    Private Sub ButtonXOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXOk.Click
        On Error GoTo L1
        Dim file_name As String = String.Concat(app_data_folder, "\Welranix Software\EasySMS\config.xml")
        DatasetSetting1.Clear()
        If File.Exists(file_name) Then DatasetSetting1.ReadXml(file_name)
        Dim table As DataTable = DatasetSetting1.tblNetshell
        If RadioButtonStarLink.Checked Then table = DatasetSetting1.tblStarlink
        If table.Rows.Count = 0 Then
            DevComponents.DotNetBar.MessageBoxEx.Show("No password is saved for this account. Save it in Account Setting first.", "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim row As DataRow = table.Rows(0)

        ' As in load_user_setting, only the flag "false" means a saved (encrypted) password.
        Dim saved_password As String = ""
        If row("IsBlankPassword").Equals("false") Then
            _CryptographyService.LicenseKey = "<CRYPTOGRAPHY_LICENSE_KEY>"
            saved_password = _CryptographyService.Decrypt(row("Password"))
        End If
        If Not TextBoxCurrentPassword.Text.Equals(saved_password) Then
            DevComponents.DotNetBar.MessageBoxEx.Show("The current password is not correct.", "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If Not TextBoxNewPassword.Text.Equals(TextBoxConfirmPassword.Text) Then
            DevComponents.DotNetBar.MessageBoxEx.Show("The new password and its confirmation do not match.", "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If TextBoxNewPassword.Text.Length > 0 Then
            _CryptographyService.LicenseKey = "<CRYPTOGRAPHY_LICENSE_KEY>"
            row("Password") = _CryptographyService.Encrypt(TextBoxNewPassword.Text)
            row("IsBlankPassword") = "false"
        Else
            row("IsBlankPassword") = "true"
        End If
        DatasetSetting1.WriteXml(file_name)
        Me.Close()
        Exit Sub
L1:
        DevComponents.DotNetBar.MessageBoxEx.Show(Err.Description, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
End Class
