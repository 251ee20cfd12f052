' Lists every category found on contacts in the default Outlook contacts folder as checkable
' groups. When the form closes, it adds the mobile numbers of contacts in the checked groups to
' the main form's txtMobile box. Load fills the list through AddGroup and then applies the colour
' scheme from globalSetting. The closing handler reads frm_main, so SetFrm must be assigned before
' the form closes. Lines already in txtMobile come first, repeats are dropped, and new entries are
' written one per line as "name : number".
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering

Public Class FormGroup : Inherits DevComponents.DotNetBar.Office2007Form
    Private app_data_folder As String
    Private frm_main As FrmClient
    Sub New()
        app_data_folder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Holds the main form whose txtMobile box FrmClosing reads and rewrites.
    ''' </summary>
    Public Property SetFrm() As Object
        Get
            Return frm_main
        End Get
        Set(ByVal value As Object)
            frm_main = value
        End Set
    End Property
    Private Sub FormGroup_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ModuleOutlook.Set_Theme()
        Call AddGroup()
        ' Color.Magenta marks "no custom colour": the base scheme is applied alone, otherwise it
        ' is tinted with m_CoustomColour. A scheme that is neither Office type is cast to
        ' eWindows7ColorScheme.
        If TypeOf globalSetting.m_BaseColorScheme Is eOffice2007ColorScheme Then
            If globalSetting.m_CoustomColour = Color.Magenta Then
                RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(globalSetting.m_BaseColorScheme, eOffice2007ColorScheme))
            Else
                RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(globalSetting.m_BaseColorScheme, eOffice2007ColorScheme), globalSetting.m_CoustomColour)
            End If
        ElseIf TypeOf globalSetting.m_BaseColorScheme Is eOffice2010ColorScheme Then
            If globalSetting.m_CoustomColour = Color.Magenta Then
                RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(Me, CType(globalSetting.m_BaseColorScheme, eOffice2010ColorScheme))
            Else
                RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(CType(globalSetting.m_BaseColorScheme, eOffice2010ColorScheme), globalSetting.m_CoustomColour)
            End If
        ElseIf globalSetting.m_CoustomColour = Color.Magenta Then
            RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(Me, CType(globalSetting.m_BaseColorScheme, eWindows7ColorScheme))
        Else
            RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(CType(globalSetting.m_BaseColorScheme, eWindows7ColorScheme), globalSetting.m_CoustomColour)
        End If
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Rebuilds the list from scratch, so calling it again never stacks duplicates from an earlier
    ''' run.
    ''' </summary>
    Public Sub AddGroup()
        On Error GoTo loi
        CheckedListBox1.Items.Clear()
        Dim fold As Outlook.MAPIFolder = g_olApp.GetNamespace("MAPI").GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderContacts)
        ' With no contacts folder, the list stays empty.
        If fold Is Nothing Then
            Exit Sub
        End If
        Dim item As Outlook.ContactItem = TryCast(fold.Items.GetFirst, Outlook.ContactItem)
        Dim GroupArr As String()
        Dim temGroupstr As String
        Dim i As Integer
        Dim k As Integer
        ' Outlook collections are 1-based. An item that is not a ContactItem, such as a
        ' distribution list, is passed over; any error jumps to loi and ends the scan with the
        ' categories found so far.
        For i = 1 To fold.Items.Count
            item = TryCast(fold.Items.Item(i), Outlook.ContactItem)
            If Not IsNothing(item) AndAlso Not IsNothing(item.Categories) Then
                temGroupstr = item.Categories
                ' Categories is one comma-separated string, and each trimmed part is added once.
                ' For example, "Family, Work" on one contact and "Work" on another give Family and
                ' Work. The match is case-sensitive, so "work" would be listed separately.
                GroupArr = temGroupstr.Split(",")
                If GroupArr.Length > 0 Then
                    For k = 0 To GroupArr.Length - 1

                        If CheckedListBox1.Items.Contains(GroupArr(k).Trim) = False Then
                            CheckedListBox1.Items.Add(GroupArr(k).Trim)
                        End If
                    Next
                End If
            End If
        Next
        Exit Sub
loi:
        MessageBoxEx.Show(Err.Description, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    ''' <summary>
    ''' Runs on every close and never cancels it. An error jumps to loi before the rewrite, which
    ''' leaves txtMobile unchanged.
    ''' </summary>
    Sub FrmClosing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        On Error GoTo loi
        Dim strGroup As String = ""
        Dim arr1 As String()
        Dim i As Integer
        Dim item As Outlook.ContactItem
        Dim temGroupstr As String
        Dim GroupArr As String()
        Dim k As Integer
        Dim temPhone As String
        Dim TemQueueStr As New Queue
        If frm_main.txtMobile.Text.Trim.Length > 0 Then
            Dim tem As String = frm_main.txtMobile.Text.Trim()
            ' With a String argument, Split gets only the first character of vbCrLf, the carriage
            ' return. Each later piece therefore starts with a line feed, which Trim removes.
            arr1 = tem.Split(vbCrLf)
            For i = 0 To arr1.Length - 1
                If TemQueueStr.Contains(arr1(i).Trim) = False Then
                    TemQueueStr.Enqueue(arr1(i).Trim)
                End If
            Next
        End If
        Dim fold As Outlook.MAPIFolder = g_olApp.GetNamespace("MAPI").GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderContacts)
        If fold Is Nothing Then
            Exit Sub
        End If
        ' Each checked group rescans the whole folder. A contact in two checked groups matches
        ' twice, but the queue check keeps only one entry.
        For i = 0 To CheckedListBox1.CheckedItems.Count - 1
            strGroup = CheckedListBox1.CheckedItems(i)
            item = TryCast(fold.Items.GetFirst, Outlook.ContactItem)
            For k = 1 To fold.Items.Count
                ' Items that are not contacts, and contacts with no mobile number, are passed over.
                item = TryCast(fold.Items.Item(k), Outlook.ContactItem)
                If Not IsNothing(item) AndAlso Not IsNothing(item.Categories) AndAlso item.MobileTelephoneNumber <> "" Then
                    temGroupstr = item.Categories
                    GroupArr = temGroupstr.Split(",")
                    If GroupArr.Length > 0 Then
                        For m As Integer = 0 To GroupArr.Length - 1
                            If GroupArr(m).Trim.Equals(strGroup.Trim) Then
                                temPhone = item.MobileTelephoneNumber
                                temPhone = ConvertNumber(temPhone)
                                ' The inner Trim drops the gap left by an empty middle name. For
                                ' example, "Anna", "" and "Lee" with "+1 (555) 0100" give "Anna
                                ' Lee : +15550100".
                                If TemQueueStr.Contains(Trim(Trim(item.FirstName & " " & item.MiddleName) & " " & item.LastName) & " : " & temPhone) = False Then
                                    TemQueueStr.Enqueue(Trim(Trim(item.FirstName & " " & item.MiddleName) & " " & item.LastName) & " : " & temPhone)
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        Next

        ' An empty queue leaves the box untouched. Otherwise the box is rebuilt in queue order,
        ' and the final Trim strips the trailing line break.
        If TemQueueStr.Count > 0 Then
            frm_main.txtMobile.Text = ""
            Do While TemQueueStr.Count > 0
                frm_main.txtMobile.Text = frm_main.txtMobile.Text & TemQueueStr.Dequeue & vbCrLf
            Loop
            frm_main.txtMobile.Text = frm_main.txtMobile.Text.Trim()
        End If
        Exit Sub
loi:
        MessageBoxEx.Show(Err.Description, "EasySMS Outlook", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    ''' <summary>
    ''' Checks every group.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim i As Integer
        For i = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(i, True)
        Next
    End Sub
    ''' <summary>
    ''' Unchecks every group and also clears the selection highlight.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim i As Integer
        For i = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(i, False)
        Next
        CheckedListBox1.SelectedIndex = -1
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    End Sub
    ''' <summary>
    ''' Keeps digits, plus a "+" only when it is the first character of the trimmed input. For
    ''' example, "+84 (90) 123-4" gives "+849012345" and "" gives "". Char.IsDigit also accepts
    ''' non-ASCII Unicode digits.
    ''' </summary>
    Private Function ConvertNumber(ByVal number As String) As String
        Dim strNumber As String = ""
        Dim chars As Char() = number.Trim().ToCharArray()
        If chars.Length > 0 Then
            For i As Integer = 0 To chars.Length - 1
                If i = 0 And chars(i).Equals("+"c) Then
                    strNumber = strNumber & chars(i)
                End If
                If Char.IsDigit(chars(i)) = True Then
                    strNumber = strNumber & chars(i)
                End If
            Next
        End If
        Return strNumber
    End Function
End Class
