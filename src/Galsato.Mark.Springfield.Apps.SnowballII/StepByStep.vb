Imports Galsato.Mark.Springfield.Libraries
Imports Galsato.Mark.Springfield.Libraries.PluginLibrary
Imports System.Resources
Imports iTunesLib
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Collections.Generic
Imports Microsoft.Win32

Public Class StepByStep
    Inherits System.Windows.Forms.Form

    Private currentStep As Int32 = 0
    Private textRes As ResourceManager = New ResourceManager("Galsato.Mark.Springfield.Apps.SnowballII.AppText", System.Reflection.Assembly.GetExecutingAssembly)
    Private copyCancelled As Boolean = False
    Private iPodDB As PluginLibrary.iTunesDB
    Private iTunesInstalled As Boolean = True
    Private iPodsConnected As New ArrayList
    Private thisiPod As SharePodLib.IPod = Nothing

#Region " Windows Form Designer generated code "

    Private Declare Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, _
    ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Boolean) As _
    Integer

    Private Const BCM_SETSHIELD = 5644

#End Region

''' <summary>
''' All nine flags start white and all panels hidden; the first NextStep then shows step 1.
''' </summary>
Private Sub StepByStep_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Application.ProductName
        mnuAbout.Text = String.Format(textRes.GetString("MNU_ABOUT"), Application.ProductName)

        SetFlag(1, "flagwhite.png")
        SetFlag(2, "flagwhite.png")
        SetFlag(3, "flagwhite.png")
        SetFlag(4, "flagwhite.png")
        SetFlag(5, "flagwhite.png")
        SetFlag(6, "flagwhite.png")
        SetFlag(7, "flagwhite.png")
        SetFlag(8, "flagwhite.png")
        SetFlag(9, "flagwhite.png")

        pnlStep1.Visible = False
        pnlStep5.Visible = False
        pnlStep6.Visible = False
        pnlStep7.Visible = False
        pnlStep8.Visible = False
        pnlStep10.Visible = False
        pnlStep12.Visible = False
        pnlMessage.Visible = False

        NextStep()
End Sub

#Region " Flag Control Sub/Functions "

    ''' <summary>
    ''' Loads the flag image from the embedded resource with the namespace prefix. Step numbers
    ''' outside 1 to 9 are ignored.
    ''' </summary>
    Private Sub SetFlag(ByVal StepNumber As Int32, ByVal ImageName As String)
        Dim thisPictureBox As PictureBox = Nothing
        Select Case StepNumber
            Case 1 : thisPictureBox = picStatus1
            Case 2 : thisPictureBox = picStatus2
            Case 3 : thisPictureBox = picStatus3
            Case 4 : thisPictureBox = picStatus4
            Case 5 : thisPictureBox = picStatus5
            Case 6 : thisPictureBox = picStatus6
            Case 7 : thisPictureBox = picStatus7
            Case 8 : thisPictureBox = picStatus8
            Case 9 : thisPictureBox = picStatus9
        End Select
        If Not thisPictureBox Is Nothing Then
            thisPictureBox.Image = Image.FromStream(Assembly.GetExecutingAssembly().GetManifestResourceStream("Galsato.Mark.Springfield.Apps.SnowballII." & ImageName))
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Wizard state machine. Each call marks the current step's flag green, advances currentStep by
    ''' one and runs that step. Automatic steps call NextStep again themselves, while user steps
    ''' wait for a Continue button. Steps 10 and 11 have no flag picture.
    ''' </summary>
    Private Sub NextStep()

        If currentStep > 0 Then
            'Make current step's flag green
            SetFlag(currentStep, "flaggreen.png")
        End If
        currentStep += 1

        'Make current step's flag blue (on)
        SetFlag(currentStep, "flagblue.png")

        Select Case currentStep
            Case 1
                'This is actually "1" to "2"
                pnlStep1.Visible = True
                Refresh()
            Case 2
                'This is the disaable iTunes auto sync portion
                lblMessage.Text = textRes.GetString("STATUS_DISABLE_AUTO_SYNC")
                pnlMessage.Visible = True
                pnlStep1.Visible = False
                Refresh()

                'Need to tell user to disable auto sync in iTunes before copying
                Dim syncNowOK As Boolean = False
                Try
                    Dim keepGoing As Boolean = True

                    iTunesInstalled = (FindiTunes().Length > 0)
                    ' Answering Yes goes on without iTunes. iTunesInstalled being False then keeps
                    ' step 4 from offering the import.
                    If Not iTunesInstalled Then
                        keepGoing = False
                        If MessageBox.Show(textRes.GetString("MSG_ITUNES_NOT_INSTALLED"), _
                        Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            syncNowOK = True
                        End If

                    End If

                    If keepGoing Then
                        If MessageBox.Show(textRes.GetString("MSG_DISABLE_SYNC_INSTRUCTIONS"), Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                            syncNowOK = True
                        End If
                    End If

                Catch ex As Exception
                    'I don't care. If there's an error communicating with iTunes, I'm just going to ignore ti.
                    syncNowOK = False
                Finally
                    Cursor.Current = Cursors.Default
                End Try

                ' Any exception above counts as a refusal. The wizard then stays on step 2 with a
                ' red flag.
                If syncNowOK Then
                    NextStep()
                Else
                    'Didn't get a yes, so don't close this form
                    SetFlag(2, "flagred.png")
                    lblMessage.Text = textRes.GetString("MSG_DISABLE_AUTO_SYNC_CANCELLED")

                    'Currently return, but leave app open.
                End If
            Case 3
                'This is the "Select Scratch Drive" step
                lblMessage.Text = textRes.GetString("STATUS_CHECKING_DRIVES")
                Refresh()

                GetDriveList()

                pnlStep5.Visible = True
                pnlMessage.Visible = False
                Refresh()

            Case 4
                'This is the check iTunes step
                lblStep5.Text &= " (" & cboDrive.Text & ")"

                lblMessage.Text = textRes.GetString("STATUS_CHECK_ITUNES")
                pnlMessage.Visible = True
                pnlStep5.Visible = False
                Refresh()

                Dim ImportIntoiTunes As Boolean = False
                Dim iTunesLocation As String
                Dim iTunesFileVersion As FileVersionInfo
                If iTunesInstalled Then
                    iTunesLocation = FindiTunes()
                    If iTunesLocation.Length > 0 Then
                        ' get file version for check
                        iTunesFileVersion = FileVersionInfo.GetVersionInfo(iTunesLocation)
                        ' Import needs iTunes 4.7 or later. Example: 4.6 is refused, while 4.7 and
                        ' 10.0 are accepted.
                        If iTunesFileVersion.FileMajorPart > 4 OrElse _
                        (iTunesFileVersion.FileMajorPart = 4 AndAlso iTunesFileVersion.FileMinorPart >= 7) Then
                            ImportIntoiTunes = True
                        Else
                            MessageBox.Show(String.Format(textRes.GetString("MSG_OLD_ITUNES"), iTunesFileVersion.FileVersion), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If

                chkImportIntoiTunes.Checked = ImportIntoiTunes
                chkImportIntoiTunes.Enabled = ImportIntoiTunes

                ' The first call shows the import choice. Without import it is passed at once, so
                ' the wizard goes straight to device selection.
                NextStep()

                If Not ImportIntoiTunes Then
                    NextStep()
                End If

            Case 5
                'This is the import or not step
                pnlStep7.Visible = True
                pnlMessage.Visible = False

            Case 6
                'This is the iPod selection step
                'First, get rid of the older selection in the lblStep7
                Dim j As Int32 = lblStep7.Text.IndexOf("(")
                ' Removes the previous " (Yes)" or " (No)" so repeat visits do not stack them.
                ' Example: "Determine if importing to iTunes (Yes)" becomes "Determine if
                ' importing to iTunes".
                If j > -1 Then
                    lblStep7.Text = lblStep7.Text.Substring(0, j - 1).Trim
                End If

                If chkImportIntoiTunes.Checked Then
                    lblStep7.Text &= " (" & textRes.GetString("TXT_YES") & ")"
                Else
                    lblStep7.Text &= " (" & textRes.GetString("TXT_NO") & ")"
                End If

                lblMessage.Text = textRes.GetString("SEARCHING_IPOD")
                pnlMessage.Visible = False
                pnlStep7.Visible = False
                pnlStep6.Visible = True
                Refresh()

                SetupiPodList()

            Case 7
                'This is the ipod selection step // setp #8

                'First, get rid of the older selection in the lblStep8
                Dim currentiPodName As String = cboiPod.Text
                Dim i As Int32 = lblStep8.Text.IndexOf("(")
                If i > -1 Then
                    lblStep8.Text = lblStep8.Text.Substring(0, i - 1).Trim
                End If

                lblStep8.Text &= " (" & currentiPodName & ")"
                pnlStep8.Visible = True
                pnlStep6.Visible = False
                pnlMessage.Visible = False

            Case 8
                'This is the read song db step // step #9
                lblMessage.Text = textRes.GetString("STATUS_READ_ITUNESDB")
                pnlMessage.Visible = True
                pnlStep6.Visible = False
                pnlStep8.Visible = False

                Refresh()
                ReadiPodSongDB()
                NextStep()

            Case 9
                'This is the copy songs step // step # 10
                pnlStep10.Visible = True
                pnlMessage.Visible = False
                Refresh()

                CopySongs()
                If Not copyCancelled Then
                    NextStep()
                Else
                    SetFlag(9, "flagred.png")
                    CopyMessage(textRes.GetString("MSG_SONG_COPY_CANCELLED"))
                    Exit Sub
                End If

            Case 10
                ' Make playlists in iTunes that match iPod/iPhone/iPad
                lblMessage.Text = ""
                pnlMessage.Visible = True
                pnlStep10.Visible = False
                Refresh()
                ExportPlaylists()

                ' Go to next step
                NextStep()

            Case 11
                'Step 12 is cleanup
                pnlStep12.Visible = True
                pnlMessage.Visible = False
                Refresh()


            Case Else

        End Select

    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        btnStart.Enabled = False
        NextStep()
    End Sub

    ''' <summary>
    ''' Returns the iTunes executable path from the shell open command in HKEY_CLASSES_ROOT. It
    ''' returns "" if a key is missing or the file is not there.
    ''' </summary>
    Private Function FindiTunes() As String
        'this gets the action of using itunes
        Dim stm As String = ""
        Dim i As Integer
        Try
            Using command As RegistryKey = Registry.ClassesRoot.OpenSubKey("applications\iTunes.exe\shell\open\command")
                stm = Convert.ToString(command.GetValue(Nothing))
            End Using

            'the return will usually be something like
            '"C:\Program Files\iTunes\iTunes.exe" "%1" /play
            'if itunes was updated you see /update in the return
            'we just need the part in quotes at the first
            i = stm.IndexOf("""", 2)
            'we don't need to do this if the thing starts without a quote
            'no quote if there is a space in the filename
            If i > -1 Then stm = stm.Substring(1, i - 1)
            'in case the registry is wrong:
            If File.Exists(stm) = False Then stm = ""
        Catch
            stm = ""
        End Try
        Return stm
    End Function

    ''' <summary>
    ''' Fills cboDrive with ready drives and their free space in GB. Drives that throw while being
    ''' read are skipped.
    ''' </summary>
    Private Sub GetDriveList()

        Dim MostFreeSpace As Int64 = 0
        Dim DriveWithMostSpace As Int32 = -1
        Dim DriveNumber As Int32

        For Each DriveInfo As DriveInfo In DriveInfo.GetDrives
            ' And binds tighter than OrElse, and both branches require IsReady, so every ready
            ' drive qualifies whatever its type.
            If Not DriveInfo.DriveType = DriveType.Removable And DriveInfo.IsReady OrElse _
            DriveInfo.DriveType = DriveType.Removable And DriveInfo.IsReady Then
                'Need to skip drives that are older iPods
                'I'll check for a first level directory named "iPod_Control".
                'If found, skip this drive
                Try  'In case "Disk" drives
                    Dim IsOldiPod As Boolean = False
                    If DriveInfo.DriveType = DriveType.Removable Then
                        ' A removable drive with iPod_Control at its root is left out, so the
                        ' device itself is never offered as the destination.
                        IsOldiPod = Directory.Exists(DriveInfo.Name & "iPod_Control")
                    End If

                    If Not IsOldiPod Then
                        ' Example: 53,687,091,200 bytes / 1024 / 1024 / 1024 shows as "50.00 GB
                        ' free".
                        Dim spaceAsDbl As Double = DriveInfo.AvailableFreeSpace / 1024 / 1024 / 1024
                        DriveNumber = cboDrive.Items.Add(DriveInfo.Name & "  (" & spaceAsDbl.ToString("#,##0.00") & " GB free)")

                        'Save highest free spcae drive
                        If DriveInfo.AvailableFreeSpace > MostFreeSpace Then
                            MostFreeSpace = DriveInfo.AvailableFreeSpace
                            DriveWithMostSpace = DriveNumber
                        End If
                    End If
                Catch
                    'Ignore an error and just skipp this drive
                End Try
            End If

        Next

        ' Preselects the drive with the most free space; on a tie, the first one listed wins. With
        ' no usable drive nothing is selected, and CopySongs then does nothing.
        If Not DriveWithMostSpace = -1 Then
            cboDrive.SelectedIndex = DriveWithMostSpace
        End If

    End Sub

    ''' <summary>
    ''' Lists connected devices by name. Each item keeps its SharePodLib.IPod in Value, which
    ''' ReadiPodSongDB reads back. No devices leaves the list empty, so step 6 refuses to continue.
    ''' An exception leaves the combo as it was.
    ''' </summary>
    Private Sub SetupiPodList()

        Dim iPodsFound As ArrayList
        Dim connectediPod As SharePodLib.IPod
        Dim ipodList As List(Of SharePodLib.IPod)

        Try
            iPodsFound = New ArrayList
            Dim Dummy As Int32 = SharePodLib.SharePodLib.RegisteredFileSystems.Count
            ipodList = SharePodLib.IPod.GetAllConnectedIPods(SharePodLib.IPodLoadAction.DoNotLoadInitially)

            For Each connectediPod In ipodList

                Dim deviceDb As PluginLibrary.iTunesDB = New PluginLibrary.iTunesDB(connectediPod)
                Dim iPodName As String
                iPodName = deviceDb.GetiPodName()
                iPodsFound.Add(New AddValue(iPodName, connectediPod))
            Next

            cboiPod.DataSource = iPodsFound
            cboiPod.DisplayMember = "Display"
            cboiPod.ValueMember = "Value"
        Catch
            'Just ignore any erros.
        End Try

    End Sub

    Private Sub ReadiPodSongDB()
        thisiPod = CType(cboiPod.SelectedValue, SharePodLib.IPod)
        iPodDB = New PluginLibrary.iTunesDB(thisiPod)
    End Sub

    Private Sub CopyMessage(ByVal Msg As String)
        lblCopyMessage.Text = Msg
        lblCopyMessage.Refresh()
    End Sub

    ''' <summary>
    ''' Copies every song row to the scratch drive and, when chosen, adds it to iTunes with its
    ''' details. Per-track failures are collected in errorLog instead of stopping the run.
    ''' </summary>
    Private Sub CopySongs()
        Try
            Cursor.Current = Cursors.WaitCursor
            If Not cboiPod.SelectedIndex = -1 AndAlso _
            Not cboDrive.SelectedIndex = -1 Then

                Dim SongList As DataTable = iPodDB.GetSongDataTable
                Dim j As Int32
                If iPodDB.GetHasMediaLibraryDB() Then
                    ' Walks backwards so that RemoveAt does not shift rows that have not been
                    ' checked yet. Rows with dbsource 1 are dropped only when the device has a
                    ' media library DB.
                    For j = SongList.Rows.Count - 1 To 0 Step -1
                        If SongList.Rows(j)("dbsource") = 1 Then
                            SongList.Rows.RemoveAt(j)
                        End If
                    Next
                End If

                ' Appended on every call, so running the copy again lengthens the label.
                lblSongCount.Text &= " " & SongList.Rows.Count.ToString
                prgProgress.Minimum = 0
                prgProgress.Maximum = SongList.Rows.Count
                prgProgress.Value = 0

                ' The first two characters of the drive entry form the root. Example: "D:\  (12.34
                ' GB free)" gives "D:\<ProductName> Songs".
                Dim DestRootDir As String = cboDrive.Text.Substring(0, 2) & "\" & Application.ProductName & " Songs"
                Dim ImportIntoiTunes As Boolean = chkImportIntoiTunes.Checked
                ' Filename is "artist - title" and the folders are genre\artist\album; see
                ' EncodePathFileName for the tokens.
                Const UseFilenameFormat As String = "%a - %s"
                Const UseDirFormat As String = "%g\%a\%b"

                'string for playlist name in itunes
                Dim iTPlaylistName As String = Application.ProductName

                Dim errorLog As New Text.StringBuilder

                'iTunes Check
                btnStart.Enabled = False
                btnCancel.Enabled = True
                copyCancelled = False

                If SongList.Rows.Count > 0 Then
                    Dim CopyFrom As String = ""
                    Dim CopyTo As String = ""
                    For Each dr As DataRow In SongList.Rows
                        Try
                            ' Lets the Cancel click run, which sets copyCancelled. The flag is
                            ' checked only at the top of each row, so the current track always
                            ' finishes.
                            Application.DoEvents()
                            If Not copyCancelled Then
                                CopyFrom = dr("path").ToString
                                ' Device paths use ":" as the separator. Example:
                                ' ":iPod_Control:Music:F00:ABCD.mp3" becomes
                                ' "iPod_Control\Music\F00\ABCD.mp3", then the device's DriveLetter
                                ' is put in front.
                                CopyFrom = CopyFrom.Replace(":", "\")
                                If CopyFrom.StartsWith("\") Then
                                    CopyFrom = CopyFrom.Substring(1)
                                End If
                                CopyFrom = thisiPod.FileSystem.DriveLetter & CopyFrom
                                CopyTo = EncodePathFileName(dr, DestRootDir, UseFilenameFormat, UseDirFormat, False)
                                ' EncodePathFileName reports failures as "ERROR:" plus the message
                                ' instead of throwing. Substring(6) below strips that prefix. An
                                ' empty result means no filename could be built, and the row is
                                ' skipped without a log entry.
                                If Not CopyTo.StartsWith("ERROR:") Then
                                    If CopyTo.Length > 0 Then
                                        Try

                                            ' here is the main area that all the copy and encoding happens
                                            ' the encoding is done at the dynamic library level

                                            Dim trackName As String = dr.Item("title").ToString
                                            Dim trackAlbum As String = dr.Item("album").ToString
                                            Dim trackArtist As String = dr.Item("artist").ToString

                                            ' msg to screen
                                            CopyMessage(textRes.GetString("STATUS_TRANSFER_SONGS") & _
                                            System.Environment.NewLine & _
                                            dr.Item("title").ToString)
                                            ' Counts only rows that reach the copy stage, so the
                                            ' bar can stop short of Maximum when rows are skipped
                                            ' or fail.
                                            prgProgress.Value += 1

                                            ' if flag set to add tracks to itunes, check to see if duplicate
                                            Dim trackIsUnique As Boolean = True
                                            Dim iTunesPlaylist As IITTrackCollection
                                            Dim iTunesTrack As IITTrack

                                            ' is on with this version
                                            If ImportIntoiTunes Then

                                                ' getting ready to add the tracks to ITunes
                                                ' a check is made to see if the track exists or not before adding it
                                                ' the reason is, it takes an enormous amount of time and cpu time to
                                                ' try and add a duplicated track and getting an error back

                                                ' get library playlist to see if track is in the library
                                                Try
                                                    Dim iTunes As New iTunesApp

                                                    ' searching the name portion of the track, may return duplicates, or even names where 
                                                    ' track name is not what we are looking for (perhaps track name is contained in another
                                                    ' track as part of the name, etc.)
                                                    iTunesPlaylist = iTunes.LibraryPlaylist.Search(trackName, ITPlaylistSearchField.ITPlaylistSearchFieldSongNames)

                                                    ' if we got a result back, continue with the check to see if we do have a duplicated track
                                                    ' if we have enough info (same track name, album and artist, we will set the trackUnique flag
                                                    ' to false so that we do not add a duplicated track, however, if one of the 3 bits of identifying
                                                    ' info does not match, then we'll have to set this thing to true even though it is not unique,
                                                    ' and add it anyway

                                                    If iTunesPlaylist IsNot Nothing Then
                                                        For Each iTunesTrack In iTunesPlaylist

                                                            ' track is in the library, now check to see if the album and artist is the same
                                                            ' we could be looking at the same name and title but be for different albums and artists
                                                            ' and that would mean that the track is unique an should be added, if however, all 3
                                                            ' data points are the same, then set the "unique" flag to false so that we do not
                                                            ' try to add an already existing track, which slows everything down a lot.
                                                            If iTunesTrack.Name = trackName AndAlso _
                                                            iTunesTrack.Album = trackAlbum AndAlso _
                                                            iTunesTrack.Artist = trackArtist Then
                                                                ' duplicate found 
                                                                trackIsUnique = False
                                                                Exit For
                                                            End If

                                                        Next

                                                    End If

                                                Catch ex As Exception

                                                    ' look for one error only and handle it, otherwise, rethrow it
                                                    If ex.Message.IndexOf("not valid or not registered") > -1 Then
                                                        ' itunes error so we will turn off trying to import into itunes here
                                                        ImportIntoiTunes = False

                                                        ' prompt the user to now cancel the whole copy process 
                                                        If MessageBox.Show(String.Format(textRes.GetString("MSG_NO_ITUNES_API"), Application.ProductName), _
                                                        Application.ProductName, _
                                                        MessageBoxButtons.YesNo, _
                                                        MessageBoxIcon.Question, _
                                                        MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                                            ' Answering No stops the copy before the next track.
                                                            ' Either way, import into iTunes stays off for the
                                                            ' rest of this run.
                                                            copyCancelled = True
                                                        End If
                                                        ' The track on which iTunes failed is not copied
                                                        ' either, even when the user chooses to go on.
                                                        trackIsUnique = False
                                                    Else
                                                        ' something else so rethrow it
                                                        Throw ex
                                                    End If
                                                End Try
                                            End If

                                            ' only copy the track to the scratch drive if it is unique 7/28/2010
                                            If trackIsUnique Then
                                                ' When importing, a track whose title, album and
                                                ' artist already match an iTunes library track is
                                                ' skipped, and is not even copied to the scratch
                                                ' drive. Without import, every track is copied.
                                                Try

                                                    ' this one copies the track itself from the iPod etc
                                                    Dim indexUnique As Int32 = 0
                                                    Dim CopyToNow As String = CopyTo
                                                    Dim extensionIndex As Int32 = CopyTo.LastIndexOf(".")
                                                    Dim Extension As String = CopyTo.Substring(extensionIndex)
                                                    ' Appends a four-digit counter before the extension
                                                    ' until the name is free. Example: "D:\x\Song.mp3"
                                                    ' becomes "D:\x\Song_0001.mp3", then "_0002", for at
                                                    ' most 9999 tries.
                                                    Do While File.Exists(CopyToNow) AndAlso indexUnique < 9999
                                                        indexUnique += 1
                                                        ' For long paths, five characters are cut from the
                                                        ' base first, so adding "_0001" keeps the length the
                                                        ' same.
                                                        If CopyTo.Length > 254 Then
                                                            CopyToNow = CopyTo.Substring(0, extensionIndex)
                                                            CopyToNow = CopyToNow.Substring(0, CopyToNow.Length - 5)
                                                            CopyToNow = CopyToNow & "_" & indexUnique.ToString("0000") & Extension
                                                        Else
                                                            CopyToNow = CopyTo.Substring(0, extensionIndex) & "_" & indexUnique.ToString("0000") & Extension
                                                        End If
                                                    Loop
                                                    CopyTo = CopyToNow
                                                    thisiPod.FileSystem.CopyFileFromDevice(CopyFrom, CopyTo)

                                                Catch ex As Exception

                                                    Throw ex

                                                End Try

                                                If ImportIntoiTunes Then

                                                    ' added try/catch 7/6/2010
                                                    Try
                                                        ' A missing or non-numeric value here throws. The
                                                        ' catch below rethrows it, and the outer per-track
                                                        ' catch logs it with source and destination. The
                                                        ' file already copied stays on the scratch drive.
                                                        Dim playcount As Int32 = Convert.ToInt32(dr("playcount"))
                                                        Dim rating As Int32 = Convert.ToInt32(dr("rating"))
                                                        Dim lastplayed As Date = Convert.ToDateTime(dr("lastplayed"))

                                                        'Import into iTunes
                                                        CopyMessage(textRes.GetString("STATUS_TRANSFER_TO_ITUNES") & _
                                                        System.Environment.NewLine & _
                                                        dr.Item("title").ToString)

                                                        Dim iTunesInstance As New iTunesApp

                                                        ' Tracks go into a playlist named after the product,
                                                        ' which is created the first time it is missing. A
                                                        ' new iTunesApp is made for every track.
                                                        Dim foundiTunesPlaylist As IITUserPlaylist = _
                                                        iTunesInstance.LibrarySource.Playlists.ItemByName(iTPlaylistName)

                                                        If foundiTunesPlaylist Is Nothing Then
                                                            'iTunes playlist not found, create it
                                                            foundiTunesPlaylist = iTunesInstance.CreatePlaylist(iTPlaylistName)
                                                        End If

                                                        Dim addStatus As IITOperationStatus = _
                                                        foundiTunesPlaylist.AddFile(CopyTo)
                                                        If addStatus Is Nothing Then
                                                            ' This means the track has already been added to the library or whatever, so it does not have any data created about it (I think)
                                                            addStatus = iTunesInstance.LibraryPlaylist.AddFile(CopyTo)
                                                        End If


                                                        If Not addStatus Is Nothing Then

                                                            ' we need to add in a sleep time here, otherwise the iTunes object is returned before it can actually be updated and then
                                                            ' we are locked out of changing any of the ID3 tags as iTunes is busy updating iotself.
                                                            Do
                                                                ' This wait has no time limit; it ends only when
                                                                ' iTunes reports that the add has finished.
                                                                Application.DoEvents()
                                                            Loop While addStatus.InProgress

                                                            If Not addStatus.Tracks Is Nothing Then

                                                                Dim VolumeAdjustment As Int32
                                                                Dim thisiTrackFileOrCDTrack As IITFileOrCDTrack

                                                                ' now that we have the new track, get it's info filled out. Once again, a couple of For/Next
                                                                ' for a single track. Shoot me now.....
                                                                For Each thisiTrackFileOrCDTrack In addStatus.Tracks
                                                                    ' A Convert failure in any argument below skips the
                                                                    ' remaining fields of this track. SetTrackData
                                                                    ' handles its own errors per field.
                                                                    Try

                                                                        ' iTunes volume adjust range is 0 to 255 but the variable in this app is 100 range, therefore we need to 
                                                                        ' change it from 100 based value to a 255 based value by dividing by 2.55 (255/100)
                                                                        VolumeAdjustment = Convert.ToInt32(dr("volumeadjustment"))

                                                                        If Not VolumeAdjustment = 0 Then
                                                                            'This is new. I guess in the old version of iTunes (4.6 or earlier, but not positive). it defaulted to "0" when it 
                                                                            'wasn't in the data file, but in 4.7, it sets it to "205" when it is not in the data file
                                                                            VolumeAdjustment = VolumeAdjustment / (255 / 100)
                                                                        End If

                                                                        ' Playcounts do not import. I am leaving the code in here just in case they change this at some point in time
                                                                        ' I doubt it, but who knows?
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 1, rating) ' Rating
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 2, playcount) ' Playcount
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 3, dr("album").ToString) ' album
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 4, lastplayed) ' lastplayed
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 5, dr("artist").ToString) ' artist
                                                                        ' don't need discnumber as it does not exist with ipod version
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 6, Convert.ToInt32(dr("totalcds"))) ' totalCds
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 7, Convert.ToInt32(dr("cd"))) ' cd
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 8, dr("genre").ToString) ' genre
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 9, dr("title").ToString) ' title
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 10, Convert.ToInt32(dr("totaltracks"))) ' totaltracks
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 11, Convert.ToInt32(dr("track"))) ' Track
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 12, VolumeAdjustment) ' volumeadjustment

                                                                        ' Below is a tough one. iPod stores in milliseconds, iTunes in seconds
                                                                        ' therefore, to get iTunes to get it right, have to convert it to seconds
                                                                        ' first by dividing by 1000 prior to setting these two properties

                                                                        SetTrackData(thisiTrackFileOrCDTrack, 13, Convert.ToInt32(dr("year"))) ' year
                                                                        ' Device times are in milliseconds. "/" gives a
                                                                        ' Double, and SetTrackData rounds it to Int32.
                                                                        ' Example: 215400 becomes 215.4, then 215.
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 14, Convert.ToInt32(dr("starttime")) / 1000) ' starttime
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 15, Convert.ToInt32(dr("endtime")) / 1000) ' endtime
                                                                        ' Only a stored 1 gives True; any other number gives
                                                                        ' False.
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 16, Convert.ToInt32(dr("excludefromshuffle")) = 1) ' excludefromshuffle
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 17, Convert.ToInt32(dr("rememberbookmark")) = 1) ' RememberBookmark
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 18, dr("category").ToString) ' category
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 19, dr("comment").ToString) ' comment
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 20, Convert.ToInt32(dr("iscompilation")) = 1) ' iscompilation
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 21, dr("composer").ToString) ' composer
                                                                        SetTrackData(thisiTrackFileOrCDTrack, 22, dr("grouping").ToString) ' grouping
                                                                    Catch
                                                                        'Nom nom
                                                                    End Try
                                                                Next

                                                            End If
                                                        Else
                                                            errorLog.Append(System.Environment.NewLine & _
                                                            "Artist:" & dr("artist").ToString & System.Environment.NewLine & _
                                                            "Album:" & dr("album").ToString & System.Environment.NewLine & _
                                                            "Title:" & dr("title").ToString & System.Environment.NewLine & _
                                                            "Error adding song to iTunes - Status = Null" & System.Environment.NewLine)
                                                        End If

                                                    Catch ex As Exception
                                                        ' if the iTunes api version is not compatitble then we'll not get this error until this
                                                        ' point in that we cannot add a track to itunes, however, we probably were able to copy
                                                        ' the track think below code handles this error and there by does not reflect this 
                                                        ' sonsiderably useful error in the errorLog thus not nagging the user after the copy is
                                                        ' completed 7/10/2010
                                                        If ex.Message.IndexOf("not valid or not registered") > -1 Then
                                                            ' Same error as above, met later. Import is turned
                                                            ' off silently for the remaining tracks, copying
                                                            ' goes on, and nothing is logged for this one.
                                                            ImportIntoiTunes = False
                                                        Else
                                                            Throw ex
                                                        End If
                                                    End Try

                                                End If

                                            End If

                                        Catch ex As Exception
                                            errorLog.Append(System.Environment.NewLine & _
                                            "Artist:" & dr("artist").ToString & System.Environment.NewLine & _
                                            "Album:" & dr("album").ToString & System.Environment.NewLine & _
                                            "Title:" & dr("title").ToString & System.Environment.NewLine & _
                                            "Source:" & CopyFrom & System.Environment.NewLine & _
                                            "Destination:" & CopyTo & System.Environment.NewLine & _
                                            "Error:" & ex.Message & System.Environment.NewLine)
                                        End Try
                                    End If
                                Else
                                    'It's an error. Store it in a log for later
                                    errorLog.Append(System.Environment.NewLine & _
                                    "Artist:" & dr("artist").ToString & System.Environment.NewLine & _
                                    "Album:" & dr("album").ToString & System.Environment.NewLine & _
                                    "Title:" & dr("title").ToString & System.Environment.NewLine & _
                                    "Error:" & CopyTo.Substring(6) & System.Environment.NewLine)
                                End If
                            Else
                                ' Cancel leaves the loop, but the summary and error log prompt
                                ' below still run.
                                Exit For
                            End If
                        Catch ex As Exception
                            errorLog.Append(System.Environment.NewLine & _
                            "Artist:" & dr("artist").ToString & System.Environment.NewLine & _
                            "Album:" & dr("album").ToString & System.Environment.NewLine & _
                            "Title:" & dr("title").ToString & System.Environment.NewLine & _
                            "Error:" & ex.Message & System.Environment.NewLine)
                        End Try
                        Application.DoEvents()
                    Next

                    CopyMessage(textRes.GetString("MSG_TRANSFER_COMPLETE"))
                    ''Here check to see if there have been any errors. If so, ask user to view them.
                    If errorLog.Length > 0 Then
                        If MessageBox.Show(textRes.GetString("MSG_VIEW_ERRORS"), _
                        Application.ProductName, MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                            Dim ErrorFile As String = Application.UserAppDataPath & "\Music Transfer Error Log.txt"
                            ' False overwrites any earlier log. The file is written only if the
                            ' user asks to see the errors, then opened with its associated
                            ' program.
                            Using ErrorWriter As New StreamWriter(ErrorFile, False)
                                ErrorWriter.WriteLine(errorLog.ToString)
                            End Using

                            System.Diagnostics.Process.Start(ErrorFile)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors outside the per-row handlers end the whole copy. The Finally always resets
            ' the cursor, the buttons and the progress bar.
            MessageBox.Show(ex.Message, Application.ProductName)
        Finally
            Cursor.Current = Cursors.Default
            CopyMessage("")

            btnCancel.Enabled = False
            btnStart.Enabled = True

            prgProgress.Value = 0
        End Try
    End Sub

    ' we're swallowing all cominterop exceptions here except 0xA0040203
    ' this exception is thrown by iTunes while the track is busy; setting the
    ' track data is then retried for up to 2 seconds. We're swallowing any other exceptions
    ' to be sure the track update continues.

    Private Sub SetTrackData(ByVal Track As IITFileOrCDTrack, ByVal TrackItem As Int32, ByVal NewValue As Object)

        ' TrackItem picks the field in the order CopySongs passes them: 1 rating through 22
        ' grouping. Other numbers set nothing.
        Dim trackDataNotSet As Boolean
        Dim RetryStarted As DateTime
        Dim DeltaTime As Double
        RetryStarted = DateTime.Now
        Do
            trackDataNotSet = False
            Try

                LogFile.WriteDebugLog("Setting track item # " & TrackItem.ToString)
                If TrackItem = 1 Then
                    Track.Rating = CType(NewValue, Int32)
                ElseIf TrackItem = 2 Then
                    Track.PlayedCount = CType(NewValue, Int32)
                ElseIf TrackItem = 3 Then
                    Track.Album = CType(NewValue, String)
                ElseIf TrackItem = 4 Then
                    Track.PlayedDate = CType(NewValue, Date)
                ElseIf TrackItem = 5 Then
                    Track.Artist = CType(NewValue, String)
                ElseIf TrackItem = 6 Then
                    Track.DiscCount = CType(NewValue, Int32)
                ElseIf TrackItem = 7 Then
                    Track.DiscNumber = CType(NewValue, Int32)
                ElseIf TrackItem = 8 Then
                    Track.Genre = CType(NewValue, String)
                ElseIf TrackItem = 9 Then
                    Track.Name = CType(NewValue, String)
                ElseIf TrackItem = 10 Then
                    Track.TrackCount = CType(NewValue, Int32)
                ElseIf TrackItem = 11 Then
                    Track.TrackNumber = CType(NewValue, Int32)
                ElseIf TrackItem = 12 Then
                    Track.VolumeAdjustment = CType(NewValue, Int32)
                ElseIf TrackItem = 13 Then
                    Track.Year = CType(NewValue, Int32)
                ElseIf TrackItem = 14 Then
                    Track.Start = CType(NewValue, Int32)
                ElseIf TrackItem = 15 Then
                    Track.Finish = CType(NewValue, Int32)
                ElseIf TrackItem = 16 Then
                    Track.ExcludeFromShuffle = CType(NewValue, Boolean)
                ElseIf TrackItem = 17 Then
                    Track.RememberBookmark = CType(NewValue, Boolean)
                ElseIf TrackItem = 18 Then
                    Track.Category = CType(NewValue, String)
                ElseIf TrackItem = 19 Then
                    Track.Comment = CType(NewValue, String)
                ElseIf TrackItem = 20 Then
                    Track.Compilation = CType(NewValue, Boolean)
                ElseIf TrackItem = 21 Then
                    Track.Composer = CType(NewValue, String)
                ElseIf TrackItem = 22 Then
                    Track.Grouping = CType(NewValue, String)
                End If
            Catch ex As COMException
                ' The literal is an Integer in Visual Basic, so it compares directly with the
                ' signed ErrorCode. Only this code sets the retry flag; any other COM error is
                ' logged once and that field is left as it was.
                If ex.ErrorCode = &HA0040203 Then trackDataNotSet = True
                If Not trackDataNotSet Then LogFile.WriteDebugLog("Error on setting track item # " & TrackItem.ToString & " ERROR: " & ex.ToString)

            Catch ex As Exception
                ' log  whatever this odd exception is
                LogFile.WriteDebugLog("Error on setting track item # " & TrackItem.ToString & " ERROR: " & ex.ToString)
            End Try
            DeltaTime = (DateTime.Now - RetryStarted).TotalSeconds
        Loop While (trackDataNotSet And DeltaTime < 2)

    End Sub

    ''' <summary>
    ''' Builds the destination path from format tokens: %a artist, %b album, %g genre, %s title, %t
    ''' track, %y year, %r bitrate and %T the two-digit track. An empty FilenameFormat uses the
    ''' device filename instead. Returns "" when no filename results and "ERROR:" plus the message
    ''' on an exception. The directory is created unless SampleOnly is set.
    ''' </summary>
    Public Function EncodePathFileName(ByVal Song As DataRow, _
    ByVal DestinationPath As String, _
    ByVal FilenameFormat As String, _
    ByVal DirectoryFormat As String, _
    ByVal SampleOnly As Boolean) As String

        Dim Result As String = ""

        Try

            Dim dstPath As String = DestinationPath
            Dim dstFilename As String = FilenameFormat
            Dim dstDirectory As String = DirectoryFormat
            If dstFilename.Length > 0 Then
                ' Format given
                ' Substitue with fields
                dstFilename = dstFilename.Replace("%a", Song("artist").ToString)
                dstFilename = dstFilename.Replace("%b", Song("album").ToString)
                dstFilename = dstFilename.Replace("%g", Song("genre").ToString)
                dstFilename = dstFilename.Replace("%s", Song("title").ToString)
                dstFilename = dstFilename.Replace("%t", Song("track").ToString)
                dstFilename = dstFilename.Replace("%y", Song("year").ToString)
                dstFilename = dstFilename.Replace("%r", Song("bitrate").ToString)

                ' 01, 02, 03 etc.
                Try
                    ' Example: track 7 gives "07". A missing or non-numeric track gives "??".
                    Dim TrackNumber As Int32 = Convert.ToInt32(Song("track"))
                    dstFilename = dstFilename.Replace("%T", TrackNumber.ToString("00"))
                Catch
                    dstFilename = dstFilename.Replace("%T", "??")
                End Try

                ' Find file extension
                Dim extensionIndex As Int32 = Song("path").ToString.LastIndexOf(".")
                If extensionIndex > 0 Then
                    ' extension found. Add it to the file name
                    Dim fileExtension As String = Song("path").ToString.Substring(extensionIndex)
                    dstFilename += fileExtension
                End If
            Else
                ' use filename from database
                Dim fileSepindex As Int32 = Song("path").ToString.LastIndexOf(":")
                If fileSepindex > 0 Then
                    dstFilename = Song("path").ToString.Substring(fileSepindex + 1)
                Else
                    dstFilename = ""
                    MessageBox.Show(String.Format(textRes.GetString("MSG_FILENAME_PARSE_ERROR"), _
                                                  System.Environment.NewLine, Song("path").ToString), _
                                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If

            If dstFilename.Length > 0 Then
                ' Make sure filename is meaninful for directory usage
                ' If this the track and artist are clearly invalid we could 
                ' also ignore this track ...
                dstFilename = PluginLibrary.Utilities.MakeValidFileSystemName(dstFilename, False)

                dstDirectory = dstDirectory.Replace("%a", PluginLibrary.Utilities.MakeValidFileSystemName(Song("artist").ToString, False))
                dstDirectory = dstDirectory.Replace("%b", PluginLibrary.Utilities.MakeValidFileSystemName(Song("album").ToString, False))
                dstDirectory = dstDirectory.Replace("%g", PluginLibrary.Utilities.MakeValidFileSystemName(Song("genre").ToString, False))
                dstDirectory = dstDirectory.Replace("%s", PluginLibrary.Utilities.MakeValidFileSystemName(Song("title").ToString, False))
                dstDirectory = dstDirectory.Replace("%t", PluginLibrary.Utilities.MakeValidFileSystemName(Song("track").ToString, False))
                dstDirectory = dstDirectory.Replace("%y", PluginLibrary.Utilities.MakeValidFileSystemName(Song("year").ToString, False))
                dstDirectory = dstDirectory.Replace("%r", PluginLibrary.Utilities.MakeValidFileSystemName(Song("bitrate").ToString, False))

                Try
                    Dim TrackNumber As Int32 = Convert.ToInt32(Song("track"))
                    dstDirectory = dstDirectory.Replace("%T", TrackNumber.ToString("00"))
                Catch
                    dstDirectory = dstDirectory.Replace("%T", "??")
                End Try
                dstDirectory = PluginLibrary.Utilities.MakeValidFileSystemName(dstDirectory, True)

                ' Catenate path and filename
                If Not dstPath.EndsWith("\") AndAlso dstPath.Length > 0 Then
                    dstPath += "\"
                End If
                If Not dstDirectory.EndsWith("\") AndAlso dstDirectory.Length > 0 Then
                    dstDirectory += "\"
                End If
                Try
                    ' Keeps the directory under 248 characters and the full path under 260, the
                    ' usual Windows path limits. A directory that is too long is replaced by one
                    ' shared folder, so the filename check below still runs against a short
                    ' directory.
                    If dstPath.Length + dstDirectory.Length > 247 Then
                        dstDirectory = "Directory Too Long\"
                    End If
                    If dstPath.Length + dstDirectory.Length + dstFilename.Length > 259 _
                    AndAlso dstPath.Length + dstDirectory.Length <= 247 Then
                        ' We have to truncate the filename to prevend an error
                        Dim extensionIndex As Int32 = dstFilename.LastIndexOf(".")
                        Dim extension As String = dstFilename.Substring(extensionIndex + 1)
                        ' Room left for the short name after reserving "_0000" (5) and the dot
                        ' (1). Example: dstPath "D:\App Songs\" (13), a 40 character directory and
                        ' "mp3" give 259 - 13 - 40 - 3 - 6 = 197, so the longest result is 13 + 40
                        ' + 197 + 5 + 1 + 3 = 259.
                        Dim maxlengthFile As Int32 = 259 - dstPath.Length - dstDirectory.Length - extension.Length - 6
                        Dim dstFilenameShort As String = dstFilename.Substring(0, maxlengthFile)

                        Dim indexUnique As Int32 = 0
                        'Do this check to ensure I'm not running into an infinite loop. Limits length to 10,000.
                        Do While File.Exists(dstPath & dstDirectory & dstFilenameShort & "." & extension) AndAlso indexUnique < 10000
                            indexUnique += 1
                            dstFilenameShort = dstFilename.Substring(0, maxlengthFile) & "_" & indexUnique.ToString("0000")
                        Loop
                        dstFilename = dstFilenameShort & "." & extension
                    End If
                Catch
                    ' We are in trouble here
                End Try
                ' SampleOnly builds the path without creating anything on disk.
                If Not SampleOnly Then
                    If Not Directory.Exists(dstPath & dstDirectory) Then
                        Directory.CreateDirectory(dstPath & dstDirectory)
                        ' Very likely that some special checks are required here
                        ' I have experiended my self: The  IPOD holds a database in RAM memory ...
                        ' However for  this purpose a pause may work a fair amount of time ...
                    End If
                End If
                Result = dstPath & dstDirectory & dstFilename
            End If

        Catch ex As Exception
            Result = "ERROR:" & ex.Message
        End Try

        Return Result

    End Function

    ' **** START OF PLAYLIST EXPORT CODE
    Private Sub ExportPlaylists()
        Try

            LogFile.WriteDebugLog("ExplortPlaylists start")
            Cursor.Current = Cursors.WaitCursor

            ' create a playlist in iTunes

            ' Open iTunes 
            Dim iTunes As New iTunesApp


            LogFile.WriteDebugLog("after playlist dim")

            Dim PlaylistTable As DataTable = iPodDB.GetPlaylistTable
            LogFile.WriteDebugLog("after dim playlisttable")

            ' Create a tree of playlists
            Dim rootPlaylist As New TreeNode("root")
            ' This row is never added to PlaylistTable, so the loops never see it. Its id 0 means
            ' that rows with parentplaylistid 0 become the top-level playlists.
            Dim rootDr As DataRow = PlaylistTable.NewRow
            rootDr.Item("playlistid") = 0
            rootDr.Item("parentplaylistid") = Int64.MaxValue
            rootPlaylist.Tag = rootDr
            LogFile.WriteDebugLog("after setting tag to rootPlaylist")

            AddChildPlaylistsForTreeNode(rootPlaylist, PlaylistTable)
            LogFile.WriteDebugLog("after call to addchildplaylistsfortreenode")

            ' initial call, thereafter recursion then creates all associated iTunes playlists
            CreateiTunesPlaylistsForChildrenOf(rootPlaylist, Nothing)
            LogFile.WriteDebugLog("after initial call to createitunesplaylistsforchildrenof")


        Catch ex As Exception
            ' Errors are only logged; the wizard still moves on to the final step.
            LogFile.WriteLog("ExportPlaylists", ex.Message, True, True)

        Finally

            Cursor.Current = Cursors.Default
            lblMessage.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Add child playlists for a treenode to the playlists relative to the supplied playlist table
    ''' </summary>
    ''' <param name="aTreeNode">The tree in which playlists are added</param>
    ''' <param name="PlaylistTable">The paylistsTable this method reads</param>
    Private Sub AddChildPlaylistsForTreeNode(ByVal aTreeNode As TreeNode, ByRef PlaylistTable As DataTable)
        Dim aPlaylist As DataRow = CType(aTreeNode.Tag, DataRow)

        Try
            LogFile.WriteDebugLog("start of addchildplaylistsfortreenode")

            For Each dr As DataRow In PlaylistTable.Rows
                LogFile.WriteDebugLog("top of For aPlaylist loop")
                ' Object values are compared late-bound. A row is a child when its parent id
                ' equals this node's playlist id.
                If dr("parentplaylistid") = aPlaylist("playlistid") Then
                    LogFile.WriteDebugLog("playlist id's match")

                    Dim childNode As New TreeNode(CType(dr("name"), String))
                    childNode.Tag = dr
                    LogFile.WriteDebugLog("set tag to aplaylist of childnode")

                    ' A row that names itself as its parent is still added, but it is not searched
                    ' for children, because that search would find the same row again forever.
                    If dr("parentplaylistid") <> dr("playlistid") Then

                        LogFile.WriteDebugLog("about to call addchildplaylistsfortree recusively - id=" & dr("playlistid").ToString)
                        AddChildPlaylistsForTreeNode(childNode, PlaylistTable)
                        LogFile.WriteDebugLog("after call to addchildplaylistsfortreenode - id=" & dr("playlistid").ToString)
                    End If
                    If CBool(dr("isfolder")) Then
                        LogFile.WriteDebugLog("isfolder")
                        childNode.ImageIndex = 1
                        childNode.SelectedImageIndex = 1
                    Else
                        LogFile.WriteDebugLog("is not folder")
                        childNode.ImageIndex = 0
                        childNode.SelectedImageIndex = 0
                    End If

                    LogFile.WriteDebugLog("about to add childnode to tree")
                    aTreeNode.Nodes.Add(childNode)
                    LogFile.WriteDebugLog("done adding chld node to tree")
                End If

                LogFile.WriteDebugLog("end of for loop")
            Next

            LogFile.WriteDebugLog("bottom of addchildplaylistsfortreenode")
        Catch ex As Exception
            LogFile.WriteLog("AddChildPlaylistsForTreeNode", ex.Message, True, True)
            LogFile.WriteDebugLog("error: AddChildPlaylistsForTreeNode: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Creates or reuses an iTunes folder or playlist for each child, then fills the non-smart
    ''' ones. Nothing as ParentiTunesPlaylist means the top level.
    ''' </summary>
    Private Sub CreateiTunesPlaylistsForChildrenOf(ByVal ParentTreeNode As TreeNode, _
    ByVal ParentiTunesPlaylist As IITUserPlaylist)

        ' create iTunes class instance
        Dim iTunes As New iTunesApp
        Dim iTLibPlaylist As IITLibraryPlaylist = iTunes.LibraryPlaylist
        Dim iTLibSource As IITSource = iTunes.LibrarySource

        Try
            LogFile.WriteDebugLog("top of createitunesplaylistsforchildrenof")


            For Each childNode As TreeNode In ParentTreeNode.Nodes
                LogFile.WriteDebugLog("top of for thisnode loop")
                Dim thisPlaylist As DataRow = CType(childNode.Tag, DataRow)
                LogFile.WriteDebugLog("after thisplaylist dim")
                Dim thisPlaylistType As Int32 = Convert.ToInt32(thisPlaylist("type"))
                LogFile.WriteDebugLog("after dim thisplaylisttype = " & thisPlaylistType.ToString)

                ' Rows of type -1 or 1 are not copied to iTunes. Their children are skipped as
                ' well, because the recursion below sits inside this test.
                If Not thisPlaylistType = -1 AndAlso Not thisPlaylistType = 1 Then
                    LogFile.WriteDebugLog("thisplaylisttype <> -1 or -1")
                    Dim playlistFound As Boolean = False
                    Dim foundiTunesPlaylist As IITUserPlaylist = Nothing
                    Dim allitunesplaylists As IITPlaylistCollection = iTLibSource.Playlists

                    LogFile.WriteDebugLog("after dim of allitunesplaylists")


                    For Each thisiTunesPlaylist As IITPlaylist In allitunesplaylists

                        LogFile.WriteDebugLog("top of for thisitunesplaylist loop")

                        ' A user playlist counts as existing only if its name matches and it sits
                        ' under the same parent. With no parent it must be at the top level;
                        ' otherwise its parent's PlaylistID must equal ParentiTunesPlaylist's.
                        ' Parent is read late-bound through CObj.
                        If CBool(thisiTunesPlaylist.Name = thisPlaylist("name")) AndAlso _
                        CType(thisiTunesPlaylist.Kind, ITPlaylistKind) = ITPlaylistKind.ITPlaylistKindUser Then

                            LogFile.WriteDebugLog("found playlist - " & thisiTunesPlaylist.Name)

                            If ParentiTunesPlaylist Is Nothing AndAlso _
                            CObj(thisiTunesPlaylist).Parent Is Nothing Then
                                LogFile.WriteDebugLog("found playlist 1")
                                playlistFound = True
                                foundiTunesPlaylist = thisiTunesPlaylist
                                LogFile.WriteDebugLog("found playlist 2")
                            ElseIf Not ParentiTunesPlaylist Is Nothing AndAlso _
                            Not CObj(thisiTunesPlaylist).parent Is Nothing Then
                                LogFile.WriteDebugLog("found playlist 3")
                                If CObj(thisiTunesPlaylist).Parent.PlaylistId = ParentiTunesPlaylist.playlistID Then
                                    LogFile.WriteDebugLog("found playlist 4")
                                    playlistFound = True
                                    foundiTunesPlaylist = thisiTunesPlaylist
                                    LogFile.WriteDebugLog("found playlist 5")
                                End If
                            End If

                            LogFile.WriteDebugLog("end of IF for mathcing playlist name")
                        End If

                        If playlistFound Then Exit For


                    Next
                    LogFile.WriteDebugLog("after for/next")

                    If Not playlistFound Then

                        LogFile.WriteDebugLog("not found")
                        If CBool(thisPlaylist("isfolder")) Then
                            ' Create folder
                            If ParentiTunesPlaylist Is Nothing Then
                                LogFile.WriteDebugLog("about to create playlist folder in itunes - " + thisPlaylist("name"))
                                foundiTunesPlaylist = iTunes.CreateFolder(CType(thisPlaylist("name"), String))
                            Else
                                LogFile.WriteDebugLog("about to create parent playlist folder in itunes - " + thisPlaylist("name"))
                                foundiTunesPlaylist = ParentiTunesPlaylist.CreateFolder(CType(thisPlaylist("name"), String))
                            End If

                        Else
                            ' Create playlist
                            If ParentiTunesPlaylist Is Nothing Then
                                LogFile.WriteDebugLog("about to create playlist in itunes - " + thisPlaylist("name"))
                                foundiTunesPlaylist = iTunes.CreatePlaylist(CType(thisPlaylist("name"), String))
                            Else
                                LogFile.WriteDebugLog("about to create parent playlist folder in itunes - " + thisPlaylist("name"))
                                foundiTunesPlaylist = ParentiTunesPlaylist.CreatePlaylist(CType(thisPlaylist("name"), String))
                            End If
                        End If

                        LogFile.WriteDebugLog("done with not found")
                    End If

                    ' if the playlist is normal, remove all songs and add all songs (and add the songs in order!)
                    If Not foundiTunesPlaylist.Smart Then

                        ' If the playlist already existed and it is not smart, remove all songs
                        While foundiTunesPlaylist.Tracks.Count > 0
                            ' Collections here are indexed from 1. Count drops with each delete,
                            ' so the first track is removed until none are left.
                            foundiTunesPlaylist.Tracks(1).Delete()

                            ' other code in the past had strange constructs in code here. DOn't know why. Just leaving simple
                            ' code to remove all the tracks in this collection while there are any records in this collection
                        End While

                        LogFile.WriteDebugLog("not smart playlist")

                        Dim playlistName As String = CType(thisPlaylist("name"), String)
                        Dim playlistIndex As Int32 = CType(thisPlaylist("index"), Int32)
                        LogFile.WriteDebugLog("playlist name=" & playlistName)
                        LogFile.WriteDebugLog("playlist index = " & playlistIndex.ToString)
                        Dim playlistSongsTable As DataTable = GetPlaylistSongs(playlistIndex)
                        LogFile.WriteDebugLog("after dim of playlistsongtable")

                        For Each dr As DataRow In playlistSongsTable.Rows

                            LogFile.WriteDebugLog("otp of for dr loop")
                            Dim trackname As String = dr("title").ToString
                            LogFile.WriteDebugLog("trackname=" & trackname)
                            Dim albumname As String = dr("album").ToString
                            LogFile.WriteDebugLog("albumname=" & albumname)
                            Dim artistname As String = dr("artist").ToString
                            LogFile.WriteDebugLog("artistname=" & artistname)

                            ' set same status message as used in the main form for a very similar process
                            lblMessage.Text = String.Format(textRes.GetString("MSG_EXPORTING_PLAYLISTS"), playlistName) & System.Environment.NewLine & _
                                              "Track: " & trackname
                            lblMessage.Refresh()

                            LogFile.WriteDebugLog("afer updating message")

                            Dim foundTracks As IITTrackCollection
                            foundTracks = foundiTunesPlaylist.Search(trackname, ITPlaylistSearchField.ITPlaylistSearchFieldSongNames)
                            foundTracks = iTLibPlaylist.Search(trackname, ITPlaylistSearchField.ITPlaylistSearchFieldSongNames)
                            LogFile.WriteDebugLog("after setting foundtracks")


                            If Not foundTracks Is Nothing Then
                                LogFile.WriteDebugLog("foundtracks not nothing")
                                Dim Found As Boolean = False

                                For Each searchTrack As IITTrack In foundTracks

                                    LogFile.WriteDebugLog("top of for itrack loop")
                                    LogFile.WriteDebugLog("track=" & searchTrack.Name)
                                    LogFile.WriteDebugLog("album=" & searchTrack.Album)
                                    LogFile.WriteDebugLog("artist=" & searchTrack.Artist)

                                    ' Search matches song-name text, so it can return other songs.
                                    ' The exact title, album and artist must all match, and only
                                    ' the first such library track is added.
                                    If searchTrack.Name = trackname Then
                                        LogFile.WriteDebugLog("track names match")
                                        If searchTrack.Album = albumname Then
                                            LogFile.WriteDebugLog("album names match")
                                            If searchTrack.Artist = artistname Then

                                                LogFile.WriteDebugLog("atists name match")
                                                Try
                                                    LogFile.WriteDebugLog("about to call foundiTunesPlaylist.addtrack with iTrack")
                                                    foundiTunesPlaylist.AddTrack(searchTrack)
                                                    LogFile.WriteDebugLog("after call to founditunesplaylist.addtrack with iTrack")
                                                    Found = True
                                                Catch ex As Exception
                                                    LogFile.WriteDebugLog("error trying to add itrack to playlist: " & ex.Message)
                                                    Try
                                                        LogFile.WriteDebugLog("about to dim o")
                                                        Dim o As Object = searchTrack
                                                        LogFile.WriteDebugLog("about to call foundiTunesPlaylist.addtrack with o")
                                                        ' Second attempt with the same track typed as
                                                        ' Object. If it also fails, the song is left out of
                                                        ' the playlist and only the debug log records it.
                                                        foundiTunesPlaylist.AddTrack(o)
                                                        LogFile.WriteDebugLog("after call to founditunesplaylist.addtrack with o")
                                                        Found = True
                                                    Catch ex2 As Exception
                                                        LogFile.WriteDebugLog("error in about to dim o try: " & ex2.Message)
                                                    End Try

                                                End Try

                                            End If

                                        End If

                                    End If

                                    If Found Then Exit For
                                Next

                            End If

                        Next

                    End If
                    LogFile.WriteDebugLog("here xx")
                    ' The playlist just found or created becomes the parent for the next level.
                    If childNode.Nodes.Count > 0 Then
                        LogFile.WriteDebugLog("about to call createitunesplaylistforchildrenof recursively")
                        CreateiTunesPlaylistsForChildrenOf(childNode, foundiTunesPlaylist)
                    End If
                End If
                LogFile.WriteDebugLog("bottom of for/next loop")
            Next

            LogFile.WriteDebugLog("after for/next loop")
        Catch ex As Exception
            LogFile.WriteLog("CreateiTunesPlaylitsForChildrenOf", ex.Message, True, True)
            LogFile.WriteDebugLog("error: CreateITunesPlaylistForChildrentOf: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns a copy of the song rows in the given playlist, or Nothing after logging an error.
    ''' </summary>
    Private Function GetPlaylistSongs(ByVal PlaylistIndex As Int32) As DataTable
        Try
            LogFile.WriteDebugLog("top of getplaylistsongs")

            ' We need songTable because it will be wrong after adding song to playlist
            Dim songTable As DataTable = iPodDB.GetSongDataTable
            Dim playlistTable As DataTable = songTable.Clone

            Dim playlistSongTable As DataTable = iPodDB.GetPlaylistSongTable
            LogFile.WriteDebugLog("after dm of playlistsongtable")


            Dim selectedSongIndexes As DataRow() = playlistSongTable.Select("playlistindex = " & PlaylistIndex.ToString)
            LogFile.WriteDebugLog("after dim of palylistsongindexes")
            Dim song As DataRow
            For Each dr As DataRow In selectedSongIndexes

                LogFile.WriteDebugLog("top of for dr loop")

                ' Get reference to track in song table
                Dim selectedSongs As DataRow() = songTable.Select("index = " & dr.Item("songindex").ToString)


                LogFile.WriteDebugLog("after dim of songs")

                ' A playlist entry whose song index is not in the song table is skipped.
                If selectedSongs.Length > 0 Then

                    LogFile.WriteDebugLog("songs.length > 0")
                    song = selectedSongs(0)

                    LogFile.WriteDebugLog("afer setting r to songs(0)")
                    ' Add track refernce to new table locatule

                    playlistTable.Rows.Add(song.ItemArray)

                    LogFile.WriteDebugLog("afer adding r.itemarray to songtable")
                End If

                LogFile.WriteDebugLog("bottom of for dr loop")


            Next

            LogFile.WriteDebugLog("after for dr loop")


            Return playlistTable

        Catch ex As Exception
            LogFile.WriteLog("GetPlayllistSongs", ex.Message, True, True)
            Return Nothing
        End Try


    End Function

    ' **** END OF PLAYLIST EXPORT CODE

    Private Sub btnStep5Continue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStep5Continue.Click
        NextStep()
    End Sub

    Private Sub btnStep7Continue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStep7Continue.Click
        NextStep()
    End Sub

    Private Sub btnBeginCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBeginCopy.Click
        NextStep()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Only sets the flag; CopySongs reads it between tracks.
        btnCancel.Enabled = False
        copyCancelled = True
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRegister.Click
        Dim thisLicenseForm As New License
        thisLicenseForm.ShowDialog()
        thisLicenseForm.Dispose()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim thisAboutForm As New About
        thisAboutForm.ShowDialog()
        thisAboutForm.Dispose()
    End Sub

    Private Sub mnuContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContents.Click
        Help.ShowHelp(Me, AppMain.AppHelp.HelpNamespace)
    End Sub

    Private Sub btnStep6Continue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStep6Continue.Click
        ' SelectedIndex -1 means no device was found or chosen.
        If Not cboiPod.SelectedIndex = -1 Then
            NextStep()
        Else
            MessageBox.Show(textRes.GetString("MSG_IPOD_NOT_SELECTED"), Application.ProductName, MessageBoxButtons.OK)
        End If
    End Sub

    Private Sub btnCheckForiPods_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckForiPods.Click
        ' Steps back one so that NextStep reruns step 6 and scans for devices again. Flag 5 is set
        ' green again on the way.
        currentStep -= 1
        NextStep()
    End Sub

    Private Sub mnuSupportTechSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSupportTechSupport.Click
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/support.php")
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub mnuSupportCopyDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSupportCopyDatabase.Click

        Dim selectediPod As SharePodLib.IPod = CType(cboiPod.SelectedValue, SharePodLib.IPod)
        If IsNothing(selectediPod) = False Then
            Dim resultMessage As String = ""
            resultMessage = PluginLibrary.iTunesDB.CompressiTunesDB(selectediPod, Application.UserAppDataPath)

            ' An empty result shows no message.
            If resultMessage.Length > 0 Then
                MessageBox.Show(String.Format(textRes.GetString("MSG_DB_COMPRESSION_COMPLETED"), _
                                              System.Environment.NewLine, resultMessage), _
                                textRes.GetString("MSG_DB_COMPRESSION_COMPLETED_CAPTION"), _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            MessageBox.Show(textRes.GetString("MSG_COPY_DB_NO_IPOD_SEL_MSG"), textRes.GetString("MSG_COPY_DB_NO_IPOD_SEL_CAPTION"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub mnuSupportDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSupportDirectory.Click
        Try
            System.Diagnostics.Process.Start(Application.UserAppDataPath)


        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try


    End Sub

    Private Sub mnuCheckForUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCheckForUpdates.Click
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/checkforupdates.php?&sc=YOUR_PRODUCT_CODE&ver=" & Application.ProductVersion)

        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
End Class
