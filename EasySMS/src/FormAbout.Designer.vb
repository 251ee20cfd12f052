<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAbout
    Inherits DevComponents.DotNetBar.Office2007Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAbout))
        Me.GroupPanelInfo = New DevComponents.DotNetBar.Controls.GroupPanel
        Me.LabelXCopyRight = New DevComponents.DotNetBar.LabelX
        Me.Label6 = New System.Windows.Forms.Label
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX
        Me.GroupPanelModule = New DevComponents.DotNetBar.Controls.GroupPanel
        Me.LabelXModule = New DevComponents.DotNetBar.LabelX
        Me.LabelInfo = New System.Windows.Forms.Label
        Me.GroupPanelInfo.SuspendLayout()
        Me.GroupPanelModule.SuspendLayout()
        Me.SuspendLayout()
        'GroupPanelInfo
        Me.GroupPanelInfo.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanelInfo.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanelInfo.Controls.Add(Me.LabelXCopyRight)
        Me.GroupPanelInfo.Controls.Add(Me.Label6)
        Me.GroupPanelInfo.DrawTitleBox = False
        Me.GroupPanelInfo.Location = New System.Drawing.Point(-3, 257)
        Me.GroupPanelInfo.Name = "GroupPanelInfo"
        Me.GroupPanelInfo.Size = New System.Drawing.Size(453, 78)
        Me.GroupPanelInfo.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground2
        Me.GroupPanelInfo.Style.BackColorGradientAngle = 90
        Me.GroupPanelInfo.Style.BackColorGradientType = DevComponents.DotNetBar.eGradientType.Radial
        Me.GroupPanelInfo.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ContainerBackground
        Me.GroupPanelInfo.Style.BorderBottomWidth = 1
        Me.GroupPanelInfo.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBorder
        Me.GroupPanelInfo.Style.BorderGradientAngle = 46
        Me.GroupPanelInfo.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanelInfo.Style.BorderLeftWidth = 1
        Me.GroupPanelInfo.Style.BorderRightWidth = 1
        Me.GroupPanelInfo.Style.BorderTopWidth = 1
        Me.GroupPanelInfo.Style.Class = ""
        Me.GroupPanelInfo.Style.CornerDiameter = 4
        Me.GroupPanelInfo.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanelInfo.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.GroupPanelInfo.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.GroupPanelInfo.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.GroupPanelInfo.StyleMouseDown.Class = ""
        Me.GroupPanelInfo.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanelInfo.StyleMouseOver.Class = ""
        Me.GroupPanelInfo.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanelInfo.TabIndex = 55
        'LabelXCopyRight
        Me.LabelXCopyRight.BackColor = System.Drawing.Color.Transparent
        Me.LabelXCopyRight.BackgroundStyle.Class = ""
        Me.LabelXCopyRight.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXCopyRight.CallBasePaintBackground = True
        Me.LabelXCopyRight.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelXCopyRight.Location = New System.Drawing.Point(3, 55)
        Me.LabelXCopyRight.Name = "LabelXCopyRight"
        Me.LabelXCopyRight.Size = New System.Drawing.Size(414, 21)
        Me.LabelXCopyRight.TabIndex = 46
        Me.LabelXCopyRight.Text = "© Northwind Software,  All rights reserved."
        Me.LabelXCopyRight.TextAlignment = System.Drawing.StringAlignment.Center
        'Label6
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label6.Location = New System.Drawing.Point(10, 2)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(414, 59)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = resources.GetString("Label6.Text")
        'LabelX4
        Me.LabelX4.BackgroundStyle.Class = ""
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.CallBasePaintBackground = True
        Me.LabelX4.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX4.Location = New System.Drawing.Point(263, 330)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(154, 29)
        Me.LabelX4.TabIndex = 50
        Me.LabelX4.Text = "powered by www.vendor.example"
        'LabelX2
        Me.LabelX2.BackgroundStyle.Class = ""
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.CallBasePaintBackground = True
        Me.LabelX2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX2.Location = New System.Drawing.Point(14, 32)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(311, 17)
        Me.LabelX2.TabIndex = 48
        Me.LabelX2.Text = "Version 1.0"
        'LabelX1
        Me.LabelX1.BackgroundStyle.Class = ""
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.CallBasePaintBackground = True
        Me.LabelX1.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX1.Location = New System.Drawing.Point(11, -1)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(401, 39)
        Me.LabelX1.TabIndex = 47
        Me.LabelX1.Text = "Product Name"
        Me.LabelX1.TextLineAlignment = System.Drawing.StringAlignment.Near
        'GroupPanelModule
        Me.GroupPanelModule.AutoScroll = True
        Me.GroupPanelModule.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanelModule.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanelModule.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanelModule.Controls.Add(Me.LabelXModule)
        Me.GroupPanelModule.DrawTitleBox = False
        Me.GroupPanelModule.Location = New System.Drawing.Point(9, 55)
        Me.GroupPanelModule.Name = "GroupPanelModule"
        Me.GroupPanelModule.Size = New System.Drawing.Size(431, 159)
        Me.GroupPanelModule.Style.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanelModule.Style.BackColor2 = System.Drawing.Color.Transparent
        Me.GroupPanelModule.Style.BackColorGradientAngle = 90
        Me.GroupPanelModule.Style.BorderBottomWidth = 1
        Me.GroupPanelModule.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBorder
        Me.GroupPanelModule.Style.BorderLeftWidth = 1
        Me.GroupPanelModule.Style.BorderRightWidth = 1
        Me.GroupPanelModule.Style.BorderTopWidth = 1
        Me.GroupPanelModule.Style.Class = ""
        Me.GroupPanelModule.Style.CornerDiameter = 4
        Me.GroupPanelModule.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanelModule.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.GroupPanelModule.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.GroupPanelModule.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.GroupPanelModule.StyleMouseDown.Class = ""
        Me.GroupPanelModule.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanelModule.StyleMouseOver.Class = ""
        Me.GroupPanelModule.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanelModule.TabIndex = 57
        'LabelXModule
        Me.LabelXModule.AutoSize = True
        Me.LabelXModule.BackColor = System.Drawing.Color.Transparent
        Me.LabelXModule.BackgroundStyle.Class = ""
        Me.LabelXModule.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXModule.CallBasePaintBackground = True
        Me.LabelXModule.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelXModule.Location = New System.Drawing.Point(6, 0)
        Me.LabelXModule.Name = "LabelXModule"
        Me.LabelXModule.Size = New System.Drawing.Size(43, 18)
        Me.LabelXModule.TabIndex = 0
        Me.LabelXModule.Text = "module"
        Me.LabelXModule.TextLineAlignment = System.Drawing.StringAlignment.Near
        'LabelInfo
        Me.LabelInfo.Location = New System.Drawing.Point(8, 217)
        Me.LabelInfo.Name = "LabelInfo"
        Me.LabelInfo.Size = New System.Drawing.Size(432, 37)
        Me.LabelInfo.TabIndex = 58
        Me.LabelInfo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        'FormAbout
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(448, 359)
        Me.Controls.Add(Me.LabelInfo)
        Me.Controls.Add(Me.GroupPanelModule)
        Me.Controls.Add(Me.LabelX2)
        Me.Controls.Add(Me.GroupPanelInfo)
        Me.Controls.Add(Me.LabelX4)
        Me.Controls.Add(Me.LabelX1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormAbout"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About ..."
        Me.GroupPanelInfo.ResumeLayout(False)
        Me.GroupPanelModule.ResumeLayout(False)
        Me.GroupPanelModule.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupPanelInfo As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents LabelXCopyRight As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents GroupPanelModule As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents LabelXModule As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelInfo As System.Windows.Forms.Label
End Class
