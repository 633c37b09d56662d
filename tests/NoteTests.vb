''' <summary>
''' Tests how Note writes, lists, reads and deletes text notes under a temporary drive folder.
''' SetNotesSetting stores Note's options in the Notes Library section of the product's settings.
''' These settings outlive a test, so any test that changes NoteLocation or IncludeAppFolder sets it
''' back in a Finally block. GetEntireNoteText and DeleteNoteFromiPod take the filename that
''' GetNoteList returns, so most tests list a note before they read or remove it.
''' </summary>
Public Class NoteTests

    Private Shared Sub SetNotesSetting(Key As String, Value As String)
        SaveSetting(ProductOf(GetType(Note)), "Notes Library", Key, Value)
    End Sub

    Private Shared Function Notes(Drive As String, Optional NoteDir As String = "", Optional AsContacts As Boolean = False) As List(Of DataRow)
        ' Turns the note table into a list of rows so that tests can use Single, First and Count.
        Return Note.GetNoteList(Drive, NoteDir, AsContacts).Rows.Cast(Of DataRow).ToList
    End Function

    <Fact>
    Public Sub WritesATextNoteAndReadsItBack()
        Using drive As New TempFolder
            ' The body is HTML; the note goes into the Home folder and its full file path comes
            ' back.
            Dim written As String = Note.TransferNoteToiPod(drive.Path, "Shopping", "<h1>List</h1><P>Milk<br>Eggs", "Home")
            Assert.True(File.Exists(written))

            Dim folder As DataRow = Note.GetFolderList(drive.Path, "", False).Rows.Cast(Of DataRow).Single
            Assert.EndsWith("Home", folder("foldername").ToString)
            Dim listed As DataRow = Notes(drive.Path, "Home").Single
            Assert.Equal("Shopping", listed("title"))
            Assert.False(CBool(listed("multipart")))
            Dim nl As String = Environment.NewLine
            ' The h1 heading ends in a blank line and br becomes a single line break, so the
            ' markup comes back as plain text with these breaks.
            Assert.Equal("List" & nl & nl & "Milk" & nl & "Eggs", Note.GetEntireNoteText(drive.Path, "Home", listed("filename").ToString, False))
        End Using
    End Sub

    <Fact>
    Public Sub WritesALongNoteAsPagesAndReadsItBackWhole()
        ' 900 pieces of 9 characters, 8,100 characters in all: enough for three pages but not
        ' four.
        Dim body As String = String.Concat(Enumerable.Range(0, 900).Select(Function(i) "line " & i.ToString("000") & "."))
        Using drive As New TempFolder
            ' For a multi-page note the return value is a folder path that the page file names are
            ' appended to.
            Dim folder As String = Note.TransferNoteToiPod(drive.Path, "Diary", body, "")
            Assert.True(File.Exists(folder & "Page 3.txt"))
            Assert.False(File.Exists(folder & "Page 4.txt"))
            ' Page 1 links to the next page with a relative href.
            Assert.Contains("<a href=""Page 2.txt"">Page 2</a>", File.ReadAllText(folder & "Page 1.txt"))

            Dim listed As DataRow = Notes(drive.Path).Single
            Assert.True(CBool(listed("multipart")))
            Assert.EndsWith("Diary", listed("title").ToString)
            ' The links between pages are not part of the text read back, which equals the
            ' original body.
            Assert.Equal(body, Note.GetEntireNoteText(drive.Path, "", listed("filename").ToString, False))

            ' Overwriting replaces the pages in the same folder.
            Dim shorter As String = body.Substring(0, 5000)
            ' Passing True and the existing name Diary overwrites the note instead of making a new
            ' one, and the same folder path comes back.
            Assert.Equal(folder, Note.TransferNoteToiPod(drive.Path, "Diary", shorter, "", True, "Diary"))
            ' The 5,000-character text comes back exactly, so no pages from the longer note add to
            ' it.
            Assert.Equal(shorter, Note.GetEntireNoteText(drive.Path, "", listed("filename").ToString, False))
        End Using
    End Sub

    <Fact>
    Public Sub WritesANoteAsAContactWhenNoteLocationIsC()
        Using drive As New TempFolder
            ' NoteLocation C writes notes as .vcf files in the contacts area; Finally resets it to
            ' N.
            SetNotesSetting("NoteLocation", "C")
            Try
                Dim written As String = Note.TransferNoteToiPod(drive.Path, "Call Bob", Environment.NewLine & "Ask about" & Environment.NewLine & Environment.NewLine & "the car", "")
                ' The file is the title plus .vcf, inside a Contacts subfolder named after the
                ' product.
                Assert.EndsWith("Call Bob.vcf", written)
                Assert.Contains(Path.Combine("Contacts", ProductOf(GetType(Note))), written.Replace("\", Path.DirectorySeparatorChar))
                Dim listed As DataRow = Notes(drive.Path, AsContacts:=True).Single
                Assert.Equal("Call Bob", listed("title"))
                Dim nl As String = Environment.NewLine
                ' The leading line break is dropped, the blank line comes back as a line holding
                ' one space, and a trailing line break is added.
                Assert.Equal("Ask about" & nl & " " & nl & "the car" & nl, Note.GetEntireNoteText(drive.Path, "", listed("filename").ToString, True))
                ' Deleting a contact note passes True, the same flag used to list and read it.
                Assert.True(Note.DeleteNoteFromiPod(drive.Path, "", listed("filename").ToString, True))
                Assert.Empty(Notes(drive.Path, AsContacts:=True))

                ' The folders of contact notes are listed from where they are written.
                Note.TransferNoteToiPod(drive.Path, "Call Ann", "x", "Home")
                ' With the contact flag, GetFolderList looks where contact notes are written, so
                ' Home is found.
                Assert.EndsWith("Home", Note.GetFolderList(drive.Path, "", True).Rows.Cast(Of DataRow).Single()("foldername").ToString)
            Finally
                SetNotesSetting("NoteLocation", "N")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DeletesANoteNotesByDateAndANoteFolder()
        Using drive As New TempFolder
            Note.TransferNoteToiPod(drive.Path, "One", "first", "Old")
            Note.TransferNoteToiPod(drive.Path, "Two", New String("b"c, 5000), "Old")
            Note.TransferNoteToiPod(drive.Path, "Kept", "kept", "Work")
            Dim one As DataRow = Notes(drive.Path, "Old").First(Function(r) r("title").ToString = "One")
            Assert.True(Note.DeleteNoteFromiPod(drive.Path, "Old", one("filename").ToString, False))
            ' A second delete of the same file returns False.
            Assert.False(Note.DeleteNoteFromiPod(drive.Path, "Old", one("filename").ToString, False))
            ' The 5,000-character note counts as a single entry.
            Assert.Single(Notes(drive.Path, "Old"))

            ' Notes written before the date go, newer ones stay, and the result tells whether any went.
            Assert.False(Note.DeleteNotesByDate(drive.Path, "Work", DateTime.Now.AddDays(-1)))
            Assert.Single(Notes(drive.Path, "Work"))
            ' An empty folder name with tomorrow's date removes every note and the Notes folder
            ' itself.
            Assert.True(Note.DeleteNotesByDate(drive.Path, "", DateTime.Now.AddDays(1)))
            Assert.False(Directory.Exists(drive.Path & "Notes"))

            Note.TransferNoteToiPod(drive.Path, "Kept", "kept", "Work")
            ' Removes the folder holding the note that was written into it just before.
            Note.DeleteNoteDirectory(drive.Path, "Work")
            Assert.Empty(Notes(drive.Path, "Work"))
        End Using
    End Sub

    <Fact>
    Public Sub NamesFoldersAndMissingNotesFollowTheSettingsAndRules()
        Using drive As New TempFolder, boxes As New MessageBoxes("OK")
            ' A second note of the same title gets a number; overwriting replaces the first.
            Note.TransferNoteToiPod(drive.Path, "Plan", "a", "")
            ' Without the overwrite flag, a second note named Plan gets the number 1.
            Assert.EndsWith("Plan1.txt", Note.TransferNoteToiPod(drive.Path, "Plan", "b", ""))
            Assert.EndsWith("Plan.txt", Note.TransferNoteToiPod(drive.Path, "Plan", "c", "", True, "Plan"))
            ' Plan and Plan1 remain, because the overwrite replaced Plan.
            Assert.Equal(2, Notes(drive.Path).Count)

            ' Characters a file name cannot hold are replaced, in the title and the folder.
            Dim written As String = Note.TransferNoteToiPod(drive.Path, "A/B: C?", "x", "Mine|Yours")
            ' Each of / : ? | becomes an underscore, while the space stays.
            Assert.EndsWith("Mine_Yours\A_B_ C_.txt", written)

            SetNotesSetting("IncludeAppFolder", "True")
            Try
                written = Note.TransferNoteToiPod(drive.Path, "Inside", "x", "")
                ' With IncludeAppFolder on, notes go under Notes\<product>\, and listing the root
                ' now sees only that folder's one note, not Plan and Plan1.
                Assert.Contains("Notes\" & ProductOf(GetType(Note)) & "\Inside", written)
                Assert.Single(Notes(drive.Path))
            Finally
                SetNotesSetting("IncludeAppFolder", "False")
            End Try

            Assert.Equal("", Note.GetEntireNoteText(drive.Path, "", "Missing.txt", False))
            ' Exactly one message box is shown, naming the missing file; nothing earlier in the
            ' test showed one.
            Assert.Equal({"The note ""Missing.txt"" could not be found on the device."}, boxes.Shown)
        End Using
    End Sub

End Class
