' Stand-in for Outlook loading the EasySMS add-in: opens the Outlook stand-in on a contacts file,
' starts ThisAddIn as Outlook's add-in runtime does, and shows the add-in's explorer ribbon in a
' window whose buttons raise each ribbon button's Click.
'   mono OutlookHost.exe [contacts file] [notes folder]      (bash run.sh outlook; needs a display,
'   e.g. Xvfb :99 and DISPLAY=:99). Contacts default to contacts.txt beside the exe, notes are
'   saved as text files under ~/.local/share/Outlook/Notes.
Imports System.IO
Imports Microsoft.Office.Tools.Ribbon

Module OutlookHost

    Sub Main(ByVal args() As String)
        ' As under Office's add-in runtime, the add-in runs in an application domain of its own,
        ' where no program is the entry assembly (so My.Application.Info describes the add-in).
        Dim domain As AppDomain = AppDomain.CreateDomain("EasySMS")
        domain.SetData("args", args)
        domain.DoCallBack(AddressOf Run)
    End Sub

    Sub Run()
        Dim args() As String = AppDomain.CurrentDomain.GetData("args")
        Dim contacts As String = If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "contacts.txt"))
        Dim notes As String = If(args.Length > 1, args(1), Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Outlook", "Notes"))
        Dim addin As New EasySMS.ThisAddIn(New Microsoft.Office.Interop.Outlook.Application(contacts, notes))
        Try
            addin.ThisAddIn_Startup(addin, EventArgs.Empty)
        Catch ex As Exception
            ' Outlook disables an add-in whose start-up fails.
            MessageBox.Show("The add-in EasySMS failed to start and is disabled: " & ex.Message, "Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Environment.Exit(1)
        End Try
        Application.Run(New ExplorerWindow(addin.CreateRibbonObjects()))
    End Sub

    ''' <summary>The explorer window: one page per ribbon tab, a box per group, a button per button.</summary>
    Class ExplorerWindow
        Inherits Form

        Public Sub New(ByVal ribbons() As OfficeRibbon)
            Text = "Contacts - Outlook"
            Size = New Size(1100, 200)
            Dim tabs As New TabControl With {.Dock = DockStyle.Top, .Height = 150}
            Controls.Add(tabs)
            For Each ribbon As OfficeRibbon In ribbons
                If ribbon.RibbonType <> "Microsoft.Outlook.Explorer" Then Continue For
                For Each tab As RibbonTab In ribbon.Tabs
                    Dim page As New TabPage(tab.Label)
                    Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False}
                    page.Controls.Add(bar)
                    tabs.TabPages.Add(page)
                    For Each group As RibbonGroup In tab.Groups
                        Dim box As New GroupBox With {.Text = group.Label}
                        Dim row As New FlowLayoutPanel With {.Location = New Point(4, 16), .WrapContents = False}
                        For Each item As RibbonControl In group.Items
                            row.Controls.Add(MakeControl(item))
                        Next
                        row.Size = row.PreferredSize
                        box.Size = New Size(row.Width + 8, row.Height + 20)
                        box.Controls.Add(row)
                        bar.Controls.Add(box)
                    Next
                Next
                AddHandler Shown, AddressOf ribbon.PerformLoad
            Next
        End Sub

        Private Function MakeControl(ByVal item As RibbonControl) As Control
            Dim button As RibbonButton = TryCast(item, RibbonButton)
            If button Is Nothing Then Return New Label With {.Width = 2, .Height = 80, .BorderStyle = BorderStyle.Fixed3D}
            Dim b As New Button With {.Text = button.Label.Trim, .Name = button.Name, .FlatStyle = FlatStyle.Flat}
            If button.ShowImage Then b.Image = button.Image
            If button.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge Then
                b.Size = New Size(96, 80)
                b.TextImageRelation = TextImageRelation.ImageAboveText
            End If
            AddHandler b.Click, Sub() button.PerformClick()
            Return b
        End Function
    End Class

End Module
