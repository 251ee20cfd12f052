' Shows the groups held by a remote settings service in a paged grid and lets a web administrator
' filter, edit or remove them. Every request first checks that the user is a web administrator.
' Each handler then fetches the whole settings dataset through ServiceGx.getSetting, copies the
' tbl_group rows into the page's ServiceDs and binds DataGridService. The dropdown, grid command
' and paging handlers filter those rows by DropDownListGroupType; the first load shows every group
' unfiltered. Removal deletes the row from a fresh copy and sends that copy back with
' updateSetting before the grid is rebuilt.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Guid
Imports imrs.engine
Imports System.Web.HttpServerUtility
Imports System.DateTime
Imports messageProtocol
Imports Microsoft.VisualBasic
Partial Class group_manager
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ServiceDs = New imrs.engine.ds_service


    End Sub
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Users who are not signed in, or are signed in but not web administrators, are sent to
        ' the login page with a return URL. Response.Redirect ends the response, so nothing below
        ' runs for them.
        If User.Identity.IsAuthenticated Then
            If Not is_web_admin(User.Identity.Name) Then
                Response.Redirect("login.aspx?message=" & "Please login as web administrator" & "&ReturnUrl=" & "group_manager.aspx")
            End If
        Else
            Response.Redirect("login.aspx?message=" & "Please login as web administrator" & "&ReturnUrl=" & "group_manager.aspx")
        End If
        '======================================
        If Not IsPostBack() Then


            '==========================================================================
            Dim serviceGx As New netshell_manager.ServiceGx
            ' Merge copies the service's tables into ServiceDs. The first load binds all of
            ' tbl_group, whatever the dropdown shows.
            Me.ServiceDs.Merge(serviceGx.getSetting(service_user, service_password, service_key(service_user)))
            Me.DataGridService.DataSource = Me.ServiceDs.Tables("tbl_group")
            Me.DataBind()
            '==========================================================================
        End If
    End Sub

    Private Sub DropDownListGroupType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropDownListGroupType.SelectedIndexChanged


        '=======================================================================================
        Dim serviceGx As New netshell_manager.ServiceGx
        Dim copyDs As New imrs.engine.ds_service
        ' ServiceDs is emptied so the filtered rows below replace any existing ones rather than
        ' adding to them.
        Me.ServiceDs.Clear()
        copyDs.Merge(serviceGx.getSetting(service_user, service_password, service_key(service_user)))
        If Not IsNothing(copyDs) AndAlso copyDs.tbl_group.Rows.Count > 0 Then
            For i As Integer = 0 To copyDs.tbl_group.Rows.Count - 1
                Dim dr As imrs.engine.ds_service.tbl_groupRow = copyDs.tbl_group.Rows(i)
                Dim drClone As imrs.engine.ds_service.tbl_groupRow
                ' With no selection, or "All", every row is copied. Otherwise only rows whose
                ' group_type equals the selected Value exactly are copied (case-sensitive). For
                ' example, Value "X" keeps a row typed "X" but not one typed "x".
                If Me.DropDownListGroupType.SelectedIndex > -1 Then
                    If Me.DropDownListGroupType.SelectedItem.Value.Equals("All") Then

                        ' A row belongs to one table, so a new ServiceDs row is made and filled
                        ' from ItemArray instead of adding dr itself.
                        drClone = Me.ServiceDs.tbl_group.Newtbl_groupRow
                        drClone.ItemArray = dr.ItemArray
                        Me.ServiceDs.tbl_group.Addtbl_groupRow(drClone)
                    Else
                        If dr.group_type.Equals(Me.DropDownListGroupType.SelectedItem.Value) Then
                            drClone = Me.ServiceDs.tbl_group.Newtbl_groupRow
                            drClone.ItemArray = dr.ItemArray
                            Me.ServiceDs.tbl_group.Addtbl_groupRow(drClone)
                        End If
                    End If
                Else
                    drClone = Me.ServiceDs.tbl_group.Newtbl_groupRow
                    drClone.ItemArray = dr.ItemArray
                    Me.ServiceDs.tbl_group.Addtbl_groupRow(drClone)
                End If

            Next
        End If
        ' The filtered set may have fewer pages than the old index, so the grid goes back to the
        ' first page.
        Me.DataGridService.CurrentPageIndex = 0
        Me.DataGridService.DataSource = Me.ServiceDs.Tables("tbl_group")
        Me.DataBind()
    End Sub

    Private Sub ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGridService.ItemCommand
        Me.ServiceDs.Clear()
        Dim serviceGx As New netshell_manager.ServiceGx
        Dim copyDs As New imrs.engine.ds_service
        copyDs.Merge(serviceGx.getSetting(service_user, service_password, service_key(service_user)))
        ' Redirect ends the request, so an edit never reaches the rebuild below.
        If e.CommandName = "edit" Then
            Response.Redirect("group.aspx?group_rule=" + (e.CommandArgument))
        ElseIf e.CommandName = "remove" Then
            ' The row is only marked deleted in copyDs, and updateSetting sends that change to the
            ' service. AcceptChanges must run before the loop below, because reading ItemArray
            ' from a row still marked deleted throws.
            Me.remove_Group(e.CommandArgument, copyDs)
            Call serviceGx.updateSetting(service_user, service_password, copyDs, service_key(service_user))
            copyDs.AcceptChanges()

            Me.DataGridService.CurrentPageIndex = 0
        End If

        ' Same filter rule as the dropdown handler, applied to the copy after any removal.
        If Not IsNothing(copyDs) AndAlso copyDs.tbl_group.Rows.Count > 0 Then
            For i As Integer = 0 To copyDs.tbl_group.Rows.Count - 1
                Dim dr As imrs.engine.ds_service.tbl_groupRow = copyDs.tbl_group.Rows(i)
                Dim drClone As imrs.engine.ds_service.tbl_groupRow
                If Me.DropDownListGroupType.SelectedIndex > -1 Then
                    If Me.DropDownListGroupType.SelectedItem.Value.Equals("All") Then

                        drClone = Me.ServiceDs.tbl_group.Newtbl_groupRow
                        drClone.ItemArray = dr.ItemArray
                        Me.ServiceDs.tbl_group.Addtbl_groupRow(drClone)
                    Else
                        If dr.group_type.Equals(Me.DropDownListGroupType.SelectedItem.Value) Then
                            drClone = Me.ServiceDs.tbl_group.Newtbl_groupRow
                            drClone.ItemArray = dr.ItemArray
                            Me.ServiceDs.tbl_group.Addtbl_groupRow(drClone)
                        End If
                    End If
                Else
                    drClone = Me.ServiceDs.tbl_group.Newtbl_groupRow
                    drClone.ItemArray = dr.ItemArray
                    Me.ServiceDs.tbl_group.Addtbl_groupRow(drClone)
                End If

            Next

        End If
        ' Commands other than remove keep the grid on its current page.
        Me.DataBind()
    End Sub

    Private Sub PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGridService.PageIndexChanged
        Me.ServiceDs.Clear()
        Dim serviceGx As New netshell_manager.ServiceGx
        Dim copyDs As New imrs.engine.ds_service
        copyDs.Merge(serviceGx.getSetting(service_user, service_password, service_key(service_user)))
        If Not IsNothing(copyDs) AndAlso copyDs.tbl_group.Rows.Count > 0 Then
            For i As Integer = 0 To copyDs.tbl_group.Rows.Count - 1
                Dim dr As imrs.engine.ds_service.tbl_groupRow = copyDs.tbl_group.Rows(i)
                Dim drClone As imrs.engine.ds_service.tbl_groupRow
                If Me.DropDownListGroupType.SelectedIndex > -1 Then
                    If Me.DropDownListGroupType.SelectedItem.Value.Equals("All") Then

                        drClone = Me.ServiceDs.tbl_group.Newtbl_groupRow
                        drClone.ItemArray = dr.ItemArray
                        Me.ServiceDs.tbl_group.Addtbl_groupRow(drClone)
                    Else
                        If dr.group_type.Equals(Me.DropDownListGroupType.SelectedItem.Value) Then
                            drClone = Me.ServiceDs.tbl_group.Newtbl_groupRow
                            drClone.ItemArray = dr.ItemArray
                            Me.ServiceDs.tbl_group.Addtbl_groupRow(drClone)
                        End If
                    End If
                Else
                    drClone = Me.ServiceDs.tbl_group.Newtbl_groupRow
                    drClone.ItemArray = dr.ItemArray
                    Me.ServiceDs.tbl_group.Addtbl_groupRow(drClone)
                End If

            Next

        End If
        ' The index is set after refilling, so the requested page is taken from the filtered rows.
        Me.DataGridService.CurrentPageIndex = e.NewPageIndex
        Me.DataBind()
    End Sub

    Function remove_Group(ByVal rule As String, ByVal ds As imrs.engine.ds_service)
        ' Any error jumps to err, so the function ends without returning True; the caller ignores
        ' the result.
        On Error GoTo err
        Dim dr As imrs.engine.ds_service.tbl_groupRow

        ' The lookup is by the table's primary key, and Nothing comes back when no group has that
        ' id, leaving the dataset unchanged.
        dr = ds.tbl_group.FindBygroup_id(rule)

        If Not IsNothing(dr) Then
            dr.Delete()

        End If
        Return True
err:
    End Function
End Class
