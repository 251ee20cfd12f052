''' <summary>
''' Shows the product name, version and the name and version of each loaded assembly, after
''' re-applying the ribbon colour table chosen in the shared globalSetting fields. Callers can push
''' extra text into LabelInfo through Info. The Magenta custom colour means no tint, so the plain
''' base scheme is applied.
''' </summary>
Public Class FormAbout
    WriteOnly Property Info() As Object
        Set(ByVal value As Object)
            LabelInfo.Text = value
        End Set
    End Property

    Private Sub FormAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
       ' Any failing step is skipped and the remaining steps still run, so a cast that fails below
       ' does not stop the labels from being filled.
       On Error Resume Next
       ModuleOutlook.Set_Theme()
       If TypeOf globalSetting.m_BaseColorScheme Is DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme Then
            ' With Magenta left as the colour, the scheme is applied without a custom colour.
            If (globalSetting.m_CoustomColour = Color.Magenta) Then
                DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(globalSetting.m_BaseColorScheme, DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme))
            Else
                DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(globalSetting.m_BaseColorScheme, DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme), globalSetting.m_CoustomColour)
            End If
        ElseIf TypeOf globalSetting.m_BaseColorScheme Is DevComponents.DotNetBar.Rendering.eOffice2010ColorScheme Then
            If (globalSetting.m_CoustomColour = Color.Magenta) Then
                DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(Me, CType(globalSetting.m_BaseColorScheme, DevComponents.DotNetBar.Rendering.eOffice2010ColorScheme))
            Else
                DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(CType(globalSetting.m_BaseColorScheme, DevComponents.DotNetBar.Rendering.eOffice2010ColorScheme), globalSetting.m_CoustomColour)
            End If
        Else
            ' Any scheme that is neither Office 2007 nor Office 2010 is cast to the Windows 7 type
            ' here.
            If (globalSetting.m_CoustomColour = Color.Magenta) Then
                DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(Me, CType(globalSetting.m_BaseColorScheme, DevComponents.DotNetBar.Rendering.eWindows7ColorScheme))
            Else
                DevComponents.DotNetBar.RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(CType(globalSetting.m_BaseColorScheme, DevComponents.DotNetBar.Rendering.eWindows7ColorScheme), globalSetting.m_CoustomColour)
            End If
        End If
        Me.Invalidate()
        Me.Text = "About " & My.Application.Info.ProductName
        LabelX1.Text = My.Application.Info.ProductName
        LabelX2.Text = My.Application.Info.Version.ToString
        LabelXModule.Text = ""
        If (My.Application.Info.LoadedAssemblies.Count > 0) Then
            For I As Integer = 0 To My.Application.Info.LoadedAssemblies.Count - 1
                ' Assemblies whose name is blank are left out.
                If (My.Application.Info.LoadedAssemblies.Item(I).GetName.Name.Trim.Length > 0) Then
                    LabelXModule.Text = LabelXModule.Text & vbNewLine & My.Application.Info.LoadedAssemblies.Item(I).GetName.Name & ", " & My.Application.Info.LoadedAssemblies.Item(I).GetName.Version.ToString
                End If
            Next
        End If
    End Sub
End Class
Public Module globalSetting
    ''' <summary>
    ''' Declared as Object so that it can hold a value of any of the three scheme types tested in
    ''' FormAbout_Load.
    ''' </summary>
    Public m_BaseColorScheme As Object = DevComponents.DotNetBar.Rendering.eOffice2010ColorScheme.Black
    Public m_CoustomColour As Color = Color.Magenta
End Module
