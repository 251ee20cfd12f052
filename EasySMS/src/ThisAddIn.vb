Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' The add-in as its host loads it: the host hands over its Outlook Application, calls
''' ThisAddIn_Startup once and shows the ribbon CreateRibbonObjects gives.
''' </summary>
Public Class ThisAddIn
    Public ReadOnly Application As Outlook.Application

    Public Sub New(ByVal application As Outlook.Application)
        Me.Application = application
    End Sub

    Public Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As System.EventArgs)
        g_olApp = Application
        initialize()
    End Sub

    Public Function CreateRibbonObjects() As Microsoft.Office.Tools.Ribbon.OfficeRibbon()
        Return New Microsoft.Office.Tools.Ribbon.OfficeRibbon() {New RibbonXaddIn}
    End Function
End Class
