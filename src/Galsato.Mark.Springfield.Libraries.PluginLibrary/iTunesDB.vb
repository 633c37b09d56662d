Imports System.IO
Imports System.IO.Compression
Imports System.Text

''' <summary>
''' Reads the songs and playlists of a device's iTunesDB file (iPod_Control\iTunes\iTunesDB): a
''' tree of chunks, each starting with a 4-letter id and its header length. Chunks and fields
''' that are not needed are skipped by their lengths.
''' </summary>
Public Class iTunesDB

    Private Const DB_FILE As String = "iPod_Control\iTunes\iTunesDB"
    Private Shared ReadOnly MacEpoch As New DateTime(1904, 1, 1)

    Private songTable As New DataTable("songs")
    Private playlistTable As New DataTable("playlists")
    Private playlistSongTable As New DataTable("playlistsongs")
    Private iPodName As String = ""
    Private hasMediaLibraryDB As Boolean
    Private data As Byte()

    Public Sub New(ByVal iPod As SharePodLib.IPod)
        For Each name As String In New String() {"title", "album", "artist", "genre", "comment", "category", "composer", "grouping", "path"}
            songTable.Columns.Add(name, GetType(String)).DefaultValue = ""
        Next
        songTable.Columns.Add("index", GetType(Int32))
        For Each name As String In New String() {"track", "totaltracks", "cd", "totalcds", "year", "bitrate", "rating", "playcount", "volumeadjustment", "starttime", "endtime", "excludefromshuffle", "rememberbookmark", "iscompilation", "dbsource"}
            songTable.Columns.Add(name, GetType(Int32)).DefaultValue = 0
        Next
        songTable.Columns.Add("lastplayed", GetType(DateTime))
        playlistTable.Columns.Add("index", GetType(Int32))
        playlistTable.Columns.Add("playlistid", GetType(Int64))
        playlistTable.Columns.Add("parentplaylistid", GetType(Int64))
        playlistTable.Columns.Add("name", GetType(String))
        playlistTable.Columns.Add("isfolder", GetType(Boolean))
        playlistTable.Columns.Add("type", GetType(Int32))
        playlistSongTable.Columns.Add("playlistindex", GetType(Int32))
        playlistSongTable.Columns.Add("songindex", GetType(Int32))

        Dim drive As String = iPod.FileSystem.DriveLetter
        Dim mediaLibrary As String = drive & "iPod_Control\iTunes\iTunes Library.itlp"
        hasMediaLibraryDB = File.Exists(mediaLibrary) OrElse Directory.Exists(mediaLibrary)
        data = File.ReadAllBytes(drive & DB_FILE)

        ' mhbd: its data sets (mhsd) follow its header; type 1 holds the tracks, type 2 the playlists.
        Dim pos As Integer = ReadInt(0, 4)
        For i As Integer = 1 To ReadInt(0, &H14)
            Dim child As Integer = pos + ReadInt(pos, 4)
            Select Case ReadInt(pos, &HC)
                Case 1 : ReadTracks(child)
                Case 2 : ReadPlaylists(child)
            End Select
            pos += ReadInt(pos, 8)
        Next
        data = Nothing
    End Sub

    Private Function ReadInt(ByVal Pos As Integer, ByVal Offset As Integer) As Integer
        Return BitConverter.ToInt32(data, Pos + Offset)
    End Function

    ''' <summary>A header field, or 0 where the chunk's header is too short to hold it.</summary>
    Private Function Field(ByVal Chunk As Integer, ByVal Offset As Integer, ByVal Size As Integer) As Long
        If Offset + Size > ReadInt(Chunk, 4) Then Return 0
        Select Case Size
            Case 1 : Return data(Chunk + Offset)
            Case 4 : Return ReadInt(Chunk, Offset)
            Case Else : Return BitConverter.ToInt64(data, Chunk + Offset)
        End Select
    End Function

    Private Function ChunkId(ByVal Pos As Integer) As String
        Return Encoding.ASCII.GetString(data, Pos, 4)
    End Function

    ''' <summary>The text of a string mhod, or Nothing for other mhod types.</summary>
    Private Function MhodString(ByVal Pos As Integer, ByRef MhodType As Integer) As String
        MhodType = ReadInt(Pos, &HC)
        Select Case MhodType
            Case 1, 2, 3, 4, 5, 8, 9, 12, 13
                Return Encoding.Unicode.GetString(data, Pos + &H28, ReadInt(Pos, &H1C))
        End Select
        Return Nothing
    End Function

    ''' <summary>mhlt: a count of mhit tracks, each followed by its mhod strings.</summary>
    Private Sub ReadTracks(ByVal mhlt As Integer)
        Dim pos As Integer = mhlt + ReadInt(mhlt, 4)
        For i As Integer = 1 To ReadInt(mhlt, 8)
            Dim row As DataRow = songTable.NewRow
            row("index") = ReadInt(pos, &H10)
            row("iscompilation") = Field(pos, &H1E, 1)
            row("rating") = Field(pos, &H1F, 1)
            row("track") = Field(pos, &H2C, 4)
            row("totaltracks") = Field(pos, &H30, 4)
            row("year") = Field(pos, &H34, 4)
            row("bitrate") = Field(pos, &H38, 4)
            row("volumeadjustment") = Field(pos, &H40, 4)
            row("starttime") = Field(pos, &H44, 4)
            row("endtime") = Field(pos, &H48, 4)
            row("playcount") = Field(pos, &H50, 4)
            row("lastplayed") = MacEpoch.AddSeconds(Field(pos, &H58, 4) And &HFFFFFFFFL)
            row("cd") = Field(pos, &H5C, 4)
            row("totalcds") = Field(pos, &H60, 4)
            row("excludefromshuffle") = Field(pos, &HA5, 1)
            row("rememberbookmark") = Field(pos, &HA6, 1)

            Dim mhod As Integer = pos + ReadInt(pos, 4)
            For j As Integer = 1 To ReadInt(pos, &HC)
                Dim mhodType As Integer
                Dim text As String = MhodString(mhod, mhodType)
                If text IsNot Nothing Then
                    Select Case mhodType
                        Case 1 : row("title") = text
                        Case 2 : row("path") = text
                        Case 3 : row("album") = text
                        Case 4 : row("artist") = text
                        Case 5 : row("genre") = text
                        Case 8 : row("comment") = text
                        Case 9 : row("category") = text
                        Case 12 : row("composer") = text
                        Case 13 : row("grouping") = text
                    End Select
                End If
                mhod += ReadInt(mhod, 8)
            Next
            songTable.Rows.Add(row)
            pos += ReadInt(pos, 8)
        Next
    End Sub

    ''' <summary>mhlp: a count of mhyp playlists, each holding mhods (its name) and mhip entries.</summary>
    Private Sub ReadPlaylists(ByVal mhlp As Integer)
        Dim pos As Integer = mhlp + ReadInt(mhlp, 4)
        For i As Integer = 0 To ReadInt(mhlp, 8) - 1
            Dim row As DataRow = playlistTable.NewRow
            row("index") = i
            row("playlistid") = Field(pos, &H1C, 8)
            row("parentplaylistid") = 0L
            row("name") = ""
            row("isfolder") = Field(pos, &H2B, 1) = 1
            If Field(pos, &H14, 1) = 1 Then
                row("type") = 1
            ElseIf Field(pos, &H2A, 1) = 1 Then
                row("type") = -1
            Else
                row("type") = 0
            End If

            Dim child As Integer = pos + ReadInt(pos, 4)
            Do While child < pos + ReadInt(pos, 8)
                If ChunkId(child) = "mhip" Then
                    playlistSongTable.Rows.Add(i, ReadInt(child, &H18))
                Else
                    Dim mhodType As Integer
                    Dim text As String = MhodString(child, mhodType)
                    If mhodType = 1 Then row("name") = text
                End If
                child += ReadInt(child, 8)
            Loop
            If CInt(row("type")) = 1 Then iPodName = CStr(row("name"))
            playlistTable.Rows.Add(row)
            pos += ReadInt(pos, 8)
        Next
    End Sub

    ''' <summary>The device's name: the name of its master playlist.</summary>
    Public Function GetiPodName() As String
        Return iPodName
    End Function

    ''' <summary>One row per track; each call hands back its own copy.</summary>
    Public Function GetSongDataTable() As DataTable
        Return songTable.Copy
    End Function

    Public Function GetPlaylistTable() As DataTable
        Return playlistTable.Copy
    End Function

    ''' <summary>One row per playlist entry, in the playlist's order.</summary>
    Public Function GetPlaylistSongTable() As DataTable
        Return playlistSongTable.Copy
    End Function

    ''' <summary>Whether the device also holds an iPhone-style media library database.</summary>
    Public Function GetHasMediaLibraryDB() As Boolean
        Return hasMediaLibraryDB
    End Function

    ''' <summary>
    ''' Writes the device's iTunesDB as a zip into Folder and returns the zip's path, or "" when
    ''' the device has no database.
    ''' </summary>
    Public Shared Function CompressiTunesDB(ByVal iPod As SharePodLib.IPod, ByVal Folder As String) As String
        Dim source As String = iPod.FileSystem.DriveLetter & DB_FILE
        If Not File.Exists(source) Then Return ""
        Dim zipPath As String = Path.Combine(Folder, "iTunesDB_" & DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".zip")
        If File.Exists(zipPath) Then File.Delete(zipPath)
        Using zip As ZipArchive = ZipFile.Open(zipPath, ZipArchiveMode.Create)
            zip.CreateEntryFromFile(source, "iTunesDB")
        End Using
        Return zipPath
    End Function

End Class
