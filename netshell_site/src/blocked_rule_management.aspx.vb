' Lists blocked rules from the service configuration in a paged DataGrid and lets an administrator
' filter them by active state, open one for editing or delete one. Every handler fetches a fresh
' netshell_ds through module_global.service.get_config, refills the page's Netshell_dsX from it
' according to the drop-down selection, and rebinds the grid to its tblBlockedRule table. Deletion
' marks the row in the fetched copy through remove_rule, and set_config then writes the whole
' configuration back as XML. Page_Load checks administrator rights before any data is read, and
' each handler sends errors to error.aspx.
Imports System.Web.Security
Imports System.Web.UI.WebControls
Imports netshell_manager
Imports service.netshell

Partial Public Class blocked_rule_manager
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets the master page heading, signs out and redirects anyone who is not an administrator,
    ''' and binds the grid to every rule only on the first request; on postbacks the event handlers
    ''' below do the binding.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler

        ' FindControl returns Nothing when the master page has no such control, so the heading
        ' update is skipped instead of failing.
        Dim LabelHeading As Label = Page.Master.FindControl("LabelHeading")
        If Not IsNothing(LabelHeading) Then
            LabelHeading.Text = "NETSHELL MANAGER | BLOCKED RULE MANAGER"
            LabelHeading.ForeColor = System.Drawing.ColorTranslator.FromHtml("#C6D840")
        End If

        ' Response.Redirect ends the request, so a non-administrator never reaches the data
        ' loading below; the error handler has to let that abort through.
        If Not isAdministrator() Then
            FormsAuthentication.SignOut()
            Response.Redirect("login.aspx?message=Please login as netshell administrator&ReturnUrl=blocked_rule_management.aspx")
        End If

        ' The first request shows every rule, matching drop-down index 0; if get_config returns
        ' Nothing the grid stays unbound.
        If Not IsPostBack Then
            Dim ds As netshell_ds = module_global.service.get_config(netshell_user, netshell_password)
            If Not IsNothing(ds) Then
                ' Clearing first makes Netshell_dsX hold exactly the fetched configuration instead
                ' of a merge with whatever it held before.
                Netshell_dsX.Clear()
                Netshell_dsX.Merge(ds)

                DataGridService.DataSource = Netshell_dsX.tblBlockedRule
                ' Me.DataBind binds the whole page, the grid included, to the source just set.
                Me.DataBind()
            End If
        End If

        Exit Sub

ErrorHandler:
        ' Mono's On Error also takes the ThreadAbortException of a Response.Redirect above: end the response as the redirect meant.
        If TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Response.End()
        ' Any other error goes to error.aspx with its message and the current URL, both
        ' URL-encoded so that spaces or ampersands in them cannot break the query string.
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString))

    End Sub

    ''' <summary>
    ''' Rebuilds Netshell_dsX for the chosen filter: index 0 keeps every rule, index 1 copies only
    ''' rows whose is_rule_active is True, and any other index copies only rows where it is False.
    ''' ItemCommand and PageIndexChanged repeat the same filtering, so a change here has to be made
    ''' in all three places.
    ''' </summary>
    Private Sub DropDownList_Profile_Status_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropDownList_Profile_Status.SelectedIndexChanged
        On Error GoTo ErrorHandler

        If DropDownList_Profile_Status.SelectedIndex = 0 Then 'all rules
            Dim ds As netshell_ds = module_global.service.get_config(netshell_user, netshell_password)
            If Not IsNothing(ds) Then
                Netshell_dsX.Clear()
                Netshell_dsX.Merge(ds)
            End If

        ElseIf DropDownList_Profile_Status.SelectedIndex = 1 Then 'active rules
            ' Netshell_dsX is cleared before the fetch, so if get_config returns Nothing or the
            ' table is empty the grid shows no rows.
            Netshell_dsX.Clear()
            Dim ds As netshell_ds = module_global.service.get_config(netshell_user, netshell_password)
            If Not IsNothing(ds) AndAlso ds.tblBlockedRule.Rows.Count > 0 Then
                ' With three rules, i takes 0, 1 and 2; the Count > 0 check above skips the loop
                ' entirely for an empty table.
                For i As Long = 0 To ds.tblBlockedRule.Rows.Count - 1
                    Dim row As netshell_ds.tblBlockedRuleRow = ds.tblBlockedRule.Rows(i)
                    If Not IsNothing(row) AndAlso row.is_rule_active = True Then
                        ' A row that belongs to one DataTable cannot be added to another, so a new
                        ' row is created from the target table and filled by copying ItemArray.
                        Dim newRow As netshell_ds.tblBlockedRuleRow = Netshell_dsX.tblBlockedRule.NewtblBlockedRuleRow
                        newRow.ItemArray = row.ItemArray
                        Netshell_dsX.tblBlockedRule.Rows.Add(newRow)
                    End If
                Next
            End If

        Else 'In-active rules
            Netshell_dsX.Clear()
            Dim ds As netshell_ds = module_global.service.get_config(netshell_user, netshell_password)
            If Not IsNothing(ds) AndAlso ds.tblBlockedRule.Rows.Count > 0 Then
                For i As Long = 0 To ds.tblBlockedRule.Rows.Count - 1
                    Dim row As netshell_ds.tblBlockedRuleRow = ds.tblBlockedRule.Rows(i)
                    If Not IsNothing(row) AndAlso row.is_rule_active = False Then
                        Dim newRow As netshell_ds.tblBlockedRuleRow = Netshell_dsX.tblBlockedRule.NewtblBlockedRuleRow
                        newRow.ItemArray = row.ItemArray
                        Netshell_dsX.tblBlockedRule.Rows.Add(newRow)
                    End If
                Next
            End If

        End If

        'Reset Current page Index
        DataGridService.CurrentPageIndex = 0

        ' Binding after the reset shows the first page of the new list; the old index could point
        ' past the last page of a shorter filtered list, which the DataGrid rejects.
        DataGridService.DataSource = Netshell_dsX.tblBlockedRule
        Me.DataBind()

        Exit Sub

