<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmClient
    Inherits DevComponents.DotNetBar.Office2007Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private WithEvents barStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents labelStatus As DevComponents.DotNetBar.LabelItem
    Friend WithEvents LabelItemMessage As DevComponents.DotNetBar.LabelItem
    Friend WithEvents LabelXOriginator As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelXMobile As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelXEvents As DevComponents.DotNetBar.LabelX
    Friend WithEvents ButtonXInsertGroups As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXInsertNumbers As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonX1 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CheckBoxXDeliveryReport As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxXFlashSMS As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents LabelXMessage As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtOrig As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents txtSMS As System.Windows.Forms.TextBox
    Friend WithEvents txtMobile As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmClient))
        Me.txtOrig = New System.Windows.Forms.TextBox()
        Me.txtSMS = New System.Windows.Forms.TextBox()
        Me.txtMobile = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.barStatus = New DevComponents.DotNetBar.Bar()
        Me.labelStatus = New DevComponents.DotNetBar.LabelItem()
        Me.LabelItemMessage = New DevComponents.DotNetBar.LabelItem()
        Me.LabelXOriginator = New DevComponents.DotNetBar.LabelX()
        Me.LabelXMobile = New DevComponents.DotNetBar.LabelX()
        Me.LabelXEvents = New DevComponents.DotNetBar.LabelX()
        Me.ButtonXInsertGroups = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonXInsertNumbers = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonX1 = New DevComponents.DotNetBar.ButtonX()
        Me.CheckBoxXDeliveryReport = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxXFlashSMS = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.LabelXMessage = New DevComponents.DotNetBar.LabelX()
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'txtOrig
        Me.txtOrig.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOrig.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txtOrig.Location = New System.Drawing.Point(65, 9)
        Me.txtOrig.Name = "txtOrig"
        Me.txtOrig.Size = New System.Drawing.Size(281, 22)
        Me.txtOrig.TabIndex = 0
        'txtSMS
        Me.txtSMS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSMS.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSMS.Location = New System.Drawing.Point(65, 368)
        Me.txtSMS.Multiline = True
        Me.txtSMS.Name = "txtSMS"
        Me.txtSMS.Size = New System.Drawing.Size(281, 89)
        Me.txtSMS.TabIndex = 5
        'txtMobile
        Me.txtMobile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMobile.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txtMobile.Location = New System.Drawing.Point(65, 38)
        Me.txtMobile.Multiline = True
        Me.txtMobile.Name = "txtMobile"
        Me.txtMobile.Size = New System.Drawing.Size(281, 89)
        Me.txtMobile.TabIndex = 2
        'Label4
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(247, 464)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 129
        Me.Label4.Text = "160"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Timer1
        Me.Timer1.Enabled = True
        'ListBox1
        Me.ListBox1.BackColor = System.Drawing.SystemColors.Window
        Me.ListBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListBox1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.ListBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListBox1.Location = New System.Drawing.Point(65, 163)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ListBox1.Size = New System.Drawing.Size(281, 197)
        Me.ListBox1.TabIndex = 134
        Me.ListBox1.TabStop = False
        'Label6
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label6.Location = New System.Drawing.Point(64, 135)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 23)
        Me.Label6.TabIndex = 136
        Me.Label6.Text = "Label6"
        'ImageList1
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        'barStatus
        Me.barStatus.AccessibleDescription = "DotNetBar Bar (barStatus)"
        Me.barStatus.AccessibleName = "DotNetBar Bar"
        Me.barStatus.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.barStatus.AntiAlias = True
        Me.barStatus.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        Me.barStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.labelStatus, Me.LabelItemMessage})
        Me.barStatus.ItemSpacing = 2
        Me.barStatus.Location = New System.Drawing.Point(0, 524)
        Me.barStatus.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.barStatus.Name = "barStatus"
        Me.barStatus.Size = New System.Drawing.Size(357, 19)
        Me.barStatus.Stretch = True
        Me.barStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.barStatus.TabIndex = 137
        Me.barStatus.TabStop = False
        'labelStatus
        Me.labelStatus.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelStatus.Name = "labelStatus"
        Me.labelStatus.PaddingLeft = 1
        Me.labelStatus.PaddingRight = 1
        Me.labelStatus.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.labelStatus.Stretch = True
        'LabelItemMessage
        Me.LabelItemMessage.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelItemMessage.Name = "LabelItemMessage"
        'LabelXOriginator
        Me.LabelXOriginator.BackgroundStyle.Class = ""
        Me.LabelXOriginator.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXOriginator.CallBasePaintBackground = True
        Me.LabelXOriginator.Location = New System.Drawing.Point(3, 7)
        Me.LabelXOriginator.Name = "LabelXOriginator"
        Me.LabelXOriginator.Size = New System.Drawing.Size(75, 23)
        Me.LabelXOriginator.TabIndex = 138
        Me.LabelXOriginator.Text = "Originator"
        'LabelXMobile
        Me.LabelXMobile.BackgroundStyle.Class = ""
        Me.LabelXMobile.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXMobile.CallBasePaintBackground = True
        Me.LabelXMobile.Location = New System.Drawing.Point(3, 35)
        Me.LabelXMobile.Name = "LabelXMobile"
        Me.LabelXMobile.Size = New System.Drawing.Size(75, 23)
        Me.LabelXMobile.TabIndex = 139
        Me.LabelXMobile.Text = "Mobile"
        'LabelXEvents
        Me.LabelXEvents.BackgroundStyle.Class = ""
        Me.LabelXEvents.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXEvents.CallBasePaintBackground = True
        Me.LabelXEvents.Location = New System.Drawing.Point(3, 163)
        Me.LabelXEvents.Name = "LabelXEvents"
        Me.LabelXEvents.Size = New System.Drawing.Size(75, 23)
        Me.LabelXEvents.TabIndex = 140
        Me.LabelXEvents.Text = "Events"
        'ButtonXInsertGroups
        Me.ButtonXInsertGroups.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXInsertGroups.CallBasePaintBackground = True
        Me.ButtonXInsertGroups.ColorTable = DevComponents.DotNetBar.eButtonColor.Magenta
        Me.ButtonXInsertGroups.Location = New System.Drawing.Point(164, 133)
        Me.ButtonXInsertGroups.Name = "ButtonXInsertGroups"
        Me.ButtonXInsertGroups.Size = New System.Drawing.Size(80, 23)
        Me.ButtonXInsertGroups.Style = DevComponents.DotNetBar.eDotNetBarStyle.Windows7
        Me.ButtonXInsertGroups.TabIndex = 141
        Me.ButtonXInsertGroups.Text = "Insert Groups"
        'ButtonXInsertNumbers
        Me.ButtonXInsertNumbers.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXInsertNumbers.CallBasePaintBackground = True
        Me.ButtonXInsertNumbers.ColorTable = DevComponents.DotNetBar.eButtonColor.Magenta
        Me.ButtonXInsertNumbers.Location = New System.Drawing.Point(250, 134)
        Me.ButtonXInsertNumbers.Name = "ButtonXInsertNumbers"
        Me.ButtonXInsertNumbers.Size = New System.Drawing.Size(95, 23)
        Me.ButtonXInsertNumbers.Style = DevComponents.DotNetBar.eDotNetBarStyle.Windows7
        Me.ButtonXInsertNumbers.TabIndex = 142
        Me.ButtonXInsertNumbers.Text = "Insert Numbers"
        'ButtonX1
        Me.ButtonX1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX1.CallBasePaintBackground = True
        Me.ButtonX1.ColorTable = DevComponents.DotNetBar.eButtonColor.Magenta
        Me.ButtonX1.Location = New System.Drawing.Point(250, 492)
        Me.ButtonX1.Name = "ButtonX1"
        Me.ButtonX1.Size = New System.Drawing.Size(93, 23)
        Me.ButtonX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Windows7
        Me.ButtonX1.TabIndex = 143
        Me.ButtonX1.Text = "Send SMS"
        'CheckBoxXDeliveryReport
        Me.CheckBoxXDeliveryReport.BackgroundStyle.Class = ""
        Me.CheckBoxXDeliveryReport.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxXDeliveryReport.CallBasePaintBackground = True
        Me.CheckBoxXDeliveryReport.FocusCuesEnabled = False
        Me.CheckBoxXDeliveryReport.Location = New System.Drawing.Point(65, 463)
        Me.CheckBoxXDeliveryReport.Name = "CheckBoxXDeliveryReport"
        Me.CheckBoxXDeliveryReport.Size = New System.Drawing.Size(111, 23)
        Me.CheckBoxXDeliveryReport.Style = DevComponents.DotNetBar.eDotNetBarStyle.Windows7
        Me.CheckBoxXDeliveryReport.TabIndex = 144
        Me.CheckBoxXDeliveryReport.Text = "Delivery Report"
        'CheckBoxXFlashSMS
        Me.CheckBoxXFlashSMS.BackgroundStyle.Class = ""
        Me.CheckBoxXFlashSMS.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxXFlashSMS.CallBasePaintBackground = True
        Me.CheckBoxXFlashSMS.FocusCuesEnabled = False
        Me.CheckBoxXFlashSMS.Location = New System.Drawing.Point(171, 464)
        Me.CheckBoxXFlashSMS.Name = "CheckBoxXFlashSMS"
        Me.CheckBoxXFlashSMS.Size = New System.Drawing.Size(80, 23)
        Me.CheckBoxXFlashSMS.Style = DevComponents.DotNetBar.eDotNetBarStyle.Windows7
        Me.CheckBoxXFlashSMS.TabIndex = 145
        Me.CheckBoxXFlashSMS.Text = "Flash SMS"
        'LabelXMessage
        Me.LabelXMessage.BackgroundStyle.Class = ""
        Me.LabelXMessage.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXMessage.CallBasePaintBackground = True
        Me.LabelXMessage.Location = New System.Drawing.Point(3, 368)
        Me.LabelXMessage.Name = "LabelXMessage"
        Me.LabelXMessage.Size = New System.Drawing.Size(75, 23)
        Me.LabelXMessage.TabIndex = 146
        Me.LabelXMessage.Text = "Message"
        'FrmClient
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(357, 543)
        Me.Controls.Add(Me.CheckBoxXFlashSMS)
        Me.Controls.Add(Me.CheckBoxXDeliveryReport)
        Me.Controls.Add(Me.ButtonX1)
        Me.Controls.Add(Me.ButtonXInsertNumbers)
        Me.Controls.Add(Me.ButtonXInsertGroups)
        Me.Controls.Add(Me.barStatus)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSMS)
        Me.Controls.Add(Me.txtOrig)
        Me.Controls.Add(Me.txtMobile)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.LabelXOriginator)
        Me.Controls.Add(Me.LabelXMobile)
        Me.Controls.Add(Me.LabelXEvents)
        Me.Controls.Add(Me.LabelXMessage)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmClient"
        Me.ShowInTaskbar = False
        Me.Text = "EasySMS "
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

End Class
