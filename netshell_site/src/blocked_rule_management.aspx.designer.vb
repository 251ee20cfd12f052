Partial Public Class blocked_rule_manager

    '''<summary>
    '''Label1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DropDownList_Profile_Status control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DropDownList_Profile_Status As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LinkButton1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''DataGridService control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DataGridService As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''InitializeComponent method.
    '''</summary>
    '''<remarks>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</remarks>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Netshell_dsX = New service.netshell.netshell_ds
        CType(Me.Netshell_dsX, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Netshell_dsX
        '
        Me.Netshell_dsX.DataSetName = "netshell_ds"
        Me.Netshell_dsX.Locale = New System.Globalization.CultureInfo("en-US")
        CType(Me.Netshell_dsX, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    '''<summary>
    '''Netshell_dsX control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Netshell_dsX As Global.service.netshell.netshell_ds
End Class
