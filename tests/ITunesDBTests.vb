' Checks the iTunesDB reader against databases built byte by byte with IPodDevice and against one
' prebuilt sample folder. Each test writes or points to a device folder, connects to it through
' IPodDevice.Connect and wraps the result in a new iTunesDB. It then compares the DataTables
' returned for songs, playlists and playlist entries with the values written. The zip test also
' compares the output of CompressiTunesDB with the database file on disk.
Imports System.IO.Compression

Public Class ITunesDBTests

    ''' <summary>
    ''' Every field has a distinct non-zero value, so a column read from the wrong offset, or not
    ''' read at all, shows up. The accented title checks UTF-16 decoding, and Volume -100 checks the
    ''' sign of a 4-byte field.
    ''' </summary>
    Private Shared ReadOnly FullSong As New IPodDevice.Song With {
        .Id = 101, .Title = "Señor Song", .Album = "Album A", .Artist = "Artist A", .Genre = "Rock",
        .Location = ":iPod_Control:Music:F00:ABCD.mp3", .Comment = "a comment", .Category = "a category",
        .Composer = "a composer", .Grouping = "a grouping", .Compilation = 1, .Rating = 80, .SkipShuffle = 1, .Bookmark = 1,
        .TrackNumber = 7, .TotalTracks = 12, .Year = 1999, .Bitrate = 192, .Volume = -100, .StartTime = 1500,
        .StopTime = 215400, .PlayCount = 42, .LastPlayed = &HE179A180UI, .Cd = 1, .TotalCds = 2}
    ''' <summary>
    ''' Only Id, Title and Location are set, so its other columns rest on the zero defaults.
    ''' </summary>
    Private Shared ReadOnly OtherSong As New IPodDevice.Song With {.Id = 102, .Title = "Other", .Location = ":iPod_Control:Music:F01:EFGH.m4a"}

    <Fact>
    Public Sub ReadsTheDeviceNameEverySongColumnAndThePlaylists()
        Using device As New TempFolder
            ' FullSong is written first, so it is row 0 below. The master playlist also comes
            ' first, and its name is the one GetiPodName must return.
            IPodDevice.Create(device.Path, {FullSong, OtherSong}, {
                IPodDevice.Playlist("Mark's iPod", &H1122334455667788L, {101, 102}, Master:=True),
                IPodDevice.Playlist("Road Trip", 77, {102, 101}),
                IPodDevice.Playlist("Podcasts", 78, {}, Podcast:=True),
                IPodDevice.Playlist("A Folder", 79, {}, Folder:=True)})
            Dim db As New iTunesDB(IPodDevice.Connect(device.Path))

            Assert.Equal("Mark's iPod", db.GetiPodName)
            Dim songs As DataTable = db.GetSongDataTable
            Assert.Equal(2, songs.Rows.Count)
            Dim song As DataRow = songs.Rows(0)
            ' One entry per expected column. dbsource has no Song field and is expected as 0, and
            ' lastplayed is the DateTime the reader makes of FullSong's raw LastPlayed value.
            Dim expected As New Dictionary(Of String, Object) From {
                {"index", 101}, {"title", "Señor Song"}, {"album", "Album A"}, {"artist", "Artist A"}, {"genre", "Rock"},
                {"comment", "a comment"}, {"category", "a category"}, {"composer", "a composer"}, {"grouping", "a grouping"},
                {"path", ":iPod_Control:Music:F00:ABCD.mp3"}, {"track", 7}, {"totaltracks", 12}, {"cd", 1}, {"totalcds", 2},
                {"year", 1999}, {"bitrate", 192}, {"rating", 80}, {"playcount", 42}, {"volumeadjustment", -100},
                {"starttime", 1500}, {"endtime", 215400}, {"excludefromshuffle", 1}, {"rememberbookmark", 1},
                {"iscompilation", 1}, {"dbsource", 0}, {"lastplayed", New DateTime(2023, 11, 14, 22, 13, 20)}}
            For Each column As KeyValuePair(Of String, Object) In expected
                Assert.Equal(column.Value, song(column.Key))
            Next
            ' Matching the column count means the table has no columns beyond these 26.
            Assert.Equal(expected.Count, songs.Columns.Count)

            Dim playlists As DataTable = db.GetPlaylistTable
            Assert.Equal({"Mark's iPod", "Road Trip", "Podcasts", "A Folder"}, playlists.Rows.Cast(Of DataRow).Select(Function(r) r("name")).ToArray)
            ' The master flag gives type 1, the podcast flag gives -1 and everything else gives 0;
            ' the folder flag shows only in isfolder.
            Assert.Equal({1, 0, -1, 0}, playlists.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("type"))).ToArray)
            Assert.Equal({False, False, False, True}, playlists.Rows.Cast(Of DataRow).Select(Function(r) CBool(r("isfolder"))).ToArray)
            ' The full 8-byte persistent id must come back, not just its low 4 bytes.
            Assert.Equal(&H1122334455667788L, playlists.Rows(0)("playlistid"))
            ' index is each playlist's position in the file, and no playlist has a parent.
            Assert.Equal({0, 1, 2, 3}, playlists.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("index"))).ToArray)
            Assert.All(playlists.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(0L, r("parentplaylistid")))

            Dim entries As DataTable = db.GetPlaylistSongTable
            ' Entries keep the mhip order within each playlist: the second playlist lists 102
            ' before 101, unlike the track order.
            Assert.Equal({"0:101", "0:102", "1:102", "1:101"}, entries.Rows.Cast(Of DataRow).Select(Function(r) r("playlistindex") & ":" & r("songindex")).ToArray)

            Assert.False(db.GetHasMediaLibraryDB)
            ' A directory named iTunes Library.itlp is enough for the check. A new connection and
            ' a new iTunesDB are made after it is created.
            Directory.CreateDirectory(Path.Combine(device.Path, "iPod_Control", "iTunes", "iTunes Library.itlp"))
            Assert.True(New iTunesDB(IPodDevice.Connect(device.Path)).GetHasMediaLibraryDB)
        End Using
    End Sub

    <Fact>
    Public Sub ReadsADatabaseWrittenByLibgpod()
        ' data/libgpod holds an iTunesDB that Debian's libgpod 0.8.3 wrote (itdb_write): three
        ' tracks, the master playlist "Real iPod", "Favourites" (Gamma, Alpha) and "Podcasts".
        Dim db As New iTunesDB(IPodDevice.Connect(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "libgpod")))
        ' The sample folder is found relative to the test output directory, so it has to ship with
        ' the build output.
        Assert.Equal("Real iPod", db.GetiPodName)
        Dim songs As DataRow() = db.GetSongDataTable.Rows.Cast(Of DataRow).ToArray
        Assert.Equal({"Alpha", "Beta", "Gamma"}, songs.Select(Function(r) r("title")))
        ' Song ids come from the file, 52 to 54 here, not from row positions.
        Assert.Equal({52, 53, 54}, songs.Select(Function(r) CInt(r("index"))))
        Assert.Equal({":iPod_Control:Music:F02:T2.mp3", "Jazz", "Real Artist"}, {songs(2)("path"), songs(2)("genre"), songs(2)("artist")})
        ' Every value comes from the third song. The shuffle and bookmark values check the
        ' long-header offsets in a file that IPodDevice did not write.
        Assert.Equal({2012, 60, 4, 20, 3000, 1, 0}, {"year", "rating", "playcount", "volumeadjustment", "endtime", "excludefromshuffle", "rememberbookmark"}.Select(Function(c) CInt(songs(2)(c))))
        Assert.Equal({1, 0, -1}, db.GetPlaylistTable.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("type"))))
        Assert.Equal(&H3DBC1960663726DDL, db.GetPlaylistTable.Rows(0)("playlistid"))
        ' DataTable.Select filters the entries of playlist 1. 54 comes before 52 because that is
        ' the playlist's own order, not the id order.
        Assert.Equal({"1:54", "1:52"}, db.GetPlaylistSongTable.Select("playlistindex = 1").Select(Function(r) r("playlistindex") & ":" & r("songindex")))
    End Sub

    <Fact>
    Public Sub EachCallHandsBackItsOwnSongTable()
        Using device As New TempFolder
            IPodDevice.Create(device.Path, {FullSong}, {IPodDevice.Playlist("iPod", 1, {101}, Master:=True)})
            Dim db As New iTunesDB(IPodDevice.Connect(device.Path))
            ' Removing a row from the first call's table must not show in the second call, so each
            ' call has to build its own table.
            db.GetSongDataTable.Rows.RemoveAt(0)
            Assert.Equal(1, db.GetSongDataTable.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AnOldShortTrackHeaderGivesZeroForTheFlagsItLacks()
        ' The first mhod follows the 0x9C-byte header, so +0xA5 falls on its length field, which
        ' a 200-character title makes non-zero.
        Dim old As New IPodDevice.Song With {.Id = 5, .Title = New String("x"c, 200), .SkipShuffle = 1, .Bookmark = 1, .Year = 2001}
        Using device As New TempFolder
            Directory.CreateDirectory(Path.Combine(device.Path, "iPod_Control", "iTunes"))
            ' Only the database is written, with no song files, because Create always uses the
            ' default header length.
            File.WriteAllBytes(Path.Combine(device.Path, "iPod_Control", "iTunes", "iTunesDB"),
                IPodDevice.Database({IPodDevice.Track(old, &H9C)}, {IPodDevice.Playlist("iPod", 1, {5}, Master:=True)}))
            Dim song As DataRow = New iTunesDB(IPodDevice.Connect(device.Path)).GetSongDataTable.Rows(0)
            ' Year at +0x34 lies inside the short header, so it still reads back.
            Assert.Equal(2001, song("year"))
            ' A 200-character title makes the mhod 24 + 16 + 400 = 440 = 0x1B8 bytes, stored as B8
            ' 01 00 00, so the byte at +0xA5 is 01. A reader that ignored the header length would
            ' report 1 here.
            Assert.Equal(0, song("excludefromshuffle"))
            Assert.Equal(0, song("rememberbookmark"))
        End Using
    End Sub

    <Fact>
    Public Sub CompressesTheDatabaseIntoAZipOrGivesEmptyWithoutOne()
        Using device As New TempFolder, target As New TempFolder
            IPodDevice.Create(device.Path, {FullSong}, {IPodDevice.Playlist("iPod", 1, {101}, Master:=True)})
            Dim iPod As SharePodLib.IPod = IPodDevice.Connect(device.Path)
            ' The zip goes into target.Path, and the returned path is checked to start there.
            Dim zipPath As String = iTunesDB.CompressiTunesDB(iPod, target.Path)
            Assert.StartsWith(target.Path, zipPath)
            Using zip As ZipArchive = ZipFile.OpenRead(zipPath), copy As New MemoryStream
                ' Single asserts that the archive has exactly one entry; its bytes must equal the
                ' iTunesDB file.
                zip.Entries.Single.Open.CopyTo(copy)
                Assert.Equal(File.ReadAllBytes(Path.Combine(device.Path, "iPod_Control", "iTunes", "iTunesDB")), copy.ToArray)
            End Using
            File.Delete(Path.Combine(device.Path, "iPod_Control", "iTunes", "iTunesDB"))
            ' With the database file deleted, the same IPod object gets an empty path back instead
            ' of an exception.
            Assert.Equal("", iTunesDB.CompressiTunesDB(iPod, target.Path))
        End Using
    End Sub

End Class
