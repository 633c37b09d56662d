' Assembles iTunesDB bytes in memory and lays out a device folder for the tests. Song carries the
' per-track values. Track, Playlist and Database each wrap their parts with Chunk, which appends
' the child byte arrays to a zero-filled header, and Put writes the integer fields into that
' header at fixed offsets. Create writes the Database result plus one small file per song
' Location, Connect opens that folder through SharePodLib, and RegisterITunes adds or removes a
' registry entry for the iTunesLib assembly. Nothing is shared between calls; each method builds
' new arrays from its arguments.
Imports Microsoft.Win32

''' <summary>
''' Builds a device folder for the SharePodLib stand-in: an iTunesDB written chunk by chunk after
''' the layout in shared/itunesdb.md, and the song files under iPod_Control\Music.
''' </summary>
Public Class IPodDevice

    ''' <summary>
    ''' Plain field holder whose values Track writes into an mhit header and its string mhods. The
    ''' string fields start empty, so an unset one becomes a zero-length string mhod instead of
    ''' reaching Encoding.GetBytes as Nothing.
    ''' </summary>
    Public Class Song
        Public Id As Integer, Title As String = "", Album As String = "", Artist As String = "", Genre As String = ""
        Public Location As String = "", Comment As String = "", Category As String = "", Composer As String = "", Grouping As String = ""
        ''' <summary>
        ''' These are copied as single bytes, so a Rating, for example, must fit 0 to 255.
        ''' </summary>
        Public Compilation, Rating, SkipShuffle, Bookmark As Byte
        Public TrackNumber, TotalTracks, Year, Bitrate, Volume, StartTime, StopTime, PlayCount, Cd, TotalCds As Integer
        ''' <summary>
        ''' A UInteger widens to a non-negative Long, so the whole 32-bit range reaches Put intact.
        ''' </summary>
        Public LastPlayed As UInteger
    End Class

    ''' <summary>
    ''' Copies the first Size bytes of the 8-byte Long into Header at Offset, in the machine's byte
    ''' order, so on a little-endian machine the low-order bytes come first. For Value -100 and Size
    ''' 4 that is 9C FF FF FF, which reads back as the Int32 -100. Size must be 1 to 8 and Offset +
    ''' Size must fit Header, or Array.Copy throws.
    ''' </summary>
    Public Shared Sub Put(Header As Byte(), Offset As Integer, Value As Long, Optional Size As Integer = 4)
        Array.Copy(BitConverter.GetBytes(Value), 0, Header, Offset, Size)
    End Sub

    ''' <summary>A chunk whose +8 holds its total length, or Count where one is given.</summary>
    Public Shared Function Chunk(Id As String, HeaderLength As Integer, Children As IEnumerable(Of Byte()), Optional Count As Integer = -1, Optional Fields As Action(Of Byte()) = Nothing) As Byte()
        ' The header starts zero-filled, so any field that no caller sets reads as zero.
        Dim header(HeaderLength - 1) As Byte
        ' The id is written as ASCII from offset 0; every id used here has four characters.
        Encoding.ASCII.GetBytes(Id).CopyTo(header, 0)
        ' Children are flattened in order; an empty sequence gives an empty body.
        Dim body As Byte() = Children.SelectMany(Function(c) c).ToArray
        Put(header, 4, HeaderLength)
        ' List chunks pass Count to store their item count here instead of a length. Otherwise +8
        ' is header plus body: a 0x18 header with a 20-byte body gives 44.
        Put(header, 8, If(Count >= 0, Count, HeaderLength + body.Length))
        ' Fields runs after the standard fields, so it can overwrite them. It also runs before
        ' Chunk returns, so a lambda that captures a loop variable sees the current value.
        If Fields IsNot Nothing Then Fields(header)
        Return header.Concat(body).ToArray
    End Function

    Public Shared Function StringMhod(MhodType As Integer, Text As String) As Byte()
        ' A 16-byte prefix: +0 holds 1 and +4 the byte length of the text that follows.
        Dim body(15) As Byte
        ' This is UTF-16 little-endian, two bytes per character for plain text, so "Rock" gives 8
        ' text bytes and a chunk of 24 + 16 + 8 = 48 bytes.
        Dim textBytes As Byte() = Encoding.Unicode.GetBytes(Text)
        Put(body, 0, 1)
        Put(body, 4, textBytes.Length)
        ' The mhod type goes at header +0xC; Track relies on it to tell its ten mhods apart.
        Return Chunk("mhod", &H18, {body, textBytes}, Fields:=Sub(h) Put(h, &HC, MhodType))
    End Function

    ''' <summary>An mhod of a type that is no string, such as 52 or 100.</summary>
    Public Shared Function OtherMhod(MhodType As Integer) As Byte()
        ' The body is 40 bytes of 7 and holds no string, so the chunk is 24 + 40 = 64 bytes and
        ' can only be stepped over by its +8 length.
        Return Chunk("mhod", &H18, {Enumerable.Repeat(CByte(7), 40).ToArray}, Fields:=Sub(h) Put(h, &HC, MhodType))
    End Function

    ''' <summary>
    ''' The default header length of 0x184 leaves room for every offset written below; a test passes
    ''' a shorter one to build an older layout.
    ''' </summary>
    Public Shared Function Track(S As Song, Optional HeaderLength As Integer = &H184) As Byte()
        ' Ten mhods come in a fixed order, with the non-string type 52 between the strings. The
        ' count written at +0xC is taken from the length of this array.
        Dim mhods As Byte()() = {StringMhod(1, S.Title), StringMhod(2, S.Location), StringMhod(3, S.Album), StringMhod(4, S.Artist),
            StringMhod(5, S.Genre), OtherMhod(52), StringMhod(8, S.Comment), StringMhod(9, S.Category), StringMhod(12, S.Composer), StringMhod(13, S.Grouping)}
        Return Chunk("mhit", HeaderLength, mhods, Fields:=
            Sub(h)
                ' Single-byte fields are set directly. Multi-byte fields go through Put as 4
                ' bytes, so Volume -100 is stored in two's-complement form.
                Put(h, &HC, mhods.Length) : Put(h, &H10, S.Id) : h(&H1E) = S.Compilation : h(&H1F) = S.Rating
                Put(h, &H2C, S.TrackNumber) : Put(h, &H30, S.TotalTracks) : Put(h, &H34, S.Year) : Put(h, &H38, S.Bitrate)
                Put(h, &H40, S.Volume) : Put(h, &H44, S.StartTime) : Put(h, &H48, S.StopTime) : Put(h, &H50, S.PlayCount)
                Put(h, &H58, S.LastPlayed) : Put(h, &H5C, S.Cd) : Put(h, &H60, S.TotalCds)
                ' In a single-line If both colon-separated assignments are conditional. So neither
                ' byte is written when the header ends at or before +0xA6, where writing them
                ' would index past the array.
                If HeaderLength > &HA6 Then h(&HA5) = S.SkipShuffle : h(&HA6) = S.Bookmark
            End Sub)
    End Function

    ''' <summary>An mhyp with its name, a layout mhod and one mhip (each with a type-100 mhod) a track.</summary>
    Public Shared Function Playlist(Name As String, PersistentId As Long, TrackIds As Integer(), Optional Master As Boolean = False, Optional Podcast As Boolean = False, Optional Folder As Boolean = False) As Byte()
        ' Two mhods sit directly under the mhyp, which matches the 2 written at +0xC below; the
        ' mhips follow them.
        Dim children As New List(Of Byte()) From {StringMhod(1, Name), OtherMhod(100)}
        ' One mhip per id, in the given order, so {102, 101} keeps 102 first.
        For Each id As Integer In TrackIds
            ' Each mhip holds one type-100 mhod (the count 1 at +0xC) and the track id at +0x18.
            ' The Fields lambda runs inside Chunk, so it uses this iteration's id.
            children.Add(Chunk("mhip", &H4C, {OtherMhod(100)}, Fields:=Sub(h)
                                                                   Put(h, &HC, 1) : Put(h, &H18, id)
                                                               End Sub))
        Next
        Return Chunk("mhyp", &H6C, children, Fields:=
            Sub(h)
                ' +0x10 gets the track count and +0x1C the persistent id; this is the only Put
                ' here with Size 8.
                Put(h, &HC, 2) : Put(h, &H10, TrackIds.Length) : Put(h, &H1C, PersistentId, 8)
                ' The master, podcast and folder flags are single bytes set to 1 or 0.
                h(&H14) = CByte(If(Master, 1, 0)) : h(&H2A) = CByte(If(Podcast, 1, 0)) : h(&H2B) = CByte(If(Folder, 1, 0))
            End Sub)
    End Function

    ''' <summary>mhbd with the tracks (type 1), a podcast set (type 3) to skip, and the playlists (type 2).</summary>
    Public Shared Function Database(Tracks As Byte()(), Playlists As Byte()()) As Byte()
        ' Both lists store their item count at +8 instead of a length, for example 2 for two
        ' tracks.
        Dim trackList As Byte() = Chunk("mhlt", &H5C, Tracks, Count:=Tracks.Length)
        Dim playlistList As Byte() = Chunk("mhlp", &H5C, Playlists, Count:=Playlists.Length)
        ' The same playlistList bytes back both the type-3 and the type-2 set. Concat with ToArray
        ' copies them into the result, so sharing the array does not tie the sets together.
        Dim sets As Byte()() = {
            Chunk("mhsd", &H60, {trackList}, Fields:=Sub(h) Put(h, &HC, 1)),
            Chunk("mhsd", &H60, {playlistList}, Fields:=Sub(h) Put(h, &HC, 3)),
            Chunk("mhsd", &H60, {playlistList}, Fields:=Sub(h) Put(h, &HC, 2))}
        Return Chunk("mhbd", &H68, sets, Fields:=Sub(h)
                                                   ' +0x14 holds the number of sets, which is 3 here.
                                                   Put(h, &H10, &H19) : Put(h, &H14, sets.Length)
                                               End Sub)
    End Function

    ''' <summary>Writes the database and an audio file for each song into Folder.</summary>
    Public Shared Sub Create(Folder As String, Songs As Song(), Playlists As Byte()())
        ' The iTunes folder must exist before WriteAllBytes. CreateDirectory also makes
        ' iPod_Control, and it does nothing when both already exist.
        Directory.CreateDirectory(Path.Combine(Folder, "iPod_Control", "iTunes"))
        File.WriteAllBytes(Path.Combine(Folder, "iPod_Control", "iTunes", "iTunesDB"), Database(Songs.Select(Function(s) Track(s)).ToArray, Playlists))
        For Each s As Song In Songs
            ' Turns the colon path into a relative file path. On Windows,
            ' ":iPod_Control:Music:F00:ABCD.mp3" becomes iPod_Control\Music\F00\ABCD.mp3 under
            ' Folder.
            Dim songPath As String = Path.Combine(Folder, s.Location.TrimStart(":"c).Replace(":"c, Path.DirectorySeparatorChar))
            Directory.CreateDirectory(Path.GetDirectoryName(songPath))
            ' The body is only the title text, which is enough for the file to exist at its
            ' Location.
            File.WriteAllText(songPath, "audio of " & s.Title)
        Next
    End Sub

    ''' <summary>The device of the SharePodLib stand-in for Folder.</summary>
    Public Shared Function Connect(Folder As String) As SharePodLib.IPod
        ' Folder is passed through the process environment variable named by DevicesVariable,
        ' which is set before the lookup below. The variable stays set for the rest of the
        ' process.
        Environment.SetEnvironmentVariable(SharePodLib.SharePodLib.DevicesVariable, Folder)
        ' Takes the first device returned, using IPodLoadAction.DoNotLoadInitially.
        Return SharePodLib.IPod.GetAllConnectedIPods(SharePodLib.IPodLoadAction.DoNotLoadInitially)(0)
    End Function

    ''' <summary>Registers the iTunes stand-in as the installed iTunes, or removes it.</summary>
    Public Shared Sub RegisterITunes(Installed As Boolean)
        Const KEY As String = "applications\iTunes.exe\shell\open\command"
        If Installed Then
            ' Sets the key's default value to the quoted iTunesLib assembly path followed by "%1".
            ' CreateSubKey opens the key if it already exists.
            Registry.ClassesRoot.CreateSubKey(KEY).SetValue("", """" & GetType(iTunesLib.iTunesApp).Assembly.Location & """ ""%1""")
        Else
            ' Deletes the whole applications\iTunes.exe tree; False means no exception is thrown
            ' when it is already gone.
            Registry.ClassesRoot.DeleteSubKeyTree("applications\iTunes.exe", False)
        End If
    End Sub

End Class
