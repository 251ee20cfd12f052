' Fills a checklist with Outlook contacts that have a mobile number and, when the form closes,
' merges the checked entries into the main form's recipient box. On load, the colour scheme chosen
' by Set_Theme is applied. Then adduser reads the default Contacts folder through the shared
' g_olApp session and stores each entry as "name;digits". The closing handler splits those entries
' back apart, so both methods depend on that format. SetFrm must be given the main form before
' this form closes.
Imports Microsoft.Office.Interop.Outlook
Imports DevComponents.DotNetBar


''' <summary>
''' Load user data from Outlook contacts to checkbox.
''' </summary>
''' <remarks>Microsoft.Office.Interop.Outlook</remarks>

Public Class FormUser

    Private app_data_folder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    ''' <summary>
    ''' The main form whose txtMobile box receives the merged recipient list; FrmClosing reads and
    ''' rewrites it, so it must be assigned through SetFrm before closing.
    ''' </summary>
    Private frm_main As FrmClient

    ''' <summary>
    ''' get or set reference of FrmClient
    ''' </summary>
    ''' <returns>FrmClient</returns>

    Public Property SetFrm() As Object
        Get
            Return frm_main
        End Get
        Set(ByVal Value As Object)
            ' CType throws InvalidCastException if the value is not a FrmClient, so a wrong
            ' assignment fails here rather than later at closing.
            frm_main = CType(Value, FrmClient)
        End Set
    End Property

    ''' <summary>
    ''' form load
    ''' </summary>
    ''' <param name="sender">object</param>
    ''' <param name="e">event</param>

    Private Sub FormUser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set_Theme refreshes globalSetting.m_BaseColorScheme from the registry before the
        ' branches below test its enum type.
        Call Set_Theme()

        If TypeOf (globalSetting.m_BaseColorScheme) Is Rendering.eOffice2007ColorScheme Then

            ' Magenta is handled as "no custom tint": this branch calls the overload without a
            ' colour, while the other passes m_CoustomColour to tint the base scheme.
            If globalSetting.m_CoustomColour = Color.Magenta Then

                RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(globalSetting.m_BaseColorScheme, Rendering.eOffice2007ColorScheme))

            Else
                RibbonPredefinedColorSchemes.ChangeOffice2007ColorTable(CType(globalSetting.m_BaseColorScheme, Rendering.eOffice2007ColorScheme), globalSetting.m_CoustomColour)

            End If

        ElseIf TypeOf (globalSetting.m_BaseColorScheme) Is Rendering.eOffice2010ColorScheme Then

            If globalSetting.m_CoustomColour = Color.Magenta Then

                RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(Me, CType(globalSetting.m_BaseColorScheme, Rendering.eOffice2010ColorScheme))

            Else
                RibbonPredefinedColorSchemes.ChangeOffice2010ColorTable(CType(globalSetting.m_BaseColorScheme, Rendering.eOffice2010ColorScheme), globalSetting.m_CoustomColour)

            End If

        Else

            ' Any scheme that is neither an Office 2007 nor an Office 2010 enum is treated as a
            ' Windows 7 scheme.
            If globalSetting.m_CoustomColour = Color.Magenta Then

                RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(Me, CType(globalSetting.m_BaseColorScheme, Rendering.eWindows7ColorScheme))

            Else
                RibbonPredefinedColorSchemes.ChangeWindows7ColorTable(CType(globalSetting.m_BaseColorScheme, Rendering.eWindows7ColorScheme), globalSetting.m_CoustomColour)

            End If
        End If

        ' Repaints with the new colour table before the contact list is filled.
        Me.Invalidate()
        Call adduser()

    End Sub

    ''' <summary>
    ''' add contact data to listbox
    ''' </summary>

    Public Sub adduser()

On Error GoTo ErrorHandler
        ' Clearing first lets adduser run again without duplicating entries; if the Contacts
        ' folder is Nothing, the list is left empty.
        CheckedListBox1.Items.Clear()
        Dim objfolder As MAPIFolder
        Dim x As Integer

        Dim objNS As Microsoft.Office.Interop.Outlook.NameSpace = g_olApp.GetNamespace("MAPI")
        objfolder = objNS.GetDefaultFolder(OlDefaultFolders.olFolderContacts)

        If objfolder Is Nothing Then
            Return
        End If

        Dim objContactItem As ContactItem
        objContactItem = TryCast(objfolder.Items.GetFirst, ContactItem)

        Dim numbers As String


        ' add detail
        For x = 1 To objfolder.Items.Count
            ' Items that are not contacts, such as distribution lists, and contacts with no mobile
            ' number are passed over.
            objContactItem = TryCast(objfolder.Items.Item(x), ContactItem)
            ' The loop runs from 1 to Count because Outlook item collections are 1-based.
            If Not IsNothing(objContactItem) AndAlso objContactItem.MobileTelephoneNumber <> "" Then

                numbers = objContactItem.MobileTelephoneNumber
                numbers = Me.ConvertNumber(numbers)
                ' Trimming each part and then each join removes the gaps left by empty name parts.
                ' For example, first "First", no middle and last "Last" gives "First", then "First
                ' Last"; with number "+44 20-1234" the item becomes "First Last;+44201234".
                CheckedListBox1.Items.Add(Trim(Trim(Trim(objContactItem.FirstName) & " " & Trim(objContactItem.MiddleName)) & " " & Trim(objContactItem.LastName)) & ";" & numbers)
            End If

        Next
        Exit Sub

