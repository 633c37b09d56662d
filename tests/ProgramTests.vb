' Exercises the program's start and its licence gate, the licence dialog, the wizard's menus, the
' help file beside the program, and the wizard's EncodePathFileName rules for turning a song row
' into a destination path. Each test drives real forms while a MessageBoxes watcher answers
' message boxes and hands other modal forms to a callback, so no test waits on a dialog. The Main
' test first clears the stored key and runs on its own STA thread, because Main runs and ends a
' message loop. SongRow builds the one-row table that the path tests feed to EncodePathFileName.
Imports System.Threading

''' <summary>The start behind the licence check, the licence dialog, the menus and the path rules.</summary>
Public Class ProgramTests

    ''' <summary>
    ''' Read from the product attribute of AppMain's assembly, so every expected title, setting
    ''' section and mutex name below follows the product name that assembly declares.
    ''' </summary>
    Private Shared ReadOnly Product As String = ProductOf(GetType(AppMain))

    ''' <summary>
    ''' Reads only the form's direct child labels, which is enough to find the licence dialog's
    ''' heading.
    ''' </summary>
    Private Shared Function Labels(Dialog As Form) As String()
        Return Dialog.Controls.OfType(Of Label).Select(Function(l) l.Text).ToArray
    End Function

    <Fact>
    Public Sub MainShowsTheLicenceDialogAndEndsWithoutAValidKey()
        ' Clears the stored key so that Main finds no licence, whatever an earlier run saved under
        ' the same section.
        SaveSetting(Product, "License", "Key", "")
        ' Filled by the watcher's callback on the program thread and read there after Main
        ' returns.
        Dim shownTexts As New List(Of String())
        ' An assertion failing on the program thread is not seen by the test runner, so the
        ' exception is kept here and rethrown on the test thread after Join.
        Dim failure As Exception = Nothing
        ' Main ends the message loop of its thread when another copy runs, so it gets a thread of
        ' its own.
        Dim program As New Thread(
            Sub()
                Try
                    ' The callback records each modal form's labels and closes it, so the licence
                    ' dialog that Main shows returns at once.
                    Using boxes As New MessageBoxes("OK") With {.OnDialog = Sub(f)
                                                                                shownTexts.Add(Labels(f))
                                                                                f.Close()
                                                                            End Sub}
                        ' Main returns, so the wizard never ran.
                        AppMain.Main()
                        ' Single also proves that exactly one modal form opened during the first
                        ' run.
                        Assert.Contains(Product & " Registration Required", shownTexts.Single)
                        ' Expects Main to have left the program thread's culture as en-US.
                        Assert.Equal("en-US", Thread.CurrentThread.CurrentCulture.Name)

                        ' A second copy finds the first one's mutex and ends at once.
                        Using running As New Mutex(True, Product)
                            ' The mutex is held under the product name, so this run of Main should
                            ' find a copy already running.
                            AppMain.Main()
                        End Using
                        ' Shown holds only message boxes, not the licence dialog, so its single
                        ' entry is the running-copy message.
                        Assert.Equal({Product & " is already running."}, boxes.Shown)
                        ' Still one modal form: the second run ended before reaching the licence
                        ' check.
                        Assert.Single(shownTexts)
                    End Using
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        ' The forms and the watcher's timer need a single-threaded apartment.
        program.SetApartmentState(ApartmentState.STA)
        program.Start()
        program.Join()
        ' Under Mono the ExitThread of the second copy posts its quit message to the first UI
        ' thread, this one: take it here so that it ends no later dialog.
        Application.DoEvents()
        ' Wraps the failure so that its stack trace stays in the inner exception.
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    <Fact>
    Public Sub TheLicenceDialogRefusesEveryKeyAndSavesNone()
        ' The License form is shown directly, without Main, so only its own rules are tested.
        Using boxes As New MessageBoxes("OK"), dialog As New License
            dialog.Show()
            Assert.Equal(Product & " Registration Required", dialog.lblThankYou.Text)
            Assert.StartsWith("This copy of " & Product & " is not registered.", dialog.lblMessage.Text)
            ' The register button stays off until the masked key is complete: two groups leave it
            ' off, four groups turn it on.
            Assert.False(dialog.btnRegister.Enabled)
            dialog.mtbLicenseKey.Text = "ABCDE-FGHIJ"
            Assert.False(dialog.btnRegister.Enabled)
            dialog.mtbLicenseKey.Text = "ABCDE-FGHIJ-KLMNO-PQRST"
            Assert.True(dialog.btnRegister.Enabled)
            ' The key is refused, so the click shows the invalid-key message and no key is saved.
            dialog.btnRegister.PerformClick()
            Assert.Equal({"The license key is not valid. Please check it and try again."}, boxes.Shown)
            Assert.Equal("", GetSetting(Product, "License", "Key", ""))
            dialog.btnClose.PerformClick()
            Assert.False(dialog.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TheMenusShowAboutLicenceAndHelpAndExitCloses()
        Dim dialogs As New List(Of Form)
        ' OK is tried first, so a box offering OK gets OK and one without it gets Cancel.
        Using boxes As New MessageBoxes("OK", "Cancel") With {.OnDialog = Sub(f)
                                                                              dialogs.Add(f)
                                                                              f.Close()
                                                                          End Sub}
            Dim wizard As New StepByStep
            wizard.Show()
            Assert.Equal(Product, wizard.Text)
            Assert.Equal("&About " & Product & "...", wizard.mnuAbout.Text)

            ' The About box opens modally, so the watcher passes it to OnDialog, which keeps and
            ' closes it; the cast fails if any other form opened first.
            wizard.mnuAbout.PerformClick()
            Dim about As About = CType(dialogs.Single, About)
            Assert.Equal("About " & Product, about.Text)
            Assert.Equal({Product, "Version 2.0.0", "Copyright © 2026 Galsato Mark Springfield. All rights reserved.",
                          "Copies the songs and playlists of an iPod, iPhone or iPad to a scratch drive and into iTunes."},
                         {about.lblProductName.Text, about.lblVersion.Text, about.lblCopyright.Text, about.lblDescription.Text})
            Assert.Equal(Product & " Website", about.lnkWeb.Text)

            wizard.mnuRegister.PerformClick()
            Assert.IsType(Of License)(dialogs.Last)

            ' Contents is only clicked and nothing is checked about what it opens; it must not
            ' throw before Exit is tried.
            wizard.mnuContents.PerformClick()
            wizard.mnuExit.PerformClick()
            Assert.False(wizard.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TheHelpFileThatMainNamesLiesBesideTheProgramAndHoldsItsTopic()
        ' Main names StartupPath & "\" & ProductName & ".chm", beside the program (CodeBase: the tests run a shadow copy).
        Dim helpFile As String = Path.Combine(Path.GetDirectoryName(New Uri(GetType(AppMain).Assembly.CodeBase).LocalPath), Product & ".chm")
        ' ASCII decoding gives one character per byte, so the header and the topic path can be
        ' searched as text.
        Dim help As String = Encoding.ASCII.GetString(File.ReadAllBytes(helpFile))
        ' Compiled help files begin with this four-byte signature.
        Assert.StartsWith("ITSF", help)
        Assert.Contains("/snowball.html", help)
    End Sub

    ''' <summary>
    ''' Every column is added as text, so a Track of 7 is stored as "7".
    ''' </summary>
    Private Shared Function SongRow(Optional Title As String = "Title", Optional Album As String = "Album", Optional Track As Object = 7) As DataRow
        Dim table As New DataTable
        For Each column As String In {"artist", "album", "genre", "title", "track", "year", "bitrate", "path"}
            table.Columns.Add(column)
        Next
        ' The device path is colon-separated; its last part, ABCD.mp3, is what empty patterns fall
        ' back to.
        Return table.Rows.Add("AC/DC", Album, "Rock", Title, Track, "2001", "192", ":iPod_Control:Music:F00:ABCD.mp3")
    End Function

    <Fact>
    Public Sub EncodePathFileNameFollowsItsTokensAndLengthRules()
        ' The watcher stays on because the unreadable-path case below shows a message box.
        Using root As New TempFolder, boxes As New MessageBoxes("OK")
            Dim wizard As New StepByStep
            Dim dest As String = root.Path & "Songs"
            ' The slash in AC/DC becomes AC_DC; %t gives 7 while %T pads it to 07; the extension
            ' comes from the device path.
            Assert.Equal(dest & "\Rock\AC_DC\AC_DC Album Rock Title 7 2001 192 07.mp3",
                         wizard.EncodePathFileName(SongRow, dest, "%a %b %g %s %t %y %r %T", "%g\%a", True))
            ' With the last argument True the folder is only computed; the next call, with False,
            ' creates AC_DC.
            Assert.False(Directory.Exists(dest & "\Rock"))
            ' A track of x, not a number, makes %T come out as two underscores.
            Assert.Equal(dest & "\AC_DC\x __.mp3", wizard.EncodePathFileName(SongRow(Track:="x"), dest, "x %T", "%a", False))
            Assert.True(Directory.Exists(dest & "\AC_DC"))
            ' Empty patterns keep the device's own file name directly under dest.
            Assert.Equal(dest & "\ABCD.mp3", wizard.EncodePathFileName(SongRow, dest, "", "", True))

            ' A folder past 247 characters becomes one shared folder; a name past 259 is cut to
            ' leave room for a "_0000" number.
            Assert.Equal(dest & "\Directory Too Long\Title.mp3", wizard.EncodePathFileName(SongRow(Album:=New String("a"c, 250)), dest, "%s", "%b", True))
            ' A 300-character title: the whole path is cut to 254 characters, five under 259,
            ' keeping the ".mp3" ending.
            Dim longName As String = wizard.EncodePathFileName(SongRow(Title:=New String("t"c, 300)), dest, "%s", "", True)
            Assert.Equal(254, longName.Length)
            Assert.EndsWith("ttt.mp3", longName)

            Dim noPath As DataRow = SongRow()
            noPath("path") = "nocolon"
            ' A path with no colon yields no file name: an empty result and one message box.
            Assert.Equal("", wizard.EncodePathFileName(noPath, dest, "", "", True))
            Assert.StartsWith("The file name could not be read from the device path:", boxes.Shown.Single)
            ' Without the bitrate column the method returns a text starting with ERROR:.
            noPath.Table.Columns.Remove("bitrate")
            Assert.StartsWith("ERROR:", wizard.EncodePathFileName(noPath, dest, "%s", "", True))
        End Using
    End Sub

End Class
