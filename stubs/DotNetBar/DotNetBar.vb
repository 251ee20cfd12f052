' Stand-in for DevComponents.DotNetBar, the UI library of the EasySMS dialogs: the members the
' add-in calls, as plain WinForms subclasses. The colour schemes recolour the forms' background.
Namespace DevComponents.DotNetBar

    Public Enum eBarType
        StatusBar
    End Enum
    Public Enum eButtonColor
        BlueWithBackground
        Magenta
        Office2007WithBackground
        OrangeWithBackground
    End Enum
    Public Enum eColorSchemePart
        ContainerBackground
        ItemPressedBackground2
        ItemPressedBorder
        ItemText
    End Enum
    Public Enum eCornerType
        Square
    End Enum
    Public Enum eDotNetBarStyle
        Office2007
        StyleManagerControlled
        Windows7
    End Enum
    Public Enum eGradientType
        Radial
    End Enum
    Public Enum eStyleBorderType
        Solid
    End Enum
    Public Enum eStyleTextAlignment
        Near
        Center
    End Enum

    ''' <summary>The look settings the designers give a control; kept, not drawn.</summary>
    Public Class ElementStyle
        Public Property [Class] As String
        Public Property CornerType As eCornerType
        Public Property CornerDiameter As Integer
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BackColorGradientAngle As Integer
        Public Property BackColorGradientType As eGradientType
        Public Property BorderColorSchemePart As eColorSchemePart
        Public Property BorderGradientAngle As Integer
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderLeftWidth As Integer
        Public Property BorderRightWidth As Integer
        Public Property BorderTopWidth As Integer
        Public Property BorderBottomWidth As Integer
        Public Property TextAlignment As eStyleTextAlignment
        Public Property TextLineAlignment As eStyleTextAlignment
        Public Property TextColorSchemePart As eColorSchemePart
    End Class

    Public Class Office2007Form
        Inherits Form
    End Class

    Public Class ButtonX
        Inherits Button
        Public Property CallBasePaintBackground As Boolean
        ''' <summary>
        ''' ColorTable and Style are only stored: OnPaint below ignores them and always draws the
        ''' system button look, whereas DotNetBar's ButtonX draws in the chosen colour table and
        ''' style.
        ''' </summary>
        Public Property ColorTable As eButtonColor
        Public Property Style As eDotNetBarStyle

        ''' <summary>
        ''' Like DotNetBar's, the button draws itself: the frame in the system's button look, the
        ''' caption on one line, centred and unclipped (so a tall font still shows it).
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            ButtonRenderer.DrawButton(e.Graphics, ClientRectangle, If(Enabled, VisualStyles.PushButtonState.Normal, VisualStyles.PushButtonState.Disabled))
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoClipping)
        End Sub
    End Class

    Public Class LabelX
        Inherits Label
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property CallBasePaintBackground As Boolean
        Public Property TextAlignment As StringAlignment
        Public Property TextLineAlignment As StringAlignment
    End Class

    Public Class BaseItem
        Inherits ToolStripStatusLabel
    End Class

    Public Class LabelItem
        Inherits BaseItem
        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer
        Public Property SingleLineColor As Color
        ''' <summary>A stretched item takes the room left on its bar.</summary>
        Public Property Stretch As Boolean
            Get
                Return Spring
            End Get
            Set(ByVal value As Boolean)
                Spring = value
            End Set
        End Property
    End Class

    ''' <summary>A bar of items; the add-in uses it as its status bar.</summary>
    Public Class Bar
        Inherits StatusStrip
        Implements System.ComponentModel.ISupportInitialize
        Public Property AntiAlias As Boolean
        Public Property BarType As eBarType
        Public Property ItemSpacing As Integer
        Public Property Style As eDotNetBarStyle
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            ResumeLayout()
        End Sub
    End Class

    Public Class MessageBoxEx
        ''' <summary>The text of the last message shown (or, when Silent, not shown).</summary>
        Public Shared LastText As String
        ''' <summary>Set by tests: Show records the text and returns OK without showing a window.</summary>
        Public Shared Silent As Boolean
        Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
            LastText = text
            If Silent Then Return DialogResult.OK
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
    End Class

    ''' <summary>
    ''' Switches the colour table: the scheme's background colour (blended half and half with a
    ''' custom colour when one is given) is applied to the given form, or to every open form.
    ''' </summary>
    Public Class RibbonPredefinedColorSchemes
        ''' <summary>
        ''' In this stub a scheme change only sets the BackColor of forms, while DotNetBar's version
        ''' changes the colour table its renderers use to draw its own controls.
        ''' </summary>
        Public Shared Sub ChangeOffice2007ColorTable(ByVal scheme As Rendering.eOffice2007ColorScheme)
            Apply(Nothing, scheme.ToString, Color.Empty)
        End Sub
        Public Shared Sub ChangeOffice2007ColorTable(ByVal scheme As Rendering.eOffice2007ColorScheme, ByVal custom As Color)
            Apply(Nothing, scheme.ToString, custom)
        End Sub
        Public Shared Sub ChangeOffice2010ColorTable(ByVal form As Form, ByVal scheme As Rendering.eOffice2010ColorScheme)
            Apply(form, scheme.ToString, Color.Empty)
        End Sub
        Public Shared Sub ChangeOffice2010ColorTable(ByVal scheme As Rendering.eOffice2010ColorScheme, ByVal custom As Color)
            Apply(Nothing, scheme.ToString, custom)
        End Sub
        Public Shared Sub ChangeWindows7ColorTable(ByVal form As Form, ByVal scheme As Rendering.eWindows7ColorScheme)
            Apply(form, scheme.ToString, Color.Empty)
        End Sub
        Public Shared Sub ChangeWindows7ColorTable(ByVal scheme As Rendering.eWindows7ColorScheme, ByVal custom As Color)
            Apply(Nothing, scheme.ToString, custom)
        End Sub

        Private Shared Sub Apply(ByVal form As Form, ByVal scheme As String, ByVal custom As Color)
            Dim c As Color
            Select Case scheme
                Case "Silver" : c = Color.FromArgb(233, 236, 239)
                Case "Black" : c = Color.FromArgb(160, 160, 160)
                Case Else : c = Color.FromArgb(214, 228, 243)
            End Select
            If Not custom.IsEmpty Then c = Color.FromArgb((CInt(c.R) + custom.R) \ 2, (CInt(c.G) + custom.G) \ 2, (CInt(c.B) + custom.B) \ 2)
            If form IsNot Nothing Then
                form.BackColor = c
            Else
                For Each f As Form In Application.OpenForms
                    f.BackColor = c
                Next
            End If
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    Public Class CheckBoxX
        Inherits CheckBox
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property CallBasePaintBackground As Boolean
        Public Property FocusCuesEnabled As Boolean
        Public Property Style As eDotNetBarStyle
    End Class

    Public Class GroupPanel
        Inherits Panel
        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property DrawTitleBox As Boolean
        Public ReadOnly Property Style As New ElementStyle
        Public ReadOnly Property StyleMouseDown As New ElementStyle
        Public ReadOnly Property StyleMouseOver As New ElementStyle
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Rendering

    Public Enum eOffice2007ColorScheme
        Blue
        Silver
        Black
    End Enum
    Public Enum eOffice2010ColorScheme
        Blue
        Silver
        Black
    End Enum
    Public Enum eWindows7ColorScheme
        Blue
    End Enum

End Namespace
