' Stand-in for iTunes' COM object model (iTunesLib). iTunes is a host program that is not on this
' machine: this keeps one library in memory, shared by every iTunesApp (iTunes runs once), with
' only the members that the wizard calls. Collections are 1-based.
Namespace iTunesLib

    Public Enum ITPlaylistKind
        ITPlaylistKindUnknown = 0
        ITPlaylistKindLibrary = 1
        ITPlaylistKindUser = 2
        ITPlaylistKindCD = 3
        ITPlaylistKindDevice = 4
        ITPlaylistKindRadioTuner = 5
    End Enum

    Public Enum ITPlaylistSearchField
        ITPlaylistSearchFieldAll = 0
        ITPlaylistSearchFieldVisible = 1
        ITPlaylistSearchFieldArtists = 2
        ITPlaylistSearchFieldAlbums = 3
        ITPlaylistSearchFieldComposers = 4
        ITPlaylistSearchFieldSongNames = 5
    End Enum

    Public Interface IITTrack
        Property Name As String
        Property Album As String
        Property Artist As String
        Property Genre As String
        Property Comment As String
        Property Composer As String
        Property Grouping As String
        Property Rating As Integer
        Property PlayedCount As Integer
        Property PlayedDate As Date
        Property DiscCount As Integer
        Property DiscNumber As Integer
        Property TrackCount As Integer
        Property TrackNumber As Integer
        Property VolumeAdjustment As Integer
        Property Year As Integer
        Property Start As Integer
        Property Finish As Integer
        Property Compilation As Boolean
        Sub Delete()
    End Interface

    Public Interface IITFileOrCDTrack
        Inherits IITTrack
        Property ExcludeFromShuffle As Boolean
        Property RememberBookmark As Boolean
        Property Category As String
    End Interface

    Public Interface IITTrackCollection
        Inherits IEnumerable
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal Index As Integer) As IITTrack
    End Interface

    Public Interface IITOperationStatus
        ReadOnly Property InProgress As Boolean
        ReadOnly Property Tracks As IITTrackCollection
    End Interface

    Public Interface IITPlaylist
        ReadOnly Property Name As String
        ReadOnly Property Kind As ITPlaylistKind
        ReadOnly Property PlaylistID As Integer
        ReadOnly Property Tracks As IITTrackCollection
        Function Search(ByVal SearchText As String, ByVal SearchFields As ITPlaylistSearchField) As IITTrackCollection
    End Interface

    Public Interface IITLibraryPlaylist
        Inherits IITPlaylist
        Function AddFile(ByVal FilePath As String) As IITOperationStatus
    End Interface

    Public Interface IITUserPlaylist
        Inherits IITPlaylist
        ReadOnly Property Smart As Boolean
        Function AddFile(ByVal FilePath As String) As IITOperationStatus
        Function AddTrack(ByVal iTrackToAdd As Object) As IITTrack
        Function CreatePlaylist(ByVal PlaylistName As String) As IITPlaylist
        Function CreateFolder(ByVal FolderName As String) As IITPlaylist
    End Interface

    Public Interface IITPlaylistCollection
        Inherits IEnumerable
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal Index As Integer) As IITPlaylist
        ReadOnly Property ItemByName(ByVal Name As String) As IITPlaylist
    End Interface

    Public Interface IITSource
        ReadOnly Property Playlists As IITPlaylistCollection
    End Interface

    Public Class iTunesApp
        Private Shared ReadOnly library As New LibraryPlaylist
        Private Shared ReadOnly source As New Source

        Public ReadOnly Property LibraryPlaylist As IITLibraryPlaylist
            Get
                Return library
            End Get
        End Property

        Public ReadOnly Property LibrarySource As IITSource
            Get
                Return source
            End Get
        End Property

        Public Function CreatePlaylist(ByVal PlaylistName As String) As IITPlaylist
            Return New UserPlaylist(PlaylistName, False, Nothing)
        End Function

        Public Function CreateFolder(ByVal FolderName As String) As IITPlaylist
            Return New UserPlaylist(FolderName, True, Nothing)
        End Function

        Friend Shared Function AddToLibrary(ByVal FilePath As String) As Track
            ' The track's name is the file name without its extension, after backslashes become
            ' the platform's separator, and every other field keeps its default. Real iTunes reads
            ' these values from the file's own tags.
            Dim newTrack As New Track With {.Name = Path.GetFileNameWithoutExtension(FilePath.Replace("\"c, Path.DirectorySeparatorChar))}
            library.Items.Add(newTrack)
            Return newTrack
        End Function
    End Class

    Public Class Source
        Implements IITSource

        Friend Shared ReadOnly UserPlaylists As New List(Of UserPlaylist)

        Public ReadOnly Property Playlists As IITPlaylistCollection Implements IITSource.Playlists
            Get
                ' Only user playlists and folders are listed here. The library source in iTunes
                ' also lists its library playlist.
                Return New PlaylistCollection(UserPlaylists.ToArray())
            End Get
        End Property
    End Class

    Public Class PlaylistCollection
        Implements IITPlaylistCollection

        Private ReadOnly items As UserPlaylist()

        Friend Sub New(ByVal Items As UserPlaylist())
            Me.items = Items
        End Sub

        Public ReadOnly Property Count As Integer Implements IITPlaylistCollection.Count
            Get
                Return items.Length
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As IITPlaylist Implements IITPlaylistCollection.Item
            Get
                Return items(Index - 1)
            End Get
        End Property

        Public ReadOnly Property ItemByName(ByVal Name As String) As IITPlaylist Implements IITPlaylistCollection.ItemByName
            Get
                Return Array.Find(items, Function(p) p.Name = Name)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public MustInherit Class Playlist
        Implements IITPlaylist

        Private Shared lastId As Integer = 0
        Friend ReadOnly Items As New List(Of Track)

        Friend Sub New(ByVal Name As String)
            Me.Name = Name
            lastId += 1
            PlaylistID = lastId
        End Sub

        Public ReadOnly Property Name As String Implements IITPlaylist.Name
        Public ReadOnly Property PlaylistID As Integer Implements IITPlaylist.PlaylistID
        Public MustOverride ReadOnly Property Kind As ITPlaylistKind Implements IITPlaylist.Kind

        Public ReadOnly Property Tracks As IITTrackCollection Implements IITPlaylist.Tracks
            Get
                Return New TrackCollection(Items.ToArray(), Me)
            End Get
        End Property

        ''' <summary>The tracks whose name holds the text, ignoring case, or Nothing.</summary>
        Public Function Search(ByVal SearchText As String, ByVal SearchFields As ITPlaylistSearchField) As IITTrackCollection Implements IITPlaylist.Search
            ' SearchFields is ignored here, so only track names are matched, whereas iTunes
            ' searches the fields it is given, such as artists or albums.
            Dim found As Track() = Items.FindAll(Function(t) t.Name.IndexOf(SearchText, StringComparison.OrdinalIgnoreCase) > -1).ToArray()
            If found.Length = 0 Then Return Nothing
            Return New TrackCollection(found, Me)
        End Function
    End Class

    Public Class LibraryPlaylist
        Inherits Playlist
        Implements IITLibraryPlaylist

        Friend Sub New()
            MyBase.New("Library")
        End Sub

        Public Overrides ReadOnly Property Kind As ITPlaylistKind
            Get
                Return ITPlaylistKind.ITPlaylistKindLibrary
            End Get
        End Property

        Public Function AddFile(ByVal FilePath As String) As IITOperationStatus Implements IITLibraryPlaylist.AddFile
            Return New OperationStatus(iTunesApp.AddToLibrary(FilePath))
        End Function
    End Class

    Public Class UserPlaylist
        Inherits Playlist
        Implements IITUserPlaylist

        Friend Sub New(ByVal Name As String, ByVal IsFolder As Boolean, ByVal Parent As UserPlaylist)
            MyBase.New(Name)
            Me.IsFolder = IsFolder
            Me.Parent = Parent
            Source.UserPlaylists.Add(Me)
        End Sub

        Public ReadOnly Property IsFolder As Boolean
        ''' <summary>The folder holding this playlist, or Nothing at the top level.</summary>
        Public ReadOnly Property Parent As IITUserPlaylist

        Public Overrides ReadOnly Property Kind As ITPlaylistKind
            Get
                Return ITPlaylistKind.ITPlaylistKindUser
            End Get
        End Property

        Public ReadOnly Property Smart As Boolean Implements IITUserPlaylist.Smart
            Get
                ' Always False here, since the stub makes no smart playlists, while iTunes reports
                ' True for a smart playlist.
                Return False
            End Get
        End Property

        ''' <summary>Adds the file to the library and to this playlist.</summary>
        Public Function AddFile(ByVal FilePath As String) As IITOperationStatus Implements IITUserPlaylist.AddFile
            Dim newTrack As Track = iTunesApp.AddToLibrary(FilePath)
            Items.Add(newTrack)
            Return New OperationStatus(newTrack)
        End Function

        Public Function AddTrack(ByVal iTrackToAdd As Object) As IITTrack Implements IITUserPlaylist.AddTrack
            Items.Add(CType(iTrackToAdd, Track))
            Return CType(iTrackToAdd, Track)
        End Function

        Public Function CreatePlaylist(ByVal PlaylistName As String) As IITPlaylist Implements IITUserPlaylist.CreatePlaylist
            Return New UserPlaylist(PlaylistName, False, Me)
        End Function

        Public Function CreateFolder(ByVal FolderName As String) As IITPlaylist Implements IITUserPlaylist.CreateFolder
            Return New UserPlaylist(FolderName, True, Me)
        End Function
    End Class

    Public Class TrackCollection
        Implements IITTrackCollection

        Private ReadOnly items As Track()
        Private ReadOnly owner As Playlist

        Friend Sub New(ByVal Items As Track(), ByVal Owner As Playlist)
            Me.items = Items
            Me.owner = Owner
        End Sub

        Public ReadOnly Property Count As Integer Implements IITTrackCollection.Count
            Get
                Return items.Length
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As IITTrack Implements IITTrackCollection.Item
            Get
                ' One Track object is shared by every playlist holding it, so each read moves
                ' Owner and Delete acts on the playlist that handed the track out last. In iTunes,
                ' each track object belongs to the playlist it came from.
                items(Index - 1).Owner = owner
                Return items(Index - 1)
            End Get
        End Property

        Public Iterator Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            For Index As Integer = 1 To items.Length
                Yield Item(Index)
            Next
        End Function
    End Class

    Public Class OperationStatus
        Implements IITOperationStatus

        Private ReadOnly added As Track

        Friend Sub New(ByVal Added As Track)
            Me.added = Added
        End Sub

        Public ReadOnly Property InProgress As Boolean Implements IITOperationStatus.InProgress
            Get
                ' Always False because the stub adds the file at once, while in iTunes the add can
                ' still be running when AddFile returns.
                Return False
            End Get
        End Property

        Public ReadOnly Property Tracks As IITTrackCollection Implements IITOperationStatus.Tracks
            Get
                ' This collection has no owner, so reading the track through it clears the track's
                ' Owner, and a later Delete then removes it nowhere. In iTunes, deleting a library
                ' track removes it from the library.
                Return New TrackCollection({added}, Nothing)
            End Get
        End Property
    End Class

    Public Class Track
        Implements IITFileOrCDTrack

        ''' <summary>The playlist whose collection handed out this track last; Delete removes it there.</summary>
        Friend Owner As Playlist

        Public Property Name As String Implements IITTrack.Name
        Public Property Album As String = "" Implements IITTrack.Album
        Public Property Artist As String = "" Implements IITTrack.Artist
        Public Property Genre As String = "" Implements IITTrack.Genre
        Public Property Comment As String = "" Implements IITTrack.Comment
        Public Property Composer As String = "" Implements IITTrack.Composer
        Public Property Grouping As String = "" Implements IITTrack.Grouping
        Public Property Category As String = "" Implements IITFileOrCDTrack.Category
        Public Property Rating As Integer Implements IITTrack.Rating
        Public Property PlayedCount As Integer Implements IITTrack.PlayedCount
        Public Property PlayedDate As Date Implements IITTrack.PlayedDate
        Public Property DiscCount As Integer Implements IITTrack.DiscCount
        Public Property DiscNumber As Integer Implements IITTrack.DiscNumber
        Public Property TrackCount As Integer Implements IITTrack.TrackCount
        Public Property TrackNumber As Integer Implements IITTrack.TrackNumber
        Public Property VolumeAdjustment As Integer Implements IITTrack.VolumeAdjustment
        Public Property Year As Integer Implements IITTrack.Year
        Public Property Start As Integer Implements IITTrack.Start
        Public Property Finish As Integer Implements IITTrack.Finish
        Public Property Compilation As Boolean Implements IITTrack.Compilation
        Public Property ExcludeFromShuffle As Boolean Implements IITFileOrCDTrack.ExcludeFromShuffle
        Public Property RememberBookmark As Boolean Implements IITFileOrCDTrack.RememberBookmark

        ''' <summary>Removes the track from its playlist; from the library, it leaves every playlist.</summary>
        Public Sub Delete() Implements IITTrack.Delete
            If TypeOf Owner Is LibraryPlaylist Then
                For Each list As Playlist In Source.UserPlaylists
                    list.Items.RemoveAll(Function(t) t Is Me)
                Next
            End If
            If Owner IsNot Nothing Then Owner.Items.Remove(Me)
        End Sub
    End Class

End Namespace
