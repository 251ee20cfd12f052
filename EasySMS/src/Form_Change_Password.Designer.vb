<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Change_Password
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonStarLink = New System.Windows.Forms.RadioButton()
        Me.RadioButtonNetShell = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxCurrentPassword = New System.Windows.Forms.TextBox()
        Me.TextBoxNewPassword = New System.Windows.Forms.TextBox()
        Me.TextBoxConfirmPassword = New System.Windows.Forms.TextBox()
        Me.ButtonXExit = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonXOk = New DevComponents.DotNetBar.ButtonX()
        Me.DatasetSetting1 = New EasySMS.DatasetSetting()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DatasetSetting1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButtonStarLink)
        Me.GroupBox1.Controls.Add(Me.RadioButtonNetShell)
        Me.GroupBox1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(282, 48)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Account"
        '
        'RadioButtonStarLink
        '
        Me.RadioButtonStarLink.Checked = True
        Me.RadioButtonStarLink.Location = New System.Drawing.Point(16, 20)
        Me.RadioButtonStarLink.Name = "RadioButtonStarLink"
        Me.RadioButtonStarLink.Size = New System.Drawing.Size(110, 20)
        Me.RadioButtonStarLink.TabIndex = 1
        Me.RadioButtonStarLink.TabStop = True
        Me.RadioButtonStarLink.Text = "StarLink"
        '
        'RadioButtonNetShell
        '
        Me.RadioButtonNetShell.Location = New System.Drawing.Point(140, 20)
        Me.RadioButtonNetShell.Name = "RadioButtonNetShell"
        Me.RadioButtonNetShell.Size = New System.Drawing.Size(110, 20)
        Me.RadioButtonNetShell.TabIndex = 2
        Me.RadioButtonNetShell.Text = "NetShell"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(24, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 23)
        Me.Label1.Text = "Current Password"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(24, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(110, 23)
        Me.Label2.Text = "New Password"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(24, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 23)
        Me.Label3.Text = "Confirm Password"
        '
        'TextBoxCurrentPassword
        '
        Me.TextBoxCurrentPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxCurrentPassword.Location = New System.Drawing.Point(140, 66)
        Me.TextBoxCurrentPassword.Name = "TextBoxCurrentPassword"
        Me.TextBoxCurrentPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxCurrentPassword.Size = New System.Drawing.Size(158, 23)
        Me.TextBoxCurrentPassword.TabIndex = 3
        '
        'TextBoxNewPassword
        '
        Me.TextBoxNewPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxNewPassword.Location = New System.Drawing.Point(140, 94)
        Me.TextBoxNewPassword.Name = "TextBoxNewPassword"
        Me.TextBoxNewPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxNewPassword.Size = New System.Drawing.Size(158, 23)
        Me.TextBoxNewPassword.TabIndex = 4
        '
        'TextBoxConfirmPassword
        '
        Me.TextBoxConfirmPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxConfirmPassword.Location = New System.Drawing.Point(140, 122)
        Me.TextBoxConfirmPassword.Name = "TextBoxConfirmPassword"
        Me.TextBoxConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxConfirmPassword.Size = New System.Drawing.Size(158, 23)
        Me.TextBoxConfirmPassword.TabIndex = 5
        '
        'ButtonXExit
        '
        Me.ButtonXExit.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXExit.CallBasePaintBackground = True
        Me.ButtonXExit.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonXExit.Location = New System.Drawing.Point(108, 160)
        Me.ButtonXExit.Name = "ButtonXExit"
        Me.ButtonXExit.Size = New System.Drawing.Size(94, 23)
        Me.ButtonXExit.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXExit.TabIndex = 7
        Me.ButtonXExit.Text = "Exit"
        '
        'ButtonXOk
        '
        Me.ButtonXOk.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXOk.CallBasePaintBackground = True
        Me.ButtonXOk.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonXOk.Location = New System.Drawing.Point(203, 160)
        Me.ButtonXOk.Name = "ButtonXOk"
        Me.ButtonXOk.Size = New System.Drawing.Size(89, 23)
        Me.ButtonXOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXOk.TabIndex = 6
        Me.ButtonXOk.Text = "Ok"
        '
        'DatasetSetting1
        '
        Me.DatasetSetting1.DataSetName = "DatasetSetting"
        Me.DatasetSetting1.Locale = New System.Globalization.CultureInfo("en-US")
        Me.DatasetSetting1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'Form_Change_Password
        '
        Me.AcceptButton = Me.ButtonXOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(314, 196)
        Me.Controls.Add(Me.ButtonXOk)
        Me.Controls.Add(Me.ButtonXExit)
        Me.Controls.Add(Me.TextBoxConfirmPassword)
        Me.Controls.Add(Me.TextBoxNewPassword)
        Me.Controls.Add(Me.TextBoxCurrentPassword)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Change_Password"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Change Password"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DatasetSetting1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonStarLink As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonNetShell As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCurrentPassword As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxNewPassword As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents DatasetSetting1 As EasySMS.DatasetSetting
    Friend WithEvents ButtonXExit As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXOk As DevComponents.DotNetBar.ButtonX
End Class
