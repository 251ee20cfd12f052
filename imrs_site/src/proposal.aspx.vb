' Shows web administrators a paged grid of proposals fetched from a remote service, filtered by
' three drop-down lists for date, item and contact person. On every request Page_Init creates an
' empty ProposalDs and Page_Load merges the service's proposals into it, before any postback event
' handler runs, so every handler filters fresh data. The first load fills the drop-down lists from
' those proposals, binds the unfiltered grid, and builds a scrolling banner from the enabled
' "Proposal" service settings. On postbacks the drop-down lists keep their items through view
' state. A drop-down change rebinds the grid from page zero through Fill_Dataset, while a page
' change repeats the same filtering inline and keeps the requested page.
#Region "Import section"

Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI.WebControls.DataGridItem
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Data.SqlClient
Imports imrs.engine
Imports System.Web.UI
#End Region


Partial Public Class proposal
    Inherits System.Web.UI.Page

#Region "Specific Variables"

    ''' <summary>
    ''' Proxy for the remote service. Both getProposal and getSetting are called with the configured
    ''' service user, its password and the key that default_setting.service_key derives from that
    ''' user.
    ''' </summary>
    Protected WithEvents web_service As New netshell_manager.ServiceGx

#End Region
#Region "Form Element"

    ''' <summary>
    ''' Per-request proposal dataset, filled by merging the service result in Page_Load. Filtering
    ''' never changes it: matching rows are copied into a separate ds_proposal that is bound to the
    ''' grid.
    ''' </summary>
    Protected WithEvents ProposalDs As imrs.engine.ds_proposal

#End Region
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        Me.ProposalDs = New imrs.engine.ds_proposal

    End Sub

    ''' <summary>
    ''' Runs before Page_Load and creates ProposalDs. Without it the Merge call in Page_Load would
    ''' hit a null reference.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Checks access, loads proposals on every request, and on the first load also fills the
    ''' filters, the grid and the banner.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If User.Identity.IsAuthenticated = True Then
            ' Authenticated users who are not web administrators get the same redirect as
            ' anonymous users. The ReturnUrl points back to this page.
            If default_setting.is_web_admin(User.Identity.Name) = False Then
                ' Response.Redirect with only a URL ends the response, so the service calls below
                ' never run for users who are redirected.
                Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=proposal.aspx")
            End If
        Else
            ' Anonymous visitors are sent to the login page with the same message and return
            ' address.
            Response.Redirect("login.aspx?message=Please login as web administrator&ReturnUrl=proposal.aspx")
        End If

        'Merge service dataset
        ProposalDs.Merge(web_service.getProposal(default_setting.service_user, default_setting.service_password, default_setting.service_key(default_setting.service_user)))
        ' Only the first GET builds the lists and the banner. On postbacks the event handlers
        ' below rebind the grid from the freshly merged ProposalDs.
        If IsPostBack = False Then
            ' Must run before Fill_Dataset. It inserts the "All" entries at index 0, so each
            ' list's SelectedIndex is 0 and Fill_Dataset takes its unfiltered branch.
            FillDropDownList()
            Fill_Dataset()
            Dim myLocalDs As New ds_service
            ' The settings dataset is fetched only on the first load and is dropped at the end of
            ' this block. It is never kept for postbacks.
            myLocalDs.Merge(web_service.getSetting(default_setting.service_user, default_setting.service_password, default_setting.service_key(default_setting.service_user)))
            Dim text As String = ""
            If IsNothing(myLocalDs) = False Then
                ' With no service rows the loop is skipped and text stays empty, so the banner is
                ' rendered with no content.
                If myLocalDs.tbl_service.Rows.Count > 0 Then
                    For i As Integer = 0 To myLocalDs.tbl_service.Rows.Count - 1
                        Dim myRow As ds_service.tbl_serviceRow = myLocalDs.tbl_service.Rows(i)
                        ' Only rows whose service_type is exactly "Proposal" count, compared
                        ' case-sensitively.
                        If myRow.service_type.Equals("Proposal") Then
                            ' Uses the generated primary-key lookup on service_rule. It returns
                            ' Nothing when no proposal row has that rule, and such rows are
                            ' skipped.
                            Dim nRow As ds_service.tbl_proposal_serviceRow = myLocalDs.tbl_proposal_service.FindByservice_rule(myRow.service_rule)
                            ' A setting counts as enabled only when is_disable_service is exactly
                            ' the lowercase string "false". Any other value, including "False",
                            ' leaves the row out of the banner.
                            If IsNothing(nRow) = False And myRow.is_disable_service.Equals("false") Then
                                ' Each enabled rule appends one segment. For example, type "A",
                                ' item "Paper" and rate "12.5" give " <<< [Category-A Paper 12.5 ]
                                ' <<< ". Segments follow the order of the tbl_service rows.
                                text = text & " <<< [Category-" & nRow.proposal_type & " " & nRow.proposal_item & " " & nRow.proposal_rate_current & " ] <<< "
                            End If
                        End If
                    Next
                End If
            End If
            If User.Identity.IsAuthenticated = True Then
                ' The label receives raw marquee markup rather than plain text.
                Label1.Text = build_marquee_control(text)
            End If
            myLocalDs = Nothing
        End If


    End Sub

