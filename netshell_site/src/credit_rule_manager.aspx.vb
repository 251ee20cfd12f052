Imports System.Web
Imports System.Web.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Web.Security

Partial Class credit_rule_manager
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Netshell_dsX = New service.netshell.netshell_ds
        CType(Me.Netshell_dsX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Netshell_dsX.DataSetName = "netshell_ds"
        Me.Netshell_dsX.Locale = New System.Globalization.CultureInfo("en-US")
        CType(Me.Netshell_dsX, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    ''' <summary>
    ''' Page_Init runs InitializeComponent, so Netshell_dsX exists before Page_Load and the grid
    ''' handlers touch it. Each request builds a fresh, empty dataset, so every handler below must
    ''' refill it from the service before binding.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Sets the master heading, sends non-administrators to the login page, and on the first load
    ''' fills the grid with every credit rule from get_config. On postbacks it binds nothing; the
    ''' dropdown and grid handlers reload and rebind the data themselves.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler  'Activating error handler
        ' FindControl returns Nothing when the master page has no LabelHeading, and the check then
        ' skips the styling instead of failing.
        Dim Label As Label = CType(Page.Master.FindControl("LabelHeading"), Label)
        If Not IsNothing(Label) Then
            Label.Text = "NETSHELL MANAGER | CREDIT RULE MANAGER"
            Label.ForeColor = ColorTranslator.FromHtml("#C6D840")
        End If

        '----------------------------------------------------------------
        'seteamos las credenciales del admin
        '----------------------------------------------------------------
        If Not netshell_manager.module_global.isAdministrator Then
            ' SignOut clears the forms ticket before redirecting, and ReturnUrl brings the
            ' administrator back to this page after a successful login.
            FormsAuthentication.SignOut()
            Response.Redirect("login.aspx?message=Please login as netshell administrator&ReturnUrl=credit_rule_manager.aspx")
        End If

        ' The first load applies no filter, which matches dropdown index 0 (all rules).
        If Not IsPostBack Then
            Dim ds As service.netshell.netshell_ds = netshell_manager.module_global.service.get_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
            If Not IsNothing(ds) Then
                ' Clear before Merge, so the local copy holds only the rows just returned by the
                ' service.
                Netshell_dsX.Clear()
                Netshell_dsX.Merge(ds)
                Me.DataGridService.DataSource = Netshell_dsX.tblCreditRule
                ' Me.DataBind binds the whole page, the grid included, to the table set as its
                ' DataSource.
                Me.DataBind()
            End If
        End If
        Exit Sub
ErrorHandler:
        ' Mono's On Error also takes the ThreadAbortException of a Response.Redirect above: end the response as the redirect meant.
        If TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Response.End()
        ' Any other error goes to error.aspx with the message and the current URL. Both are
        ' URL-encoded so characters such as &, ? and spaces don't break the query string.
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString))
    End Sub

    ''' <summary>
    ''' Rebuilds the grid list from a fresh get_config, chosen by dropdown index: 0 keeps all rules,
    ''' 1 keeps rules whose is_rule_active is True, and any other index keeps the rest. For example,
    ''' 5 rules with 3 active give 5, 3 and 2 rows.
    ''' </summary>
    Private Sub DropDownList_Profile_Status_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropDownList_Profile_Status.SelectedIndexChanged
        On Error GoTo ErrorHandler  'Activating error handler

        'cargamos la conf completa
        If Me.DropDownList_Profile_Status.SelectedIndex = 0 Then
            Dim ds As service.netshell.netshell_ds = netshell_manager.module_global.service.get_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
            If Not IsNothing(ds) Then
                Netshell_dsX.Clear()
                Netshell_dsX.Merge(ds)
            End If
            'filtramos solo los perfiles activos
        ElseIf Me.DropDownList_Profile_Status.SelectedIndex = 1 Then
            ' Cleared before the fetch, so if get_config returns Nothing the grid binds to an
            ' empty table.
            Netshell_dsX.Clear()
            Dim ds As service.netshell.netshell_ds = netshell_manager.module_global.service.get_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
            If Not IsNothing(ds) Then
                If ds.tblCreditRule.Rows.Count > 0 Then
                    ' Each matching row is copied value by value into a new row of the local
                    ' table. A DataRow belongs to one table, so adding rowD itself to Netshell_dsX
                    ' would throw.
                    For i As Long = 0 To ds.tblCreditRule.Rows.Count - 1
                        Dim rowD As service.netshell.netshell_ds.tblCreditRuleRow = ds.tblCreditRule.Rows(i)
                        If Not IsNothing(rowD) Then
                            If rowD.is_rule_active = True Then
                                Dim row As service.netshell.netshell_ds.tblCreditRuleRow = Netshell_dsX.tblCreditRule.NewtblCreditRuleRow
                                row.ItemArray = rowD.ItemArray
                                Netshell_dsX.tblCreditRule.Rows.Add(row)
                            End If
                        End If
                    Next i
                End If
            End If

            'filtramos solo los perfiles desactivados
        Else
            ' Same copy loop as above, keeping only rules whose is_rule_active is False.
            Netshell_dsX.Clear()
            Dim ds As service.netshell.netshell_ds = netshell_manager.module_global.service.get_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
            If Not IsNothing(ds) Then
                If ds.tblCreditRule.Rows.Count > 0 Then
                    For i As Long = 0 To ds.tblCreditRule.Rows.Count - 1
                        Dim rowD As service.netshell.netshell_ds.tblCreditRuleRow = ds.tblCreditRule.Rows(i)
                        If Not IsNothing(rowD) Then
                            If rowD.is_rule_active = False Then
                                Dim row As service.netshell.netshell_ds.tblCreditRuleRow = Netshell_dsX.tblCreditRule.NewtblCreditRuleRow
                                row.ItemArray = rowD.ItemArray
                                Netshell_dsX.tblCreditRule.Rows.Add(row)
                            End If
                        End If
                    Next
                End If
            End If
        End If

        ' The filtered list can have fewer pages than the old one. Going back to page 0 keeps the
        ' DataGrid from binding with a page index past its new page count.
        Me.DataGridService.CurrentPageIndex = 0
        Me.DataGridService.DataSource = Netshell_dsX.tblCreditRule
        Me.DataBind()
        Exit Sub
ErrorHandler:
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString))
    End Sub

    ''' <summary>
    ''' Handles the grid's row buttons. "edit" redirects to credit_rule.aspx with the row's key.
    ''' "remove" deletes the rule from a freshly fetched config, saves the whole config back with
    ''' set_config, and rebuilds the list for the current filter. Any other command just rebinds the
    ''' list.
    ''' </summary>
    Private Sub ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGridService.ItemCommand
        On Error GoTo ErrorHandler  'Activating error handler

        If Me.DropDownList_Profile_Status.SelectedIndex = 0 Then
            Dim ds As service.netshell.netshell_ds = netshell_manager.module_global.service.get_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
            If Not IsNothing(ds) Then
                If e.CommandName = "edit" Then
                    ' Response.Redirect ends the request with a ThreadAbortException, which jumps
                    ' to ErrorHandler below, so the rebinding after this branch is not reached.
                    Response.Redirect("credit_rule.aspx?key=" + e.CommandArgument)
                ElseIf e.CommandName = "remove" Then
                    ' remove_rule only marks the row as deleted inside ds. The change takes effect
                    ' only when ds.GetXml, which leaves out deleted rows, is sent back through
                    ' set_config.
                    remove_rule(e.CommandArgument, ds)
                    netshell_manager.module_global.service.set_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password), ds.GetXml)
                    ' Removing a row can shorten the list by a page, so paging restarts at the
                    ' first page.
                    Me.DataGridService.CurrentPageIndex = 0
                End If
                ' With no filter, the dataset just edited is merged directly instead of fetching
                ' the config again.
                Netshell_dsX.Clear()
                Netshell_dsX.Merge(ds)
            End If
        ElseIf Me.DropDownList_Profile_Status.SelectedIndex = 1 Then
            Dim ds As service.netshell.netshell_ds = netshell_manager.module_global.service.get_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
            If Not IsNothing(ds) Then
                If e.CommandName = "edit" Then
                    Response.Redirect("credit_rule.aspx?key=" + e.CommandArgument)
                ElseIf e.CommandName = "remove" Then
                    remove_rule(e.CommandArgument, ds)
                    netshell_manager.module_global.service.set_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password), ds.GetXml)
                    Me.DataGridService.CurrentPageIndex = 0
                End If
                Netshell_dsX.Clear()
                ' The config is fetched again after saving, so the active-only list is built from
                ' what the service now holds.
                ds = netshell_manager.module_global.service.get_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
                If Not IsNothing(ds) Then
                    If ds.tblCreditRule.Rows.Count > 0 Then
                        For i As Long = 0 To ds.tblCreditRule.Rows.Count - 1
                            Dim rowD As service.netshell.netshell_ds.tblCreditRuleRow = ds.tblCreditRule.Rows(i)
                            If Not IsNothing(rowD) Then
                                If rowD.is_rule_active = True Then
                                    Dim row As service.netshell.netshell_ds.tblCreditRuleRow = Netshell_dsX.tblCreditRule.NewtblCreditRuleRow
                                    row.ItemArray = rowD.ItemArray
                                    Netshell_dsX.tblCreditRule.Rows.Add(row)
                                End If
                            End If

                        Next
                    End If
                End If
            End If
        Else
            Dim ds As service.netshell.netshell_ds = netshell_manager.module_global.service.get_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
            If Not IsNothing(ds) Then
                If e.CommandName = "edit" Then
                    Response.Redirect("credit_rule.aspx?key=" + e.CommandArgument)
                ElseIf e.CommandName = "remove" Then
                    remove_rule(e.CommandArgument, ds)
                    netshell_manager.module_global.service.set_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password), ds.GetXml)
                    Me.DataGridService.CurrentPageIndex = 0
                End If
                Netshell_dsX.Clear()
                ' Same refetch and copy as the active branch, keeping only rules whose
                ' is_rule_active is False.
                ds = netshell_manager.module_global.service.get_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
                If Not IsNothing(ds) Then
                    If ds.tblCreditRule.Rows.Count > 0 Then
                        For i As Long = 0 To ds.tblCreditRule.Rows.Count - 1
                            Dim rowD As service.netshell.netshell_ds.tblCreditRuleRow = ds.tblCreditRule.Rows(i)
                            If Not IsNothing(rowD) Then
                                If rowD.is_rule_active = False Then
                                    Dim row As service.netshell.netshell_ds.tblCreditRuleRow = Netshell_dsX.tblCreditRule.NewtblCreditRuleRow
                                    row.ItemArray = rowD.ItemArray
                                    Netshell_dsX.tblCreditRule.Rows.Add(row)
                                End If
                            End If

                        Next
                    End If
                End If
            End If
        End If

        ' Runs for each dropdown index once the branch has refilled Netshell_dsX.
        Me.DataGridService.DataSource = Netshell_dsX.tblCreditRule
        Me.DataBind()
        Exit Sub
ErrorHandler:
        ' Mono's On Error also takes the ThreadAbortException of a Response.Redirect above: end the response as the redirect meant.
        If TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Response.End()
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString))
    End Sub

    ''' <summary>
    ''' Rows are not kept between postbacks, so this rebuilds the same filtered list as the dropdown
    ''' handler, then shows the requested page. For example, with 25 rows and a page size of 10,
    ''' clicking the third page gives NewPageIndex 2, which shows rows 21 to 25.
    ''' </summary>
    Private Sub PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGridService.PageIndexChanged
        On Error GoTo ErrorHandler  'Activating error handler

        If Me.DropDownList_Profile_Status.SelectedIndex = 0 Then
            Dim ds As service.netshell.netshell_ds = netshell_manager.module_global.service.get_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
            If Not IsNothing(ds) Then
                Netshell_dsX.Clear()
                Netshell_dsX.Merge(ds)
            End If
        ElseIf Me.DropDownList_Profile_Status.SelectedIndex = 1 Then
            Netshell_dsX.Clear()
            Dim ds As service.netshell.netshell_ds = netshell_manager.module_global.service.get_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
            If Not IsNothing(ds) Then
                If ds.tblCreditRule.Rows.Count > 0 Then
                    For i As Long = 0 To ds.tblCreditRule.Rows.Count - 1
                        Dim rowD As service.netshell.netshell_ds.tblCreditRuleRow = ds.tblCreditRule.Rows(i)
                        If Not IsNothing(rowD) Then
                            If rowD.is_rule_active = True Then
                                Dim row As service.netshell.netshell_ds.tblCreditRuleRow = Netshell_dsX.tblCreditRule.NewtblCreditRuleRow
                                row.ItemArray = rowD.ItemArray
                                Netshell_dsX.tblCreditRule.Rows.Add(row)
                            End If
                        End If
                    Next i
                End If
            End If
        Else
            Netshell_dsX.Clear()
            Dim ds As service.netshell.netshell_ds = netshell_manager.module_global.service.get_config(CStr(netshell_manager.module_global.netshell_user), CStr(netshell_manager.module_global.netshell_password))
            If Not IsNothing(ds) Then
                If ds.tblCreditRule.Rows.Count > 0 Then
                    For i As Long = 0 To ds.tblCreditRule.Rows.Count - 1
                        Dim rowD As service.netshell.netshell_ds.tblCreditRuleRow = ds.tblCreditRule.Rows(i)
                        If Not IsNothing(rowD) Then
                            If rowD.is_rule_active = False Then
                                Dim row As service.netshell.netshell_ds.tblCreditRuleRow = Netshell_dsX.tblCreditRule.NewtblCreditRuleRow
                                row.ItemArray = rowD.ItemArray
                                Netshell_dsX.tblCreditRule.Rows.Add(row)
                            End If
                        End If
                    Next
                End If
            End If
        End If

        Me.DataGridService.DataSource = Netshell_dsX.tblCreditRule
        ' The index must be set before DataBind so the bind renders the requested page and not the
        ' previous one.
        Me.DataGridService.CurrentPageIndex = e.NewPageIndex
        Me.DataBind()
        Exit Sub
ErrorHandler:
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString))
    End Sub

    ''' <summary>
    ''' Looks up the rule by its primary key and marks it deleted in the passed dataset only; saving
    ''' is left to the caller. An unknown key leaves ds unchanged and still returns True. The
    ''' callers ignore the result.
    ''' </summary>
    Function remove_rule(ByVal key As String, ByVal ds As service.netshell.netshell_ds) As Boolean
        On Error GoTo ErrorHandler  'Activating error handler

        Dim row As service.netshell.netshell_ds.tblCreditRuleRow = ds.tblCreditRule.FindByid(key)
        If Not IsNothing(row) Then
            ' After Delete the row no longer appears in the XML that ds.GetXml produces for
            ' set_config.
            row.Delete()
        End If
        Return True
' Any error lands here and leaves the function with its default return value, False.
ErrorHandler:
    End Function

    Protected Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Opens the rule editor with key=new in place of an existing rule's id.
        Response.Redirect("credit_rule.aspx?key=new")
    End Sub
End Class
