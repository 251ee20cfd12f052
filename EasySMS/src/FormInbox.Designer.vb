<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInbox
    Inherits DevComponents.DotNetBar.Office2007Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ButtonXSaveAsNote As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXSelectAll As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXClear As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXReply As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelXEvents As DevComponents.DotNetBar.LabelX
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TimerRead As System.Windows.Forms.Timer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ButtonXReply = New DevComponents.DotNetBar.ButtonX
        Me.ButtonXClear = New DevComponents.DotNetBar.ButtonX
        Me.ButtonXSelectAll = New DevComponents.DotNetBar.ButtonX
        Me.ButtonXSaveAsNote = New DevComponents.DotNetBar.ButtonX
        Me.LabelXEvents = New DevComponents.DotNetBar.LabelX
        Me.TimerRead = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ListBox1
        '
        Me.ListBox1.BackColor = System.Drawing.SystemColors.Window
        Me.ListBox1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListBox1.ItemHeight = 15
        Me.ListBox1.Location = New System.Drawing.Point(8, 304)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ListBox1.Size = New System.Drawing.Size(576, 64)
        Me.ListBox1.TabIndex = 136
        Me.ListBox1.TabStop = False
        '
        'ListView1
        '
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.ListView1.FullRowSelect = True
        Me.ListView1.LabelWrap = False
        Me.ListView1.Location = New System.Drawing.Point(8, 24)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(320, 200)
        Me.ListView1.TabIndex = 137
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Number"
        Me.ColumnHeader1.Width = 160
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Gateway"
        Me.ColumnHeader2.Width = 140
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(344, 24)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(224, 200)
        Me.TextBox1.TabIndex = 138
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonXReply)
        Me.GroupBox1.Controls.Add(Me.ButtonXClear)
        Me.GroupBox1.Controls.Add(Me.ButtonXSelectAll)
        Me.GroupBox1.Controls.Add(Me.ButtonXSaveAsNote)
        Me.GroupBox1.Controls.Add(Me.ListView1)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(576, 264)
        Me.GroupBox1.TabIndex = 141
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "New SMS"
        '
        'ButtonXReply
        '
        Me.ButtonXReply.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXReply.CallBasePaintBackground = True
        Me.ButtonXReply.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonXReply.Location = New System.Drawing.Point(238, 232)
        Me.ButtonXReply.Name = "ButtonXReply"
        Me.ButtonXReply.Size = New System.Drawing.Size(90, 23)
        Me.ButtonXReply.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXReply.TabIndex = 146
        Me.ButtonXReply.Text = "Reply"
        '
        'ButtonXClear
        '
        Me.ButtonXClear.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXClear.CallBasePaintBackground = True
        Me.ButtonXClear.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonXClear.Location = New System.Drawing.Point(121, 232)
        Me.ButtonXClear.Name = "ButtonXClear"
        Me.ButtonXClear.Size = New System.Drawing.Size(90, 23)
        Me.ButtonXClear.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXClear.TabIndex = 145
        Me.ButtonXClear.Text = "Clear"
        '
        'ButtonXSelectAll
        '
        Me.ButtonXSelectAll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXSelectAll.CallBasePaintBackground = True
        Me.ButtonXSelectAll.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonXSelectAll.Location = New System.Drawing.Point(8, 232)
        Me.ButtonXSelectAll.Name = "ButtonXSelectAll"
        Me.ButtonXSelectAll.Size = New System.Drawing.Size(90, 23)
        Me.ButtonXSelectAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXSelectAll.TabIndex = 144
        Me.ButtonXSelectAll.Text = "Select All"
        '
        'ButtonXSaveAsNote
        '
        Me.ButtonXSaveAsNote.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXSaveAsNote.CallBasePaintBackground = True
        Me.ButtonXSaveAsNote.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonXSaveAsNote.Location = New System.Drawing.Point(478, 232)
        Me.ButtonXSaveAsNote.Name = "ButtonXSaveAsNote"
        Me.ButtonXSaveAsNote.Size = New System.Drawing.Size(90, 23)
        Me.ButtonXSaveAsNote.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXSaveAsNote.TabIndex = 143
        Me.ButtonXSaveAsNote.Text = "Save As Note"
        '
        'LabelXEvents
        '
        Me.LabelXEvents.BackgroundStyle.Class = ""
        Me.LabelXEvents.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXEvents.CallBasePaintBackground = True
        Me.LabelXEvents.Location = New System.Drawing.Point(8, 278)
        Me.LabelXEvents.Name = "LabelXEvents"
        Me.LabelXEvents.Size = New System.Drawing.Size(75, 23)
        Me.LabelXEvents.TabIndex = 142
        Me.LabelXEvents.Text = "Events"
        '
        'TimerRead
        '
        Me.TimerRead.Interval = 5000
        '
        'FormInbox
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(594, 384)
        Me.Controls.Add(Me.LabelXEvents)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ListBox1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormInbox"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EasySMS Inbox"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