ErrorHandler:
        ' Any Outlook error, including one on an item mid-loop, lands here: the message is shown
        ' and the entries already added stay in the list.
        MessageBoxEx.Show(Err.Description, ("EasySMS Outlook"), MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub


    ''' <summary>
    ''' form closing , return result
    ''' </summary>

    Public Sub FrmClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim number As String = ""
        Dim strItems As String()
        Dim recipients As New Queue
        ' Lines already in txtMobile are queued first, trimmed and de-duplicated, so they keep
        ' their order ahead of newly checked contacts.
        If frm_main.txtMobile.Text.Trim.Length > 0 Then

            ' Each piece is trimmed before use, so surrounding spaces or leftover line-break
            ' characters do not produce distinct entries.
            strItems = frm_main.txtMobile.Text.Trim.Split(ControlChars.CrLf)

            Dim i As Integer
            For i = 0 To strItems.Length - 1

                If recipients.Contains(strItems(i).Trim) Then

                Else

                    recipients.Enqueue(strItems(i).Trim)

                End If

            Next

        End If

        Dim x As Integer
        For x = 0 To Me.CheckedListBox1.CheckedItems.Count - 1

            ' Each checked item has the "name;number" form built by adduser. The last two ';'
            ' segments are taken as name and number and queued as "name : number", so "First
            ' Last;+44201234" becomes "First Last : +44201234".
            number = CheckedListBox1.CheckedItems.Item(x)

            strItems = (number.Split(";"))

            ' A contact is skipped if the same "name : number" line is already queued or if its
            ' bare number was typed into txtMobile, so one number is not added twice.
            If recipients.Contains((strItems(UBound(strItems) - 1).Trim & " : " & strItems(UBound(strItems)))) Or recipients.Contains(strItems(UBound(strItems)).Trim) Then

            Else

                recipients.Enqueue((strItems(UBound(strItems) - 1).Trim & " : " & strItems(UBound(strItems)).Trim))

            End If

        Next

        ' With nothing queued, txtMobile is left untouched.
        If recipients.Count > 0 Then

            frm_main.txtMobile.Text = ""

            Do
                frm_main.txtMobile.Text = frm_main.txtMobile.Text & recipients.Dequeue() & vbCrLf

            Loop Until recipients.Count = 0

            ' The final Trim removes the CrLf appended after the last recipient.
            frm_main.txtMobile.Text = frm_main.txtMobile.Text.Trim()

        End If

    End Sub

    ''' <summary>
    ''' Mark all item
    ''' </summary>

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

        Dim i As Integer
        For i = 0 To Me.CheckedListBox1.Items.Count - 1
            Me.CheckedListBox1.SetItemChecked(i, True)
        Next

    End Sub

    ''' <summary>
    ''' Unmark All item
    ''' </summary>

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click

        Dim i As Integer

        For i = 0 To Me.CheckedListBox1.Items.Count - 1
            Me.CheckedListBox1.SetItemChecked(i, False)

        Next

        ' Also clears the selection highlight, which unchecking alone leaves in place.
        CheckedListBox1.SelectedIndex = -1

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

    End Sub

    ''' <summary>
    ''' convert number to correct format
    ''' </summary>
    ''' <param name="number">mobile network number</param>
    ''' <returns>correct format number as string</returns>

    Private Function ConvertNumber(ByVal number As String) As String

        ' Keeps digits, plus a '+' only in first position: " +44 (0) 20-1234" trims to "+44 (0)
        ' 20-1234" and becomes "+440201234". A '+' anywhere else is dropped, and an empty or blank
        ' input returns "".
        Dim strNumber As String = ""
        Dim charArray As Char()
        charArray = number.Trim.ToCharArray

        If charArray.Length > 0 Then

            Dim i As Integer
            For i = 0 To charArray.Length - 1

                If i = 0 And charArray(i).Equals("+"c) Then
                    strNumber = strNumber & charArray(i)
                End If
                If Char.IsDigit(charArray(i)) Then
                    strNumber = strNumber & charArray(i)
                End If

            Next

        End If

        Return strNumber

    End Function
End Class
