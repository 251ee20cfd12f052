<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSetting
    Inherits DevComponents.DotNetBar.Office2007Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckBoxSavePassword = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBoxStarLinkUser = New System.Windows.Forms.TextBox()
        Me.TextBoxStarLinkPassword = New System.Windows.Forms.TextBox()
        Me.CheckBoxBlankPassword = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TextBoxNetShellUser = New System.Windows.Forms.TextBox()
        Me.TextBoxNetshellPassword = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.CheckBoxDefaultRoute = New System.Windows.Forms.CheckBox()
        Me.ButtonXExit = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonXOk = New DevComponents.DotNetBar.ButtonX()
        Me.DatasetSetting1 = New EasySMS.DatasetSetting()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DatasetSetting1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CheckBoxSavePassword
        '
        Me.CheckBoxSavePassword.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxSavePassword.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBoxSavePassword.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxSavePassword.Location = New System.Drawing.Point(184, 192)
        Me.CheckBoxSavePassword.Name = "CheckBoxSavePassword"
        Me.CheckBoxSavePassword.Size = New System.Drawing.Size(110, 26)
        Me.CheckBoxSavePassword.TabIndex = 143
        Me.CheckBoxSavePassword.Text = "Save Password"
        Me.CheckBoxSavePassword.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 23)
        Me.Label6.TabIndex = 142
        Me.Label6.Text = "Password"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 23)
        Me.Label5.TabIndex = 141
        Me.Label5.Text = "User"
        '
        'TextBoxStarLinkUser
        '
        Me.TextBoxStarLinkUser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxStarLinkUser.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.TextBoxStarLinkUser.Location = New System.Drawing.Point(92, 16)
        Me.TextBoxStarLinkUser.Name = "TextBoxStarLinkUser"
        Me.TextBoxStarLinkUser.Size = New System.Drawing.Size(184, 23)
        Me.TextBoxStarLinkUser.TabIndex = 140
        Me.TextBoxStarLinkUser.Text = "system@starlink"
        '
        'TextBoxStarLinkPassword
        '
        Me.TextBoxStarLinkPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxStarLinkPassword.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.TextBoxStarLinkPassword.Location = New System.Drawing.Point(92, 40)
        Me.TextBoxStarLinkPassword.Name = "TextBoxStarLinkPassword"
        Me.TextBoxStarLinkPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxStarLinkPassword.Size = New System.Drawing.Size(184, 23)
        Me.TextBoxStarLinkPassword.TabIndex = 139
        Me.TextBoxStarLinkPassword.Text = "manager"
        '
        'CheckBoxBlankPassword
        '
        Me.CheckBoxBlankPassword.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxBlankPassword.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBoxBlankPassword.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxBlankPassword.Location = New System.Drawing.Point(27, 197)
        Me.CheckBoxBlankPassword.Name = "CheckBoxBlankPassword"
        Me.CheckBoxBlankPassword.Size = New System.Drawing.Size(126, 16)
        Me.CheckBoxBlankPassword.TabIndex = 144
        Me.CheckBoxBlankPassword.Text = "Blank Password"
        Me.CheckBoxBlankPassword.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBoxStarLinkUser)
        Me.GroupBox1.Controls.Add(Me.TextBoxStarLinkPassword)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(282, 90)
        Me.GroupBox1.TabIndex = 147
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "StarLink"
        '
        'RadioButton1
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton1.Location = New System.Drawing.Point(108, 77)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(149, 18)
        Me.RadioButton1.TabIndex = 150
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Default Gateway"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TextBoxNetShellUser)
        Me.GroupBox2.Controls.Add(Me.TextBoxNetshellPassword)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(16, 104)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(282, 87)
        Me.GroupBox2.TabIndex = 148
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "NetShell"
        '
        'TextBoxNetShellUser
        '
        Me.TextBoxNetShellUser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxNetShellUser.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.TextBoxNetShellUser.Location = New System.Drawing.Point(92, 16)
        Me.TextBoxNetShellUser.Name = "TextBoxNetShellUser"
        Me.TextBoxNetShellUser.Size = New System.Drawing.Size(184, 23)
        Me.TextBoxNetShellUser.TabIndex = 140
        Me.TextBoxNetShellUser.Text = "system@netshell"
        '
        'TextBoxNetshellPassword
        '
        Me.TextBoxNetshellPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxNetshellPassword.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.TextBoxNetshellPassword.Location = New System.Drawing.Point(92, 40)
        Me.TextBoxNetshellPassword.Name = "TextBoxNetshellPassword"
        Me.TextBoxNetshellPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxNetshellPassword.Size = New System.Drawing.Size(184, 23)
        Me.TextBoxNetshellPassword.TabIndex = 139
        Me.TextBoxNetshellPassword.Text = "manager"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 23)
        Me.Label1.TabIndex = 141
        Me.Label1.Text = "User"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 23)
        Me.Label2.TabIndex = 142
        Me.Label2.Text = "Password"
        '
        'RadioButton2
        '
        Me.RadioButton2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton2.Location = New System.Drawing.Point(108, 168)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(136, 20)
        Me.RadioButton2.TabIndex = 151
        Me.RadioButton2.Text = "Default Gateway"
        '
        'CheckBoxDefaultRoute
        '
        Me.CheckBoxDefaultRoute.Checked = True
        Me.CheckBoxDefaultRoute.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxDefaultRoute.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBoxDefaultRoute.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxDefaultRoute.Location = New System.Drawing.Point(27, 215)
        Me.CheckBoxDefaultRoute.Name = "CheckBoxDefaultRoute"
        Me.CheckBoxDefaultRoute.Size = New System.Drawing.Size(164, 24)
        Me.CheckBoxDefaultRoute.TabIndex = 149
        Me.CheckBoxDefaultRoute.Text = "Route On Error"
        '
        'ButtonXExit
        '
        Me.ButtonXExit.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXExit.CallBasePaintBackground = True
        Me.ButtonXExit.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonXExit.Location = New System.Drawing.Point(108, 245)
        Me.ButtonXExit.Name = "ButtonXExit"
        Me.ButtonXExit.Size = New System.Drawing.Size(94, 23)
        Me.ButtonXExit.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXExit.TabIndex = 152
        Me.ButtonXExit.Text = "Exit"
        '
        'ButtonXOk
        '
        Me.ButtonXOk.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXOk.CallBasePaintBackground = True
        Me.ButtonXOk.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonXOk.Location = New System.Drawing.Point(203, 245)
        Me.ButtonXOk.Name = "ButtonXOk"
        Me.ButtonXOk.Size = New System.Drawing.Size(89, 23)
        Me.ButtonXOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXOk.TabIndex = 153
        Me.ButtonXOk.Text = "Ok"
        '
        'DatasetSetting1
        '
        Me.DatasetSetting1.DataSetName = "DatasetSetting"
        Me.DatasetSetting1.Locale = New System.Globalization.CultureInfo("en-US")
        Me.DatasetSetting1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'FormSetting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(304, 280)
        Me.Controls.Add(Me.ButtonXOk)
        Me.Controls.Add(Me.ButtonXExit)
        Me.Controls.Add(Me.CheckBoxDefaultRoute)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.CheckBoxBlankPassword)
        Me.Controls.Add(Me.CheckBoxSavePassword)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.GroupBox2)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSetting"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SMS Gateway User Information  "
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DatasetSetting1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxStarLinkUser As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxStarLinkPassword As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxNetShellUser As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxNetshellPassword As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxSavePassword As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxBlankPassword As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDefaultRoute As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents DatasetSetting1 As EasySMS.DatasetSetting
    Friend WithEvents ButtonXExit As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXOk As DevComponents.DotNetBar.ButtonX
End Class
