Partial Class RibbonXaddIn
    Inherits Microsoft.Office.Tools.Ribbon.OfficeRibbon

    <System.Diagnostics.DebuggerNonUserCode()> _
   Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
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

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabEasySMS = New Microsoft.Office.Tools.Ribbon.RibbonTab
        Me.GroupDashboard = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.ButtonNew = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.ButtonReceiveSMS = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.ButtonGetReport = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.Separator2 = New Microsoft.Office.Tools.Ribbon.RibbonSeparator
        Me.ButtonSetting = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.ButtonAccountBalance = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.ButtonChangePassword = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.GroupHelp = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.ButtonReadme = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.Separator1 = New Microsoft.Office.Tools.Ribbon.RibbonSeparator
        Me.ButtonUser_Guide = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.ButtonAboutEasySMS = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.TabEasySMS.SuspendLayout()
        Me.GroupDashboard.SuspendLayout()
        Me.GroupHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabEasySMS
        '
        Me.TabEasySMS.Groups.Add(Me.GroupDashboard)
        Me.TabEasySMS.Groups.Add(Me.GroupHelp)
        Me.TabEasySMS.Label = "EasySMS"
        Me.TabEasySMS.Name = "TabEasySMS"
        '
        'GroupDashboard
        '
        Me.GroupDashboard.Items.Add(Me.ButtonNew)
        Me.GroupDashboard.Items.Add(Me.ButtonReceiveSMS)
        Me.GroupDashboard.Items.Add(Me.ButtonGetReport)
        Me.GroupDashboard.Items.Add(Me.Separator2)
        Me.GroupDashboard.Items.Add(Me.ButtonSetting)
        Me.GroupDashboard.Items.Add(Me.ButtonAccountBalance)
        Me.GroupDashboard.Items.Add(Me.ButtonChangePassword)
        Me.GroupDashboard.Label = "Dashboard"
        Me.GroupDashboard.Name = "GroupDashboard"
        '
        'ButtonNew
        '
        Me.ButtonNew.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonNew.Image = My.Resources.mail
        Me.ButtonNew.Label = " New SMS"
        Me.ButtonNew.Name = "ButtonNew"
        Me.ButtonNew.ShowImage = True
        '
        'ButtonReceiveSMS
        '
        Me.ButtonReceiveSMS.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonReceiveSMS.Image = My.Resources.iMobileTool_SMS_Backup_128619
        Me.ButtonReceiveSMS.Label = " Receive SMS"
        Me.ButtonReceiveSMS.Name = "ButtonReceiveSMS"
        Me.ButtonReceiveSMS.ShowImage = True
        '
        'ButtonGetReport
        '
        Me.ButtonGetReport.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonGetReport.Image = My.Resources.hotplug
        Me.ButtonGetReport.Label = "Get Reports"
        Me.ButtonGetReport.Name = "ButtonGetReport"
        Me.ButtonGetReport.ShowImage = True
        '
        'Separator2
        '
        Me.Separator2.Name = "Separator2"
        '
        'ButtonSetting
        '
        Me.ButtonSetting.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonSetting.Image = My.Resources.Settings
        Me.ButtonSetting.Label = "Account Setting"
        Me.ButtonSetting.Name = "ButtonSetting"
        Me.ButtonSetting.ShowImage = True
        '
        'ButtonAccountBalance
        '
        Me.ButtonAccountBalance.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonAccountBalance.Image = My.Resources.batfile
        Me.ButtonAccountBalance.Label = "Account Balance"
        Me.ButtonAccountBalance.Name = "ButtonAccountBalance"
        Me.ButtonAccountBalance.ShowImage = True
        '
        'ButtonChangePassword
        '
        Me.ButtonChangePassword.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonChangePassword.Image = My.Resources.Keys
        Me.ButtonChangePassword.Label = "Change Password"
        Me.ButtonChangePassword.Name = "ButtonChangePassword"
        Me.ButtonChangePassword.ShowImage = True
        '
        'GroupHelp
        '
        Me.GroupHelp.Items.Add(Me.ButtonReadme)
        Me.GroupHelp.Items.Add(Me.Separator1)
        Me.GroupHelp.Items.Add(Me.ButtonUser_Guide)
        Me.GroupHelp.Items.Add(Me.ButtonAboutEasySMS)
        Me.GroupHelp.Label = "Help"
        Me.GroupHelp.Name = "GroupHelp"
        '
        'ButtonReadme
        '
        Me.ButtonReadme.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonReadme.Image = My.Resources.textdoc
        Me.ButtonReadme.Label = "Readme"
        Me.ButtonReadme.Name = "ButtonReadme"
        Me.ButtonReadme.ShowImage = True
        '
        'Separator1
        '
        Me.Separator1.Name = "Separator1"
        '
        'ButtonUser_Guide
        '
        Me.ButtonUser_Guide.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonUser_Guide.Image = My.Resources.help
        Me.ButtonUser_Guide.Label = " User's Guide"
        Me.ButtonUser_Guide.Name = "ButtonUser_Guide"
        Me.ButtonUser_Guide.ShowImage = True
        '
        'ButtonAboutEasySMS
        '
        Me.ButtonAboutEasySMS.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonAboutEasySMS.Image = My.Resources.standard_active
        Me.ButtonAboutEasySMS.Label = "About EasySMS"
        Me.ButtonAboutEasySMS.Name = "ButtonAboutEasySMS"
        Me.ButtonAboutEasySMS.ShowImage = True
        '
        'RibbonXaddIn
        '
        Me.Name = "RibbonXaddIn"
        Me.RibbonType = "Microsoft.Outlook.Explorer"
        Me.Tabs.Add(Me.TabEasySMS)
        Me.TabEasySMS.ResumeLayout(False)
        Me.TabEasySMS.PerformLayout()
        Me.GroupDashboard.ResumeLayout(False)
        Me.GroupDashboard.PerformLayout()
        Me.GroupHelp.ResumeLayout(False)
        Me.GroupHelp.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabEasySMS As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents GroupDashboard As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ButtonNew As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonReceiveSMS As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonGetReport As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents GroupHelp As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ButtonReadme As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonUser_Guide As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonAboutEasySMS As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Separator2 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents Separator1 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents ButtonSetting As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonAccountBalance As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonChangePassword As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class

<System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
<System.Diagnostics.DebuggerNonUserCode()> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonReadOnlyCollection

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property RibbonXaddIn() As RibbonXaddIn
        Get
            Return Me.GetRibbon(Of RibbonXaddIn)()
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(inspector)
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(explorer)
        End Get
    End Property
End Class
