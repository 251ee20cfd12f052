' Shows service settings in a paged grid for web administrators and lets them filter the list by
' service type, open a rule for editing, or remove it. Each handler fetches the full settings set
' again from the remote ServiceGx into a fresh ds_service. It then copies the tbl_service rows
' that match the drop-down selection into ServiceDs and rebinds the grid, so ServiceDs holds only
' the filtered view. Removal deletes rows from the fetched copy and sends that whole set back
' through updateSetting.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports imrs.engine

Partial Class manager_service
    Inherits Page

    ''' <summary>
    ''' Shared instance used by Page_Load and by the save in ItemCommand; the other handlers create
    ''' their own local ServiceGx.
    ''' </summary>
    Private web_service As New netshell_manager.ServiceGx


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ServiceDs = New imrs.engine.ds_service

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The page continues only when the user is authenticated and is_web_admin is True; both
        ' other paths redirect to login with a return URL back here.
        If Me.User.Identity.IsAuthenticated = True Then
            If is_web_admin(User.Identity.Name) = False Then
                Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=service_manager.aspx")
            End If

        Else
            Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=service_manager.aspx")
        End If
        ' The first load copies every fetched row into ServiceDs with no type filter; postbacks
        ' rebuild the grid in the event handlers instead.
        If Not IsPostBack Then
                Me.ServiceDs.Merge(web_service.getSetting(service_user, service_password, service_key(service_user)))
                Me.DataGridService.DataSource = Me.ServiceDs.Tables("tbl_service")
                Me.DataBind()
        End If
    End Sub

    Private Sub ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGridService.ItemCommand

        ' Clears rows left from earlier binding so the copy loop below starts from an empty table
        ' and rows are not added twice.
        Me.ServiceDs.Clear()

        Dim service_gx As New netshell_manager.ServiceGx
        Dim copyDs As New ds_service
        copyDs.Merge(service_gx.getSetting(service_user, service_password, service_key(service_user)))

        If e.CommandName = "edit" Then
            ' Response.Redirect with one argument ends the response, so the rebinding below does
            ' not run for edit.
            Response.Redirect("service.aspx?service_rule=" + e.CommandArgument)
        ElseIf e.CommandName = "remove" Then
            remove_service(e.CommandArgument, copyDs)
            ' The save runs before AcceptChanges, so the rows are still marked deleted when the
            ' set is sent and the removal can be seen.
            web_service.updateSetting(service_user, service_password, copyDs, service_key(service_user))
            ' AcceptChanges drops the deleted rows, so the copy loop below never reads values from
            ' a deleted row, which would throw.
            copyDs.AcceptChanges()
            ' Resets to the first page, since removing a row can leave the old page index past the
            ' last page.
            DataGridService.CurrentPageIndex = 0
        End If


        If (Not (IsNothing(copyDs))) AndAlso (copyDs.tbl_service.Rows.Count > 0) Then
            For i As Integer = 0 To copyDs.tbl_service.Rows.Count - 1
                Dim row As ds_service.tbl_serviceRow
                Dim row2 As ds_service.tbl_serviceRow
                row = copyDs.tbl_service(i)
                ' With no item selected (index -1) every row is copied. "All" also copies every
                ' row. Any other value copies only rows whose service_type equals it, e.g.
                ' "Request" keeps 2 of the rows General, Request, Request.
                If DropDownListServiceType.SelectedIndex > -1 Then
                    If DropDownListServiceType.SelectedItem.Value.Equals("All") Then
                        row2 = ServiceDs.tbl_service.Newtbl_serviceRow()
                        ' A DataRow can belong to only one table, so the values are copied into a
                        ' new row owned by ServiceDs rather than adding the fetched row itself.
                        row2.ItemArray = row.ItemArray
                        ServiceDs.tbl_service.Addtbl_serviceRow(row2)

                    ElseIf row.service_type.Equals(DropDownListServiceType.SelectedItem.Value) Then
                        row2 = ServiceDs.tbl_service.Newtbl_serviceRow()
                        row2.ItemArray = row.ItemArray
                        ServiceDs.tbl_service.Addtbl_serviceRow(row2)
                    End If
                Else
                    row2 = ServiceDs.tbl_service.Newtbl_serviceRow()
                    row2.ItemArray = row.ItemArray
                    ServiceDs.tbl_service.Addtbl_serviceRow(row2)
                End If
            Next i
        End If
        DataGridService.DataSource = ServiceDs.Tables("tbl_service")
        Me.DataBind()
    End Sub

    ''' <summary>
    ''' Rebuilds the same filtered view as the other handlers, because ServiceDs is not carried over
    ''' from the earlier request.
    ''' </summary>
    Private Sub PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGridService.PageIndexChanged
        Me.ServiceDs.Clear()

        Dim web_service As New netshell_manager.ServiceGx
        Dim copyDs As New ds_service

        copyDs.Merge(web_service.getSetting(service_user, service_password, service_key(service_user)))
        If (Not (IsNothing(copyDs))) AndAlso (copyDs.tbl_service.Rows.Count > 0) Then
            For i As Integer = 0 To copyDs.tbl_service.Rows.Count - 1
                Dim row As ds_service.tbl_serviceRow
                Dim row2 As ds_service.tbl_serviceRow
                row = copyDs.tbl_service(i)
                If DropDownListServiceType.SelectedIndex > -1 Then
                    If DropDownListServiceType.SelectedItem.Value.Equals("All") Then
                        row2 = ServiceDs.tbl_service.Newtbl_serviceRow()
                        row2.ItemArray = row.ItemArray
                        ServiceDs.tbl_service.Addtbl_serviceRow(row2)

                    ElseIf row.service_type.Equals(DropDownListServiceType.SelectedItem.Value) Then
                        row2 = ServiceDs.tbl_service.Newtbl_serviceRow()
                        row2.ItemArray = row.ItemArray
                        ServiceDs.tbl_service.Addtbl_serviceRow(row2)
                    End If
                Else
                    row2 = ServiceDs.tbl_service.Newtbl_serviceRow()
                    row2.ItemArray = row.ItemArray
                    ServiceDs.tbl_service.Addtbl_serviceRow(row2)
                End If
            Next i
        End If

        DataGridService.DataSource = ServiceDs.Tables("tbl_service")
        ' The page index is set before DataBind so the grid renders the requested page of the
        ' filtered rows.
        DataGridService.CurrentPageIndex = e.NewPageIndex
        Me.DataBind()
    End Sub

    ''' <summary>
    ''' Marks the rule's rows deleted in ds without saving; the caller is responsible for sending ds
    ''' back.
    ''' </summary>
    Public Function remove_service(ByVal str_service_rule As String, ByVal ds As ds_service)
        ' Any runtime error jumps to fin and skips Return True, so the function then returns its
        ' default value of Nothing.
        On Error GoTo fin
        ' An unknown rule leaves ds unchanged but still returns True.
        Dim row_service As ds_service.tbl_serviceRow = ds.tbl_service.FindByservice_rule(str_service_rule)
        If Not IsNothing(row_service) Then
            ' The type-specific row with the same service_rule is deleted first, then the
            ' tbl_service row. A type that matches none of the four branches deletes only the
            ' tbl_service row.
            If row_service.service_type.Equals("General") Then
                Dim row As ds_service.tbl_general_serviceRow = ds.tbl_general_service.FindByservice_rule(str_service_rule)
                If Not IsNothing(row) Then
                    row.Delete()
                End If
            ElseIf row_service.service_type.Equals("Request") Then
                Dim row As ds_service.tbl_request_serviceRow = ds.tbl_request_service.FindByservice_rule(str_service_rule)
                If Not IsNothing(row) Then
                    row.Delete()
                End If

            ElseIf row_service.service_type.Equals("Broadcast/Forward") Then
                Dim row As ds_service.tbl_forward_brodcast_serviceRow = ds.tbl_forward_brodcast_service.FindByservice_rule(str_service_rule)
                If Not IsNothing(row) Then
                    row.Delete()
                End If
            ElseIf row_service.service_type.Equals("Proposal") Then
                Dim row As ds_service.tbl_proposal_serviceRow = ds.tbl_proposal_service.FindByservice_rule(str_service_rule)
                If Not IsNothing(row) Then
                    row.Delete()
                End If

            End If
            row_service.Delete()
        End If

        Return True