ErrorHandler:
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString))

    End Sub

    ''' <summary>
    ''' Handles grid row commands, with e.CommandArgument as the rule key. "edit" redirects to
    ''' blocked_rule.aspx with that key, and "remove" deletes the rule from a freshly fetched
    ''' configuration, saves it and returns to page 0. In both cases the grid is then rebuilt under
    ''' the current filter.
    ''' </summary>
    Private Sub ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGridService.ItemCommand
        On Error GoTo ErrorHandler

        If DropDownList_Profile_Status.SelectedIndex = 0 Then 'all rules
            Dim ds As netshell_ds = module_global.service.get_config(netshell_user, netshell_password)
            If Not IsNothing(ds) Then
                If e.CommandName = "edit" Then
                    ' Redirect ends the request, so for "edit" nothing after this line runs.
                    Response.Redirect("blocked_rule.aspx?key=" + e.CommandArgument)

                ElseIf e.CommandName = "remove" Then

                    'Delete the row
                    remove_rule(e.CommandArgument, ds)
                    ' The whole configuration is sent back as XML; GetXml leaves out rows marked
                    ' Deleted, so the removed rule is absent from what is saved.
                    module_global.service.set_config(netshell_user, netshell_password, ds.GetXml)

                    ' The list has just lost a row, so the previous page may no longer exist.
                    DataGridService.CurrentPageIndex = 0

                End If

                ' In this branch the grid shows the locally edited ds, with no second get_config
                ' call.
                Netshell_dsX.Clear()
                Netshell_dsX.Merge(ds)
            End If

        ElseIf DropDownList_Profile_Status.SelectedIndex = 1 Then 'active rules
            Dim ds As netshell_ds = module_global.service.get_config(netshell_user, netshell_password)
            If Not IsNothing(ds) Then
                If e.CommandName = "edit" Then
                    Response.Redirect("blocked_rule.aspx?key=" + e.CommandArgument)

                ElseIf e.CommandName = "remove" Then

                    'Delete the row
                    remove_rule(e.CommandArgument, ds)
                    module_global.service.set_config(netshell_user, netshell_password, ds.GetXml)

                    DataGridService.CurrentPageIndex = 0

                End If

                Netshell_dsX.Clear()
                ' The configuration is fetched again after the save, so the filtered list reflects
                ' what the service now holds.
                ds = module_global.service.get_config(netshell_user, netshell_password)
                If Not IsNothing(ds) AndAlso ds.tblBlockedRule.Rows.Count > 0 Then
                    For i As Long = 0 To ds.tblBlockedRule.Rows.Count - 1
                        Dim row As netshell_ds.tblBlockedRuleRow = ds.tblBlockedRule.Rows(i)
                        If Not IsNothing(row) AndAlso row.is_rule_active = True Then
                            Dim newRow As netshell_ds.tblBlockedRuleRow = Netshell_dsX.tblBlockedRule.NewtblBlockedRuleRow
                            newRow.ItemArray = row.ItemArray
                            Netshell_dsX.tblBlockedRule.Rows.Add(newRow)
                        End If
                    Next
                End If
            End If
        Else
            Dim ds As netshell_ds = module_global.service.get_config(netshell_user, netshell_password)
            If Not IsNothing(ds) Then
                If e.CommandName = "edit" Then
                    Response.Redirect("blocked_rule.aspx?key=" + e.CommandArgument)

                ElseIf e.CommandName = "remove" Then

                    'Delete the row
                    remove_rule(e.CommandArgument, ds)
                    module_global.service.set_config(netshell_user, netshell_password, ds.GetXml)

                    DataGridService.CurrentPageIndex = 0

                End If

                Netshell_dsX.Clear()
                ds = module_global.service.get_config(netshell_user, netshell_password)
                If Not IsNothing(ds) AndAlso ds.tblBlockedRule.Rows.Count > 0 Then
                    For i As Long = 0 To ds.tblBlockedRule.Rows.Count - 1
                        Dim row As netshell_ds.tblBlockedRuleRow = ds.tblBlockedRule.Rows(i)
                        If Not IsNothing(row) AndAlso row.is_rule_active = False Then
                            Dim newRow As netshell_ds.tblBlockedRuleRow = Netshell_dsX.tblBlockedRule.NewtblBlockedRuleRow
                            newRow.ItemArray = row.ItemArray
                            Netshell_dsX.tblBlockedRule.Rows.Add(newRow)
                        End If
                    Next
                End If
            End If

        End If

        ' Every branch ends here, so the grid is rebound even for commands other than "edit" and
        ' "remove".
        DataGridService.DataSource = Netshell_dsX.tblBlockedRule
        Me.DataBind()

        Exit Sub

