Imports imrs.engine


Partial Class service_keyword
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Typed dataset that InitializeComponent creates fresh during Init on every request. Both
    ''' handlers below fill it from the service and then bind the page to it.
    ''' </summary>
    Protected WithEvents ServiceDs As imrs.engine.ds_service
    ''' <summary>
    ''' Service proxy created with the page, so each request gets its own instance.
    ''' </summary>
    Dim web_service As New netshell_manager.ServiceGx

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
        ' On first load only, fetch the settings, drop every "Broadcast/Forward" service row and
        ' bind. Postbacks keep the grid's state instead of fetching again.
        If Not IsPostBack Then
            'load service
            ServiceDs.Merge(web_service.getSetting(service_user(), service_password(), service_key(service_user())))
            If ServiceDs.tbl_service.Rows.Count > 0 Then
                Dim count As Integer
                Dim last_index As Integer = ServiceDs.tbl_service.Rows.Count - 1
                ' VB evaluates the For limit once at entry, so reassigning last_index does not
                ' shorten the loop. The guard below exits once count passes the end of the
                ' shrunken table.
                For count = 0 To last_index
                    Dim row As imrs.engine.ds_service.tbl_serviceRow
                    If count < ServiceDs.tbl_service.Rows.Count Then
                        row = CType(ServiceDs.tbl_service.Rows(count), imrs.engine.ds_service.tbl_serviceRow)
                        If Not IsNothing(row) Then
                            If row.service_type = "Broadcast/Forward" Then
                                row.Delete()
                                ' When Delete takes the row out of Rows (as for rows in Added
                                ' state), later rows shift down one place. Stepping count back
                                ' makes Next re-read the same position. Example: rows [A,
                                ' Broadcast, C] — at index 1 the row is deleted, count goes to 0,
                                ' Next makes it 1, and C is checked there.
                                count = count - 1
                                last_index = ServiceDs.tbl_service.Rows.Count - 1
                            End If
                        End If
                    Else
                        Exit For
                    End If
                Next
            End If
            Me.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' The dataset is new on each request, so paging must fetch and filter again before moving to
    ''' the requested page.
    ''' </summary>
    Private Sub PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGridService.PageIndexChanged
        ServiceDs.Clear()
        ServiceDs.Merge(web_service.getSetting(service_user(), service_password(), service_key(service_user())))
        If ServiceDs.tbl_service.Rows.Count > 0 Then
            Dim count As Integer
            Dim last_index As Integer = ServiceDs.tbl_service.Rows.Count - 1
            For count = 0 To last_index
                Dim row As imrs.engine.ds_service.tbl_serviceRow
                If count < ServiceDs.tbl_service.Rows.Count Then
                    row = CType(ServiceDs.tbl_service.Rows(count), imrs.engine.ds_service.tbl_serviceRow)
                    If Not IsNothing(row) Then
                        If row.service_type = "Broadcast/Forward" Then
                            row.Delete()
                            count = count - 1
                            last_index = ServiceDs.tbl_service.Rows.Count - 1
                        End If
                    End If
                Else
                    Exit For
                End If
            Next
        End If
        ' The page index is set before DataBind so the grid renders the page the user picked.
        DataGridService.CurrentPageIndex = e.NewPageIndex
        Me.DataBind()
    End Sub

End Class
