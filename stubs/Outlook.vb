' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook). Outlook is a host
' program that is not on this machine: this keeps a tree of folders in memory, with only the
' members that OutlookFolderControl and the example call. Each folder gets its own ids.
Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
        olAppointmentItem = 1
        olContactItem = 2
        olTaskItem = 3
        olJournalItem = 4
        olNoteItem = 5
        olPostItem = 6
        olDistributionListItem = 7
    End Enum

    Public Class Application
        Private ReadOnly mapi As New [NameSpace]

        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return mapi
        End Function
    End Class

    Public Class [NameSpace]
        ''' <summary>The top-level stores.</summary>
        Public ReadOnly Property Folders As New Folders(Nothing)
    End Class

    Public Class Folders
        Implements IEnumerable

        Private Shared lastId As Integer = 0
        Private ReadOnly items As New List(Of MAPIFolder)
        Private ReadOnly owner As MAPIFolder

        Friend Sub New(ByVal Owner As MAPIFolder)
            Me.owner = Owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        ''' <summary>A folder of the given type, or of its parent's type when none is given.</summary>
        Public Function Add(ByVal Name As String, Optional ByVal Type As Object = Nothing) As MAPIFolder
            lastId += 1
            Dim entryId As String = lastId.ToString("X8")
            Dim itemType As OlItemType = OlItemType.olMailItem
            If Type IsNot Nothing Then
                itemType = CType(Type, OlItemType)
            ElseIf owner IsNot Nothing Then
                itemType = owner.DefaultItemType
            End If
            Dim folder As New MAPIFolder(Name, If(owner Is Nothing, entryId, owner.StoreID), entryId, itemType)
            items.Add(folder)
            Return folder
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public Class MAPIFolder
        Public ReadOnly Property Name As String
        Public ReadOnly Property StoreID As String
        Public ReadOnly Property EntryID As String
        Public ReadOnly Property DefaultItemType As OlItemType
        Public ReadOnly Property Folders As Folders

        Friend Sub New(ByVal Name As String, ByVal StoreID As String, ByVal EntryID As String, ByVal DefaultItemType As OlItemType)
            Me.Name = Name
            Me.StoreID = StoreID
            Me.EntryID = EntryID
            Me.DefaultItemType = DefaultItemType
            Folders = New Folders(Me)
        End Sub
    End Class

End Namespace
