' Runs the copy wizard end to end against a device folder written by IPodDevice.Create and the
' library reached through iTunesApp, then checks the copied files, the imported tracks and the
' playlists. StartWizard points the devices variable at a folder, sets whether iTunes counts as
' installed, empties the library, shows the wizard and clicks through to the device list; each
' test continues from there. Library and Playlist open a new iTunesApp on each call, so they read
' the library as it stands at that moment. The test runner disposes each test's instance, which
' deletes the songs folder under the chosen drive and closes the wizard.
Imports iTunesLib

''' <summary>
''' The wizard, created behind the licence check as Main would create it, run against a device
''' folder of the SharePodLib stand-in and the iTunes stand-in.
''' </summary>
Public Class WizardTests
    Implements IDisposable

    ''' <summary>
    ''' Sets every field the import carries over, so the first imported track can be checked field
    ''' by field; its file under F00 is the one a test deletes.
    ''' </summary>
    Private Shared ReadOnly First As New IPodDevice.Song With {
        .Id = 11, .Title = "First Song", .Album = "Album", .Artist = "Band", .Genre = "Rock", .Location = ":iPod_Control:Music:F00:AAAA.mp3",
        .Comment = "c", .Category = "cat", .Composer = "comp", .Grouping = "grp", .TrackNumber = 3, .TotalTracks = 9, .Cd = 1, .TotalCds = 2,
        .Year = 2001, .Rating = 60, .PlayCount = 5, .Volume = 51, .StartTime = 1000, .StopTime = 215400, .Compilation = 1, .SkipShuffle = 1,
        .Bookmark = 1, .LastPlayed = &HE179A180UI}
    ''' <summary>
    ''' Sets only what the folder layout needs; its .m4a extension shows that the copied name keeps
    ''' the device file's extension.
    ''' </summary>
    Private Shared ReadOnly Second As New IPodDevice.Song With {
        .Id = 12, .Title = "Second Song", .Album = "Album", .Artist = "Band", .Genre = "Rock", .Location = ":iPod_Control:Music:F01:BBBB.m4a"}

    ''' <summary>
    ''' Set by StartWizard and read by SongsRoot and Dispose; Nothing when a test never started the
    ''' wizard.
    ''' </summary>
    Private wizard As StepByStep

    ''' <summary>Closes the wizard and removes the songs it copied.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If wizard Is Nothing Then Return
        ' SongsRoot reads the selected drive, so the folder is removed only when a drive was
        ' chosen; a run stopped before the drive list leaves the index at -1.
        If wizard.cboDrive.SelectedIndex > -1 AndAlso Directory.Exists(SongsRoot) Then Directory.Delete(SongsRoot, True)
        wizard.Close()
    End Sub

    Private Shared Function MakeDevice(Folder As String) As String
        ' A master list holding both songs, an ordinary list with them reversed and an empty
        ' podcast list; the tests expect the first and last not to be recreated.
        IPodDevice.Create(Folder, {First, Second}, {
            IPodDevice.Playlist("Test iPod", 1, {11, 12}, Master:=True),
            IPodDevice.Playlist("Favourites", 2, {12, 11}),
            IPodDevice.Playlist("Podcasts", 3, {}, Podcast:=True)})
        Return Folder
    End Function

    Private Shared Function Library() As IITLibraryPlaylist
        Return New iTunesApp().LibraryPlaylist
    End Function

    Private Shared Function Playlist(Name As String) As IITUserPlaylist
        ' Gives Nothing when no playlist has that name, which the tests use to show a playlist was
        ' not made.
        Return New iTunesApp().LibrarySource.Playlists.ItemByName(Name)
    End Function

    Private Shared Function Names(Tracks As IITTrackCollection) As String()
        ' Keeps the collection's order, so comparisons also check playlist order.
        Return Tracks.Cast(Of IITTrack).Select(Function(t) t.Name).ToArray
    End Function

    ''' <summary>Starts the wizard on the device and clicks through to the device list.</summary>
    Private Function StartWizard(DeviceFolder As String, ITunesInstalled As Boolean) As StepByStep
        ' The device library looks for devices in this folder; the tests also pass folders without
        ' a device to reach the device-list checks.
        Environment.SetEnvironmentVariable(SharePodLib.SharePodLib.DevicesVariable, DeviceFolder)
        ' Decides whether the wizard sees iTunes as installed, which chooses between the import
        ' path and the question about copying to a drive only.
        IPodDevice.RegisterITunes(ITunesInstalled)
        ' Deletes item 1 until none remain, since the collection starts at 1 and shrinks with each
        ' delete, so no earlier test's tracks remain.
        While Library.Tracks.Count > 0
            Library.Tracks(1).Delete()
        End While
        wizard = New StepByStep
        wizard.Show()
        Assert.True(wizard.pnlStep1.Visible)
        ' The sync instructions appear here; OK goes on to the drive list, while Cancel stops the
        ' wizard and step 5 never shows.
        wizard.btnStart.PerformClick()
        If wizard.pnlStep5.Visible Then
            ' Each drive shows its free space, and the roomiest one is chosen first.
            Dim free As Double() = wizard.cboDrive.Items.Cast(Of String).Select(Function(d) Double.Parse(d.Split("("c)(1).Replace(" GB free)", ""))).ToArray
            Assert.Equal(Array.IndexOf(free, free.Max), wizard.cboDrive.SelectedIndex)
            ' Then the entry beginning "/ " is chosen, so SongsRoot builds the songs folder from
            ' that entry.
            wizard.cboDrive.SelectedIndex = wizard.cboDrive.Items.Cast(Of String).ToList.FindIndex(Function(d) d.StartsWith("/ "))
            wizard.btnStep5Continue.PerformClick()
            ' Step 7 appears in some runs only, so its button is clicked just when it is visible.
            If wizard.pnlStep7.Visible Then wizard.btnStep7Continue.PerformClick()
        End If
        Return wizard
    End Function

    ''' <summary>Where the wizard copies the songs: "&lt;drive&gt;\&lt;product&gt; Songs".</summary>
    Private Function SongsRoot() As String
        ' The drive entry's first two characters, then the product name and " Songs".
        Return wizard.cboDrive.Text.Substring(0, 2) & "\" & ProductOf(GetType(StepByStep)) & " Songs\"
    End Function

    <Fact>
    Public Sub CopiesEverySongIntoFoldersAndITunesAndMakesThePlaylistsAgain()
        Using device As New TempFolder, boxes As New MessageBoxes("OK")
            StartWizard(MakeDevice(device.Path), True)
            Assert.True(wizard.chkImportIntoiTunes.Checked)
            Assert.Equal("Test iPod", wizard.cboiPod.Text)
            wizard.btnStep6Continue.PerformClick()
            Assert.True(wizard.pnlStep8.Visible)
            ' The copy and import complete inside the click, so the results can be checked right
            ' after it.
            wizard.btnBeginCopy.PerformClick()

            Assert.True(wizard.pnlStep12.Visible)
            ' Only the sync instructions appeared, so the copy and import asked nothing else.
            Assert.Equal({"Before copying, turn off automatic syncing in iTunes: select the device in iTunes, check ""Manually manage music"" and click Apply, so that iTunes does not change the device while its songs are copied. Click OK once it is turned off, or Cancel to stop."}, boxes.Shown)
            ' Files are laid out as genre\artist\album with "artist - title" names; the content
            ' shows the right device file was copied.
            Assert.Equal("audio of First Song", File.ReadAllText(SongsRoot() & "Rock\Band\Album\Band - First Song.mp3"))
            Assert.True(File.Exists(SongsRoot() & "Rock\Band\Album\Band - Second Song.m4a"))

            ' Imported songs are also gathered in a playlist named after the product.
            Dim imported As IITUserPlaylist = Playlist(ProductOf(GetType(StepByStep)))
            Assert.Equal({"First Song", "Second Song"}, Names(imported.Tracks))
            Dim track As IITFileOrCDTrack = imported.Tracks(1)
            Assert.Equal({"Album", "Band", "Rock", "c", "cat", "comp", "grp"}, {track.Album, track.Artist, track.Genre, track.Comment, track.Category, track.Composer, track.Grouping})
            ' Start and stop go from milliseconds to seconds: 1000 becomes 1 and 215400 becomes
            ' 215, the fraction dropped; TotalCds 2 becomes DiscCount and Cd 1 DiscNumber.
            Assert.Equal({60, 5, 2, 1, 9, 3, 20, 2001, 1, 215}, {track.Rating, track.PlayedCount, track.DiscCount, track.DiscNumber, track.TrackCount, track.TrackNumber, track.VolumeAdjustment, track.Year, track.Start, track.Finish})
            ' Flags stored as 1 on the device arrive as True.
            Assert.Equal({True, True, True}, {track.Compilation, track.ExcludeFromShuffle, track.RememberBookmark})
            Assert.Equal(New DateTime(2023, 11, 14, 22, 13, 20), track.PlayedDate)

            ' The ordinary playlist keeps the device's order, Second before First.
            Assert.Equal({"Second Song", "First Song"}, Names(Playlist("Favourites").Tracks))
            ' The podcast and master lists are not recreated.
            Assert.Null(Playlist("Podcasts"))
            Assert.Null(Playlist("Test iPod"))
        End Using
    End Sub

    <Fact>
    Public Sub SkipsSongsAlreadyInITunesNumbersTakenNamesAndRefillsExistingPlaylists()
        Using device As New TempFolder, boxes As New MessageBoxes("OK")
            StartWizard(MakeDevice(device.Path), True)
            ' A library track with the same name, album and artist counts as present, so First
            ' Song is neither copied nor imported again.
            Dim known As IITTrack = Library.AddFile("/music/First Song.mp3").Tracks(1)
            known.Album = "Album"
            known.Artist = "Band"
            Dim favourites As IITUserPlaylist = Playlist("Favourites")
            ' Favourites may not exist yet; it is made here so the wizard finds an existing list
            ' holding a stray track.
            If favourites Is Nothing Then favourites = New iTunesApp().CreatePlaylist("Favourites")
            favourites.AddFile("/music/Stray.mp3")
            Directory.CreateDirectory(SongsRoot() & "Rock\Band\Album")
            ' A file already at Second Song's target makes the wizard number its copy _0001 rather
            ' than overwrite it.
            File.WriteAllText(SongsRoot() & "Rock\Band\Album\Band - Second Song.m4a", "already there")

            wizard.btnStep6Continue.PerformClick()
            wizard.btnBeginCopy.PerformClick()

            Assert.False(File.Exists(SongsRoot() & "Rock\Band\Album\Band - First Song.mp3"))
            Assert.Equal("already there", File.ReadAllText(SongsRoot() & "Rock\Band\Album\Band - Second Song.m4a"))
            Assert.Equal("audio of Second Song", File.ReadAllText(SongsRoot() & "Rock\Band\Album\Band - Second Song_0001.m4a"))
            Assert.Single(Names(Library.Tracks).Where(Function(n) n = "First Song"))
            ' Only the newly imported song goes into the product playlist.
            Assert.Equal({"Second Song"}, Names(Playlist(ProductOf(GetType(StepByStep))).Tracks))
            ' The stray track is gone: the existing list is emptied and refilled in device order,
            ' including the already-known First Song.
            Assert.Equal({"Second Song", "First Song"}, Names(favourites.Tracks))
        End Using
    End Sub

    <Fact>
    Public Sub WithoutITunesItAsksThenCopiesToTheDriveOnly()
        ' Yes answers the question about going on without iTunes.
        Using device As New TempFolder, boxes As New MessageBoxes("Yes")
            StartWizard(MakeDevice(device.Path), False)
            Assert.Equal({"iTunes does not seem to be installed. Do you want to go on and copy the songs to a drive only?"}, boxes.Shown)
            ' With no iTunes the import option is disabled and the summary shows (No) for it.
            Assert.False(wizard.chkImportIntoiTunes.Enabled)
            Assert.True(wizard.pnlStep6.Visible)
            Assert.EndsWith("(No)", wizard.lblStep7.Text)
            wizard.btnStep6Continue.PerformClick()
            wizard.btnBeginCopy.PerformClick()
            Assert.True(File.Exists(SongsRoot() & "Rock\Band\Album\Band - Second Song.m4a"))
            ' Nothing reached the library.
            Assert.Equal(0, Library.Tracks.Count)
        End Using
    End Sub

    <Fact>
    Public Sub CancelStopsTheCopyAfterTheCurrentSong()
        Using device As New TempFolder, boxes As New MessageBoxes("OK")
            StartWizard(MakeDevice(device.Path), False)
            wizard.btnStep6Continue.PerformClick()
            ' The copy message changes as a song starts; the handler presses Cancel on the first
            ' change while it is enabled, and the first song still finishes.
            AddHandler wizard.lblCopyMessage.TextChanged, Sub() If wizard.btnCancel.Enabled Then wizard.btnCancel.PerformClick()
            wizard.btnBeginCopy.PerformClick()
            Assert.Equal("Copying was cancelled.", wizard.lblCopyMessage.Text)
            Assert.True(File.Exists(SongsRoot() & "Rock\Band\Album\Band - First Song.mp3"))
            Assert.False(File.Exists(SongsRoot() & "Rock\Band\Album\Band - Second Song.m4a"))
            ' A cancelled copy never reaches the final step.
            Assert.False(wizard.pnlStep12.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ASongThatCannotBeCopiedIsLoggedAndTheLogOffered()
        ' OK answers the sync instructions; No declines to see the error list.
        Using device As New TempFolder, boxes As New MessageBoxes("OK", "No")
            StartWizard(MakeDevice(device.Path), True)
            ' Deleting the first song's device file makes its copy fail while the second still
            ' copies.
            File.Delete(Path.Combine(device.Path, "iPod_Control", "Music", "F00", "AAAA.mp3"))
            wizard.btnStep6Continue.PerformClick()
            wizard.btnBeginCopy.PerformClick()
            Assert.Equal("Some songs could not be copied. Do you want to see the list of errors?", boxes.Shown.Last)
            Assert.True(File.Exists(SongsRoot() & "Rock\Band\Album\Band - Second Song.m4a"))
            Assert.True(wizard.pnlStep12.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub RefusingTheSyncInstructionsStopsWithARedFlag()
        Using boxes As New MessageBoxes("Cancel")
            ' Cancel refuses the sync instructions at the start, so no device folder is needed.
            StartWizard("", True)
            Assert.Equal("Automatic syncing was not confirmed as turned off, so nothing will be copied. Restart the program to try again.", wizard.lblMessage.Text)
            Assert.False(wizard.pnlStep5.Visible)
            ' The pixel at (12, 12) samples each status image: red for the refused step, green for
            ' the one before.
            Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb, CType(wizard.picStatus2.Image, Bitmap).GetPixel(12, 12).ToArgb)
            Assert.Equal(Color.FromArgb(0, 160, 0).ToArgb, CType(wizard.picStatus1.Image, Bitmap).GetPixel(12, 12).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub TheDeviceListAsksForADeviceAndChecksAgain()
        Using device As New TempFolder, boxes As New MessageBoxes("OK")
            ' A folder that does not exist yields no device, so nothing is selected.
            StartWizard(Path.Combine(device.Path, "not-connected"), True)
            Assert.Equal(-1, wizard.cboiPod.SelectedIndex)
            wizard.mnuSupportCopyDatabase.PerformClick()
            wizard.btnStep6Continue.PerformClick()
            ' Skip(1) passes over the sync instructions; the copy-database menu and the continue
            ' button each ask for a device.
            Assert.Equal({"Please select an iPod, iPhone or iPad in the device list first.", "Please select an iPod, iPhone or iPad from the list."}, boxes.Shown.Skip(1))

            ' Pointing the variable at a real device lets the check button find it without
            ' restarting the wizard.
            Environment.SetEnvironmentVariable(SharePodLib.SharePodLib.DevicesVariable, MakeDevice(device.Path))
            wizard.btnCheckForiPods.PerformClick()
            Assert.Equal("Test iPod", wizard.cboiPod.Text)
            wizard.mnuSupportCopyDatabase.PerformClick()
            ' The saved path is the message's second line.
            Dim zipPath As String = boxes.Shown.Last.Split({Environment.NewLine}, StringSplitOptions.None)(1)
            Assert.StartsWith("A compressed copy of the device's database was saved to:", boxes.Shown.Last)
            Assert.True(File.Exists(zipPath))
            File.Delete(zipPath)
        End Using
    End Sub

End Class