ErrorHandler:
        ' Mono's On Error also takes the ThreadAbortException of a Response.Redirect above: end the response as the redirect meant.
        If TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then Response.End()
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString))

    End Sub

    ''' <summary>
    ''' Refills Netshell_dsX with the same filter as the drop-down handler, then moves the grid to
    ''' e.NewPageIndex before binding.
    ''' </summary>
    Private Sub PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGridService.PageIndexChanged
        On Error GoTo ErrorHandler

        If DropDownList_Profile_Status.SelectedIndex = 0 Then 'all rules
            Dim ds As netshell_ds = module_global.service.get_config(netshell_user, netshell_password)
            If Not IsNothing(ds) Then
                Netshell_dsX.Clear()
                Netshell_dsX.Merge(ds)
            End If

        ElseIf DropDownList_Profile_Status.SelectedIndex = 1 Then 'active rules
            Netshell_dsX.Clear()
            Dim ds As netshell_ds = module_global.service.get_config(netshell_user, netshell_password)
            If Not IsNothing(ds) AndAlso ds.tblBlockedRule.Rows.Count > 0 Then
                For i As Long = 0 To ds.tblBlockedRule.Rows.Count - 1
                    Dim row As netshell_ds.tblBlockedRuleRow = ds.tblBlockedRule.Rows(i)
                    If Not IsNothing(row) AndAlso row.is_rule_active = True Then
                        Dim newRow As netshell_ds.tblBlockedRuleRow = Netshell_dsX.tblBlockedRule.NewtblBlockedRuleRow
                        newRow.ItemArray = row.ItemArray
                        Netshell_dsX.tblBlockedRule.Rows.Add(newRow)
                    End If
                Next
            End If

        Else 'In-active rules
            Netshell_dsX.Clear()
            Dim ds As netshell_ds = module_global.service.get_config(netshell_user, netshell_password)
            If Not IsNothing(ds) AndAlso ds.tblBlockedRule.Rows.Count > 0 Then
                For i As Long = 0 To ds.tblBlockedRule.Rows.Count - 1
                    Dim row As netshell_ds.tblBlockedRuleRow = ds.tblBlockedRule.Rows(i)
                    If Not IsNothing(row) AndAlso row.is_rule_active = False Then
                        Dim newRow As netshell_ds.tblBlockedRuleRow = Netshell_dsX.tblBlockedRule.NewtblBlockedRuleRow
                        newRow.ItemArray = row.ItemArray
                        Netshell_dsX.tblBlockedRule.Rows.Add(newRow)
                    End If
                Next
            End If

        End If

        DataGridService.DataSource = Netshell_dsX.tblBlockedRule
        ' The index must be set before Me.DataBind, which renders only that page's rows; with a
        ' page size of 10, NewPageIndex 2 shows rows 21 to 30.
        DataGridService.CurrentPageIndex = e.NewPageIndex

        Me.DataBind()

        Exit Sub

ErrorHandler:
        Response.Redirect("error.aspx?description=" & Server.UrlEncode(Err.Description) & "&url=" & Server.UrlEncode(Request.Url.ToString))

    End Sub

    ''' <summary>
    ''' Marks the row whose id equals key as Deleted in the given ds, which takes effect only when
    ''' the caller saves ds. A key with no matching row leaves ds unchanged and still returns True.
    ''' An error jumps to the handler, and the function then ends with its default result, False.
    ''' </summary>
    Public Function remove_rule(ByVal key As String, ByVal ds As netshell_ds) As Boolean
        On Error GoTo ErrorHandler

        Dim row As netshell_ds.tblBlockedRuleRow
        row = ds.tblBlockedRule.FindByid(key)
        If Not IsNothing(row) Then
            row.Delete()
        End If

        Return True

ErrorHandler:

    End Function

    ''' <summary>
    ''' Passes the fixed key "new" to blocked_rule.aspx instead of a rule id.
    ''' </summary>
    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Response.Redirect("blocked_rule.aspx?key=new")
    End Sub
End Class