#Region "Form element method"

    ''' <summary>
    ''' Adds an "All" sentinel at index 0 of each list, followed by the distinct values found in the
    ''' proposals. Fill_Dataset treats any SelectedIndex below 1 as no filter, so the sentinel must
    ''' stay first in each list.
    ''' </summary>
    Private Sub FillDropDownList()
        DropDownListDate.Items.Add("All")
        DropDownListItem.Items.Add("All Items")
        DropDownListUser.Items.Add("All Users")
        If ProposalDs.tbl_proposal.Rows.Count > 0 Then
            For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                ' Walks the table from its last row to its first. With three rows, i = 0, 1, 2
                ' read rows 2, 1, 0, so values from later rows appear higher in each list.
                Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                If IsNothing(row) = False Then
                    ' Dates are reduced to the long date string, so two proposals on the same day
                    ' at different times share one entry. Fill_Dataset compares against the same
                    ' format, so both rely on the same culture to produce matching text.
                    If IsNothing(DropDownListDate.Items.FindByText(row.proposal_date_time.ToLongDateString.Trim)) Then
                        DropDownListDate.Items.Add(row.proposal_date_time.ToLongDateString.Trim)
                    End If

                    ' Items are trimmed before the duplicate check, so values that differ only in
                    ' surrounding spaces collapse into one entry.
                    If IsNothing(DropDownListItem.Items.FindByText(row.proposal_item.Trim)) Then
                        DropDownListItem.Items.Add(row.proposal_item.Trim)
                    End If

                    ' Items.Add with a string sets the text and the value to the same string, so
                    ' the value lookup here finds the same duplicates a text lookup would.
                    If IsNothing(DropDownListUser.Items.FindByValue(row.contect_person.Trim)) Then
                        DropDownListUser.Items.Add(row.contect_person.Trim)
                    End If
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Builds the grid's data from ProposalDs using the current drop-down selections. Eight
    ''' branches cover every combination of the three lists being on "All" (index below 1) or on a
    ''' real value. Each real selection adds one equality test, and all tests must pass. Matching
    ''' rows are copied in reverse table order, the same order the drop-down lists were built in.
    ''' </summary>
    Private Sub Fill_Dataset()
        Dim ds As New ds_proposal

        ' Example: with Date on "All" (0), Item on index 2 and User on "All" (0), the third branch
        ' runs and keeps only rows whose trimmed item equals the selected item text.
        If DropDownListDate.SelectedIndex < 1 And DropDownListItem.SelectedIndex < 1 And DropDownListUser.SelectedIndex < 1 Then
            If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                    Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                    If IsNothing(row) = False Then
                        ' The new row comes from the target table and receives a copy of the
                        ' values. A DataRow belongs to one table, so adding the original row to ds
                        ' would throw.
                        Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                        newRow.ItemArray = row.ItemArray
                        ds.tbl_proposal.Addtbl_proposalRow(newRow)
                    End If
                Next
            End If
        ElseIf DropDownListDate.SelectedIndex >= 1 And DropDownListItem.SelectedIndex < 1 And DropDownListUser.SelectedIndex < 1 Then
            If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                    Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                    If IsNothing(row) = False Then
                        ' Compares the row's long date string with the selected text. Both come
                        ' from ToLongDateString, so a proposal matches whenever it falls on the
                        ' selected day, whatever its time.
                        If row.proposal_date_time.ToLongDateString.Equals(DropDownListDate.SelectedItem.Text) Then
                            Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                            newRow.ItemArray = row.ItemArray
                            ds.tbl_proposal.Addtbl_proposalRow(newRow)
                        End If
                    End If
                Next
            End If
        ElseIf DropDownListDate.SelectedIndex < 1 And DropDownListItem.SelectedIndex >= 1 And DropDownListUser.SelectedIndex < 1 Then
            If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                    Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                    If IsNothing(row) = False Then
                        ' Both sides are trimmed and compared case-sensitively, matching how
                        ' FillDropDownList stored the item.
                        If row.proposal_item.Trim.Equals(DropDownListItem.SelectedItem.Text.Trim) Then
                            Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                            newRow.ItemArray = row.ItemArray
                            ds.tbl_proposal.Addtbl_proposalRow(newRow)
                        End If
                    End If
                Next
            End If
        ElseIf DropDownListDate.SelectedIndex < 1 And DropDownListItem.SelectedIndex < 1 And DropDownListUser.SelectedIndex >= 1 Then
            If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                    Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                    If IsNothing(row) = False Then
                        ' Filters by contact person, using the same trimmed, case-sensitive
                        ' comparison as the item filter.
                        If row.contect_person.Trim.Equals(DropDownListUser.SelectedItem.Text.Trim) Then
                            Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                            newRow.ItemArray = row.ItemArray
                            ds.tbl_proposal.Addtbl_proposalRow(newRow)
                        End If
                    End If
                Next
            End If
        ElseIf DropDownListDate.SelectedIndex >= 1 And DropDownListItem.SelectedIndex >= 1 And DropDownListUser.SelectedIndex < 1 Then
            If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                    Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                    If IsNothing(row) = False Then
                        ' Uses And rather than AndAlso, so both comparisons are evaluated for
                        ' every row even when the first one fails.
                        If row.proposal_item.Trim.Equals(DropDownListItem.SelectedItem.Text.Trim) And row.proposal_date_time.ToLongDateString.Equals(DropDownListDate.SelectedItem.Text) Then
                            Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                            newRow.ItemArray = row.ItemArray
                            ds.tbl_proposal.Addtbl_proposalRow(newRow)
                        End If
                    End If
                Next
            End If
        ElseIf DropDownListDate.SelectedIndex >= 1 And DropDownListItem.SelectedIndex < 1 And DropDownListUser.SelectedIndex >= 1 Then
            If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                    Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                    If IsNothing(row) = False Then
                        If row.contect_person.Trim.Equals(DropDownListUser.SelectedItem.Text.Trim) And row.proposal_date_time.ToLongDateString.Equals(DropDownListDate.SelectedItem.Text) Then
                            Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                            newRow.ItemArray = row.ItemArray
                            ds.tbl_proposal.Addtbl_proposalRow(newRow)
                        End If
                    End If
                Next
            End If
        ElseIf DropDownListDate.SelectedIndex < 1 And DropDownListItem.SelectedIndex >= 1 And DropDownListUser.SelectedIndex >= 1 Then
            If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                    Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                    If IsNothing(row) = False Then
                        If row.contect_person.Trim.Equals(DropDownListUser.SelectedItem.Text.Trim) And row.proposal_item.Trim.Equals(DropDownListItem.SelectedItem.Text.Trim) Then
                            Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                            newRow.ItemArray = row.ItemArray
                            ds.tbl_proposal.Addtbl_proposalRow(newRow)
                        End If
                    End If
                Next
            End If
        ElseIf DropDownListDate.SelectedIndex >= 1 And DropDownListItem.SelectedIndex >= 1 And DropDownListUser.SelectedIndex >= 1 Then
            If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                    Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                    If IsNothing(row) = False Then
                        ' All three filters are active, so a row must match the item, the contact
                        ' person and the day.
                        If row.proposal_item.Trim.Equals(DropDownListItem.SelectedItem.Text.Trim) And row.contect_person.Trim.Equals(DropDownListUser.SelectedItem.Text.Trim) And row.proposal_date_time.ToLongDateString.Equals(DropDownListDate.SelectedItem.Text) Then
                            Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                            newRow.ItemArray = row.ItemArray
                            ds.tbl_proposal.Addtbl_proposalRow(newRow)
                        End If
                    End If
                Next
            End If
        End If

        ' Binds the view of the freshly built table, so the grid reflects only the current filter.
        DataGridProposal.DataSource = ds.tbl_proposal.DefaultView
        ' Resets to the first page because the filtered result may have fewer pages than the page
        ' the grid was showing.
        DataGridProposal.CurrentPageIndex = 0
        ' Page.DataBind binds the page and every child control, not just the grid.
        DataBind()

    End Sub

    ''' <summary>
    ''' On a postback this runs after Page_Load has refilled ProposalDs, so the filter is applied to
    ''' current service data.
    ''' </summary>
    Private Sub DropDownListUser_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropDownListUser.SelectedIndexChanged
        Fill_Dataset()
    End Sub

    ''' <summary>
    ''' Changing the date filter rebuilds the grid from page zero with all three current selections.
    ''' </summary>
    Private Sub DropDownListDate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropDownListDate.SelectedIndexChanged
        Fill_Dataset()
    End Sub

    ''' <summary>
    ''' Changing the item filter rebuilds the grid the same way.
    ''' </summary>
    Private Sub DropDownListItem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropDownListItem.SelectedIndexChanged
        Fill_Dataset()
    End Sub

    ''' <summary>
    ''' Wraps the text in a marquee element with a white background. The text is inserted unchanged,
    ''' and the result ends with a closing table-cell tag, so the label's output closes the cell
    ''' that encloses it.
    ''' </summary>
    Private Function build_marquee_control(ByVal text As String) As String
        Return "<marquee bgcolor=""#ffffff"">" & text & " </marquee></td>"
    End Function

