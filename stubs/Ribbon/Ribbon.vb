' Stand-in for the VSTO ribbon runtime (Microsoft.Office.Tools.Ribbon): the designer's ribbon, tabs,
' groups, buttons and separators as plain objects a host can lay out; the host raises Load and each
' button's Click.
Imports System.ComponentModel
Imports System.Drawing

Namespace Microsoft.Office.Tools.Ribbon

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControl
        Public Property Name As String
        Public Property Label As String
    End Class

    Public Class RibbonSeparator
        Inherits RibbonControl
    End Class

    Public Class RibbonButton
        Inherits RibbonControl
        Public Property ControlSize As Microsoft.Office.Core.RibbonControlSize
        Public Property Image As Image
        Public Property ShowImage As Boolean
        Public Event Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs)
        ''' <summary>Called by the host when the user clicks the button.</summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs)
        End Sub
    End Class

    Public Class RibbonGroup
        Inherits RibbonControl
        Public ReadOnly Property Items As New List(Of RibbonControl)
        Public Sub SuspendLayout()
        End Sub
        Public Sub ResumeLayout(ByVal performLayout As Boolean)
        End Sub
        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonTab
        Inherits RibbonGroup
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class OfficeRibbon
        Inherits Component
        Public Property Name As String
        ''' <summary>The Office window the ribbon belongs to, e.g. "Microsoft.Outlook.Explorer".</summary>
        Public Property RibbonType As String
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
        Public Event Load(ByVal sender As Object, ByVal e As RibbonUIEventArgs)
        ''' <summary>Called by the host once the ribbon is shown.</summary>
        Public Sub PerformLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs)
        End Sub
        Public Sub SuspendLayout()
        End Sub
        Public Sub ResumeLayout(ByVal performLayout As Boolean)
        End Sub
    End Class

    ''' <summary>The add-in's ribbons, found by type; per window the same set is returned.</summary>
    Public Class RibbonReadOnlyCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of OfficeRibbon)
        Public Sub New()
            MyBase.New(New List(Of OfficeRibbon))
        End Sub
        Protected Function GetRibbon(Of T As OfficeRibbon)() As T
            Return Items.OfType(Of T)().FirstOrDefault()
        End Function
        Protected Function GetRibbonContextCollection(Of T As RibbonReadOnlyCollection)(ByVal context As Object) As T
            Return CType(CObj(Me), T)
        End Function
    End Class

End Namespace