fin:
    End Function

    ''' <summary>
    ''' Reloads the data and applies the newly selected type, resetting to page 0 since the filtered
    ''' list may have fewer pages.
    ''' </summary>
    Private Sub DropDownListServiceType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropDownListServiceType.SelectedIndexChanged
        Dim web_service As New netshell_manager.ServiceGx
        Dim copyDs As New ds_service

        Me.ServiceDs.Clear()
        copyDs.Merge(web_service.getSetting(service_user, service_password, service_key(service_user)))
        If (Not (IsNothing(copyDs))) AndAlso (copyDs.tbl_service.Rows.Count > 0) Then
            For i As Integer = 0 To copyDs.tbl_service.Rows.Count - 1
                Dim row As ds_service.tbl_serviceRow
                Dim row2 As ds_service.tbl_serviceRow
                row = copyDs.tbl_service(i)
                If DropDownListServiceType.SelectedIndex > -1 Then
                    If DropDownListServiceType.SelectedItem.Value.Equals("All") Then
                        row2 = ServiceDs.tbl_service.Newtbl_serviceRow()
                        row2.ItemArray = row.ItemArray
                        ServiceDs.tbl_service.Addtbl_serviceRow(row2)

                    ElseIf row.service_type.Equals(DropDownListServiceType.SelectedItem.Value) Then
                        row2 = ServiceDs.tbl_service.Newtbl_serviceRow()
                        row2.ItemArray = row.ItemArray
                        ServiceDs.tbl_service.Addtbl_serviceRow(row2)
                    End If
                Else
                    row2 = ServiceDs.tbl_service.Newtbl_serviceRow()
                    row2.ItemArray = row.ItemArray
                    ServiceDs.tbl_service.Addtbl_serviceRow(row2)
                End If
            Next i
        End If

        DataGridService.CurrentPageIndex = 0
        DataGridService.DataSource = ServiceDs.Tables("tbl_service")
        Me.DataBind()
    End Sub
End Class