#End Region

#Region "DataGrid function"


    ''' <summary>
    ''' Rebuilds exactly the same filtered copy as Fill_Dataset, because the grid does not keep its
    ''' data source between requests, then shows the requested page. Any change to the filtering in
    ''' Fill_Dataset has to be repeated here, or paging will show rows that differ from the filter.
    ''' </summary>
    Private Sub PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGridProposal.PageIndexChanged
        Try
            Dim ds As New ds_proposal
            ' Uses the same branch selection as Fill_Dataset: index 0 means "All", anything from 1
            ' up means filter on the selected text.
            If DropDownListDate.SelectedIndex < 1 And DropDownListItem.SelectedIndex < 1 And DropDownListUser.SelectedIndex < 1 Then
                If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                    For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                        Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                        If IsNothing(row) = False Then
                            Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                            newRow.ItemArray = row.ItemArray
                            ds.tbl_proposal.Addtbl_proposalRow(newRow)
                        End If
                    Next
                End If
            ElseIf DropDownListDate.SelectedIndex >= 1 And DropDownListItem.SelectedIndex < 1 And DropDownListUser.SelectedIndex < 1 Then
                If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                    For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                        Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                        If IsNothing(row) = False Then
                            If row.proposal_date_time.ToLongDateString.Equals(DropDownListDate.SelectedItem.Text) Then
                                Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                                newRow.ItemArray = row.ItemArray
                                ds.tbl_proposal.Addtbl_proposalRow(newRow)
                            End If
                        End If
                    Next
                End If
            ElseIf DropDownListDate.SelectedIndex < 1 And DropDownListItem.SelectedIndex >= 1 And DropDownListUser.SelectedIndex < 1 Then
                If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                    For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                        Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                        If IsNothing(row) = False Then
                            If row.proposal_item.Trim.Equals(DropDownListItem.SelectedItem.Text.Trim) Then
                                Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                                newRow.ItemArray = row.ItemArray
                                ds.tbl_proposal.Addtbl_proposalRow(newRow)
                            End If
                        End If
                    Next
                End If
            ElseIf DropDownListDate.SelectedIndex < 1 And DropDownListItem.SelectedIndex < 1 And DropDownListUser.SelectedIndex >= 1 Then
                If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                    For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                        Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                        If IsNothing(row) = False Then
                            If row.contect_person.Trim.Equals(DropDownListUser.SelectedItem.Text.Trim) Then
                                Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                                newRow.ItemArray = row.ItemArray
                                ds.tbl_proposal.Addtbl_proposalRow(newRow)
                            End If
                        End If
                    Next
                End If
            ElseIf DropDownListDate.SelectedIndex >= 1 And DropDownListItem.SelectedIndex >= 1 And DropDownListUser.SelectedIndex < 1 Then
                If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                    For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                        Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                        If IsNothing(row) = False Then
                            If row.proposal_item.Trim.Equals(DropDownListItem.SelectedItem.Text.Trim) And row.proposal_date_time.ToLongDateString.Equals(DropDownListDate.SelectedItem.Text) Then
                                Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                                newRow.ItemArray = row.ItemArray
                                ds.tbl_proposal.Addtbl_proposalRow(newRow)
                            End If
                        End If
                    Next
                End If
            ElseIf DropDownListDate.SelectedIndex >= 1 And DropDownListItem.SelectedIndex < 1 And DropDownListUser.SelectedIndex >= 1 Then
                If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                    For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                        Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                        If IsNothing(row) = False Then
                            If row.contect_person.Trim.Equals(DropDownListUser.SelectedItem.Text.Trim) And row.proposal_date_time.ToLongDateString.Equals(DropDownListDate.SelectedItem.Text) Then
                                Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                                newRow.ItemArray = row.ItemArray
                                ds.tbl_proposal.Addtbl_proposalRow(newRow)
                            End If
                        End If
                    Next
                End If
            ElseIf DropDownListDate.SelectedIndex < 1 And DropDownListItem.SelectedIndex >= 1 And DropDownListUser.SelectedIndex >= 1 Then
                If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                    For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                        Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                        If IsNothing(row) = False Then
                            If row.contect_person.Trim.Equals(DropDownListUser.SelectedItem.Text.Trim) And row.proposal_item.Trim.Equals(DropDownListItem.SelectedItem.Text.Trim) Then
                                Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                                newRow.ItemArray = row.ItemArray
                                ds.tbl_proposal.Addtbl_proposalRow(newRow)
                            End If
                        End If
                    Next
                End If
            ElseIf DropDownListDate.SelectedIndex >= 1 And DropDownListItem.SelectedIndex >= 1 And DropDownListUser.SelectedIndex >= 1 Then
                If ProposalDs.tbl_proposal.Rows.Count > 0 Then
                    For i As Integer = 0 To ProposalDs.tbl_proposal.Rows.Count - 1
                        Dim row As ds_proposal.tbl_proposalRow = ProposalDs.tbl_proposal.Rows(ProposalDs.tbl_proposal.Rows.Count - 1 - i)
                        If IsNothing(row) = False Then
                            If row.proposal_item.Trim.Equals(DropDownListItem.SelectedItem.Text.Trim) And row.contect_person.Trim.Equals(DropDownListUser.SelectedItem.Text.Trim) And row.proposal_date_time.ToLongDateString.Equals(DropDownListDate.SelectedItem.Text) Then
                                Dim newRow As ds_proposal.tbl_proposalRow = ds.tbl_proposal.NewRow
                                newRow.ItemArray = row.ItemArray
                                ds.tbl_proposal.Addtbl_proposalRow(newRow)
                            End If
                        End If
                    Next
                End If
            End If
            ' The rows are in the same reverse order as Fill_Dataset produced, so page numbers
            ' point to the same rows the user saw before paging.
            DataGridProposal.DataSource = ds.tbl_proposal.DefaultView
            ' Takes the page the pager asked for instead of resetting to zero, which is the only
            ' difference from Fill_Dataset.
            DataGridProposal.CurrentPageIndex = e.NewPageIndex
            ' Page.DataBind rebinds the grid, along with every other control on the page, at the
            ' new page index.
            DataBind()
        Catch ex As Exception
            ' Rethrows every failure as a plain Exception whose message holds the original's full
            ' text, including its stack trace. Callers can no longer catch the original exception
            ' type.
            Throw New Exception(ex.ToString)
        End Try
    End Sub

#End Region

#Region "Page template permission"

#End Region

End Class
