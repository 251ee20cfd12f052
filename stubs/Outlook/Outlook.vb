' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook) and the one Office type
' the ribbon designer names (Microsoft.Office.Core.RibbonControlSize): the members EasySMS calls.
' The profile holds one store, "Personal Folders", with the folders Contacts and Notes. Contacts are
' read from a tab-separated file (first line a header; columns FirstName, MiddleName, LastName,
' MobileTelephoneNumber, Categories, then an optional MessageClass, where IPM.DistList makes the line
' a distribution list); a saved note is written as a text file into a notes folder.
Imports System.IO

Namespace Microsoft.Office.Core
    Public Enum RibbonControlSize
        RibbonControlSizeRegular = 0
        RibbonControlSizeLarge = 1
    End Enum
End Namespace

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olNoteItem = 5
    End Enum

    Public Enum OlDefaultFolders
        olFolderContacts = 10
        olFolderNotes = 12
    End Enum

    Public Class Application
        Private ReadOnly _session As [NameSpace]
        Private ReadOnly _explorer As Explorer

        ''' <summary>Opens the profile: contacts from contactsFile, notes saved into notesFolder.</summary>
        Public Sub New(ByVal contactsFile As String, ByVal notesFolder As String)
            _session = New [NameSpace](contactsFile, notesFolder)
            _explorer = New Explorer(_session.GetDefaultFolder(OlDefaultFolders.olFolderContacts))
        End Sub

        Public Function GetNamespace(ByVal type As String) As [NameSpace]
            If type <> "MAPI" Then Throw New ArgumentException("Unknown namespace type: " & type)
            Return _session
        End Function

        Public Function ActiveExplorer() As Explorer
            Return _explorer
        End Function

        Public Function CreateItem(ByVal itemType As OlItemType) As Object
            If itemType = OlItemType.olNoteItem Then Return New NoteItem(_session.GetDefaultFolder(OlDefaultFolders.olFolderNotes))
            Throw New NotSupportedException("This Outlook cannot create items of type " & itemType.ToString)
        End Function
    End Class

    Public Class [NameSpace]
        Public ReadOnly Folders As New Folders
        Private ReadOnly _contacts As MAPIFolder
        Private ReadOnly _notes As MAPIFolder

        Friend Sub New(ByVal contactsFile As String, ByVal notesFolder As String)
            Dim store As New MAPIFolder("Personal Folders", Me, Nothing)
            Folders.Add(store)
            _contacts = New MAPIFolder("Contacts", store, Nothing)
            _notes = New MAPIFolder("Notes", store, notesFolder)
            store.Folders.Add(_contacts)
            store.Folders.Add(_notes)
            Dim lines() As String = File.ReadAllLines(contactsFile)
            For i As Integer = 1 To lines.Length - 1
                If lines(i).Trim.Length = 0 Then Continue For
                Dim f() As String = (lines(i) & vbTab & vbTab & vbTab & vbTab & vbTab).Split(ControlChars.Tab)
                If f(5) = "IPM.DistList" Then _contacts.Items.Add(New DistListItem) : Continue For
                Dim c As New ContactItem
                ' as in Outlook, a field left empty reads as ""
                c.FirstName = f(0) : c.MiddleName = f(1) : c.LastName = f(2)
                c.MobileTelephoneNumber = f(3)
                c.Categories = f(4)
                _contacts.Items.Add(c)
            Next
        End Sub

        Public Function GetDefaultFolder(ByVal folder As OlDefaultFolders) As MAPIFolder
            If folder = OlDefaultFolders.olFolderContacts Then Return _contacts
            If folder = OlDefaultFolders.olFolderNotes Then Return _notes
            Return Nothing
        End Function
    End Class

    Public Class MAPIFolder
        Public ReadOnly Property Name As String
        ''' <summary>The folder above, or the NameSpace for a store, as in Outlook.</summary>
        Public ReadOnly Property Parent As Object
        Public ReadOnly Property Folders As New Folders
        Public ReadOnly Property Items As New Items
        ''' <summary>Where notes saved into this folder are written (Nothing: not a notes folder).</summary>
        Friend ReadOnly DiskFolder As String

        Friend Sub New(ByVal name As String, ByVal parent As Object, ByVal diskFolder As String)
            Me.Name = name
            Me.Parent = parent
            Me.DiskFolder = diskFolder
        End Sub
    End Class

    ''' <summary>Sub-folders, found by name.</summary>
    Public Class Folders
        Private ReadOnly _list As New List(Of MAPIFolder)
        Friend Sub Add(ByVal folder As MAPIFolder)
            _list.Add(folder)
        End Sub
        Default Public ReadOnly Property Item(ByVal name As String) As MAPIFolder
            Get
                For Each f As MAPIFolder In _list
                    If String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase) Then Return f
                Next
                Throw New KeyNotFoundException("The folder """ & name & """ does not exist.")
            End Get
        End Property
    End Class

    ''' <summary>A folder's items, 1-based as in Outlook.</summary>
    Public Class Items
        Private ReadOnly _list As New List(Of Object)
        Friend Sub Add(ByVal item As Object)
            _list.Add(item)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return _list(index - 1)
            End Get
        End Property
        Public Function GetFirst() As Object
            Return If(_list.Count > 0, _list(0), Nothing)
        End Function
    End Class

    Public Class ContactItem
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property MobileTelephoneNumber As String
        Public Property Categories As String
    End Class

    ''' <summary>A distribution list, which a contacts folder holds beside its contacts.</summary>
    Public Class DistListItem
    End Class

    Public Class NoteItem
        Private ReadOnly _folder As MAPIFolder
        Private _file As String
        Public Property Body As String
        Public Property Categories As String

        Friend Sub New(ByVal folder As MAPIFolder)
            _folder = folder
        End Sub

        ''' <summary>Puts the note into the Notes folder and writes it to a text file there.</summary>
        Public Sub Save()
            If _file Is Nothing Then
                Directory.CreateDirectory(_folder.DiskFolder)
                _folder.Items.Add(Me)
                _file = Path.Combine(_folder.DiskFolder, String.Format("note-{0:yyyyMMdd-HHmmss}-{1}.txt", Now, _folder.Items.Count))
            End If
            File.WriteAllText(_file, "Categories: " & Categories & Environment.NewLine & Environment.NewLine & Body & Environment.NewLine)
        End Sub
    End Class

    Public Class Explorer
        Public ReadOnly Property CurrentFolder As MAPIFolder
        Friend Sub New(ByVal folder As MAPIFolder)
            CurrentFolder = folder
        End Sub
    End Class

    Public Class Inspector
    End Class

End Namespace
