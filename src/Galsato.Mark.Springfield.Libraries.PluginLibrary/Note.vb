Imports System.IO
Imports System.Text
Imports System.Resources
Imports System.Reflection
Imports System.Data
Imports System.Data.OleDb
Imports System.Xml
Imports System.Drawing
Imports System.Windows.Forms
Imports Galsato.Mark.Springfield.Libraries.PluginLibrary.Utilities

''' <summary>
''' Shared helpers that write, list, read and delete notes on the player's drive. Text notes live
''' under "Notes\" and vCards under "Contacts\&lt;ProductName&gt;\", chosen by the "NoteLocation"
''' setting.
''' </summary>
Public Class Note

#Region "iPod Transfer"
    ''' <summary>
    ''' Simple method of sending a note to the iPod simply as text notes.  The XML required
    ''' by Entourage and Notebook is not required here.
    ''' </summary>
    ''' <param name="iPodDriveLetter">The drive letter on the iPod where we'll save the Notes</param>
    ''' <param name="Title">The title of the note</param>
    ''' <param name="Body">The content of the note</param>
    ''' <returns>Returns the file path to the file saved on the iPod</returns>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Function TransferNoteToiPod(ByVal iPodDriveLetter As String, _
            ByVal Title As String, ByVal Body As String, ByVal NoteDir As String) As String

        ' The title doubles as the file name prefix, and an existing note of the same name is kept
        ' by adding a numeric suffix.
        Return TransferNoteToiPod(iPodDriveLetter, Title, Body, NoteDir, False, Title)

    End Function

    ''' <summary>
    ''' Simple method of sending a note to the iPod simply as text notes.  The XML required
    ''' by Entourage and Notebook is not required here.
    ''' </summary>
    ''' <param name="iPodDriveLetter">The drive letter on the iPod where we'll save the Notes</param>
    ''' <param name="Title">The title of the note</param>
    ''' <param name="Body">The content of the note</param>
    ''' <param name="OverwriteDuplicate">Setting this to TRUE will overwrite the note in case the title
    ''' already exists.  Otherwise (FALSE), a numeric suffix will be appended to the title and the note
    ''' will be written besides the original.</param>
    ''' <param name="FilePrefix">Allows you to specify a file system-safe prefix to the note file name.
    ''' This is used primarily to keep the file names reasonable and file system compliant with characters
    ''' that may not work for the iPod.  If you have a note title longer than will fit in the 20 characters
    ''' of a note file name or if you have characters which are considered invalid for a file name, sending
    ''' them as characters here will validate their suitability and truncate them to a compliant length.</param>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Function TransferNoteToiPod(ByVal iPodDriveLetter As String, _
            ByVal Title As String, ByVal Body As String, ByVal NoteDir As String, _
            ByVal OverwriteDuplicate As Boolean, ByVal FilePrefix As String) As String

        Dim settings As New SettingsDB

        ' Make sure our NoteDir structure is file system safe
        NoteDir = MakeValidFileSystemName(NoteDir, True)

        ' Only "C" selects contacts. Any other value, including the default "N", writes text
        ' notes.
        Dim NoteLocation As String = settings.GetSetting("Notes Library", "NoteLocation", "N")
        Dim IncludeAppFolder As Boolean = _
                System.Convert.ToBoolean(settings.GetSetting("Notes Library", "IncludeAppFolder", "False"))
        ' The contact path ignores OverwriteDuplicate and IncludeAppFolder. It always writes under
        ' Contacts\<ProductName> and replaces a vCard with the same file name. Its "_" name prefix
        ' is dropped again when GetNoteList reads the FN line.
        If NoteLocation = "C" Then
            ' We're going to store these notes as Contacts
            Return SaveNoteAsContact(iPodDriveLetter, Title, Body, NoteDir, "_", FilePrefix)
        End If

        ' Validate the file name
        Dim ValidFilePrefix As String = MakeValidFileSystemName(FilePrefix.Trim, False)
        Dim NotePath As String = ""

        ' The separator is added only for a non-empty folder, so an empty NoteDir puts notes
        ' directly in the Notes root. The drive string is concatenated as is, so it must already
        ' end with "\"; "E:\" gives "E:\Notes\".
        If NoteDir.Length Then NoteDir &= "\"

        Try

            ' Eliminate unsupported HTML
            Body = Body.Replace("<P>", Environment.NewLine & Environment.NewLine)
            ' Replace is case-sensitive, so only these exact tag spellings are converted; "<Br>"
            ' or "<P class=x>" stay in the text. Opening paragraph tags become a blank line and
            ' closing ones are dropped.
            Body = Body.Replace("<p/>", Environment.NewLine & Environment.NewLine)
            Body = Body.Replace("<P/>", Environment.NewLine & Environment.NewLine)
            Body = Body.Replace("<p />", Environment.NewLine & Environment.NewLine)
            Body = Body.Replace("<P />", Environment.NewLine & Environment.NewLine)
            Body = Body.Replace("</p>", "")
            Body = Body.Replace("</P>", "")

            Body = Body.Replace("<br>", Environment.NewLine)
            Body = Body.Replace("<BR>", Environment.NewLine)
            Body = Body.Replace("<br/>", Environment.NewLine)
            Body = Body.Replace("<BR/>", Environment.NewLine)
            Body = Body.Replace("<br />", Environment.NewLine)
            Body = Body.Replace("<BR />", Environment.NewLine)

            Body = Body.Replace("<h1>", "")
            Body = Body.Replace("<H1>", "")
            Body = Body.Replace("<h2>", "")
            Body = Body.Replace("<H2>", "")
            Body = Body.Replace("<h3>", "")
            Body = Body.Replace("<H3>", "")
            Body = Body.Replace("<h4>", "")
            Body = Body.Replace("<H4>", "")

            Body = Body.Replace("</h1>", "")
            Body = Body.Replace("</H1>", "")
            Body = Body.Replace("</h2>", "")
            Body = Body.Replace("</H2>", "")
            Body = Body.Replace("</h3>", "")
            Body = Body.Replace("</H3>", "")
            Body = Body.Replace("</h4>", "")
            Body = Body.Replace("</H4>", "")

            Dim NotePrefix As String

            If IncludeAppFolder Then
                NotePrefix = iPodDriveLetter & "Notes\" & Application.ProductName & "\" & NoteDir
            Else
                NotePrefix = iPodDriveLetter & "Notes\" & NoteDir
            End If
            Dim FileName As String, FilePath As String
            Dim i As Integer

            ' The limit counts UTF-8 bytes of the body alone, not characters. For example, 2000
            ' characters that take two bytes each make 4000 bytes and go to the paged branch. The
            ' header and title lines are not counted.
            If Encoding.UTF8.GetByteCount(Body) < 3800 Then

                ' Check if the file already exists and if we shouldn't overwrite it, then make
                ' sure that we have a valid file name
                If OverwriteDuplicate Then
                    ' With overwrite the old file is deleted and the same name reused. Otherwise
                    ' the loop tries "Note", "Note1", "Note2"… and takes the first name with no
                    ' existing .txt file.
                    FileName = ValidFilePrefix
                    FilePath = NotePrefix & FileName & ".txt"
                    ' Remove the existing file so that it is replaced
                    If File.Exists(FilePath) Then File.Delete(FilePath)

                Else
                    i = 0
                    Do

                        If i = 0 Then
                            FileName = ValidFilePrefix
                        Else
                            FileName = ValidFilePrefix & i.ToString
                        End If
                        FilePath = NotePrefix & FileName & ".txt"
                        i = i + 1
                    Loop While File.Exists(FilePath)
                End If

                ' The folder must exist before StreamWriter opens the file.
                If Not Directory.Exists(NotePrefix) Then Directory.CreateDirectory(NotePrefix)

                Using nf As New StreamWriter(FilePath, False, Encoding.UTF8)
                    ' Readers skip a first line starting with "<?xml encoding" and then treat the next
                    ' line as the title, so these two lines must stay in this order.
                    nf.WriteLine("<?xml encoding=""UTF8""?>")
                    nf.WriteLine("<TITLE>" & Title.Trim & "</TITLE>")
                    nf.Write(Body)
                End Using

                NotePath = FilePath

            Else

                ' We can break the NOTE up into multiple Pages.
                Dim MaxLength As Integer
                Dim MainBodyIndex As Integer = 0
                Dim PageNum As Integer = 0
                Dim PageTitle As String, PageFileName As String, PagePath As String
                Dim TextChars() As Char = Body.ToCharArray

                If IncludeAppFolder Then
                    NotePrefix = iPodDriveLetter & "Notes\" & Application.ProductName & "\" & NoteDir
                Else
                    NotePrefix = iPodDriveLetter & "Notes\" & NoteDir
                End If

                ' Create the Note folder for a multi-paged note
                i = 0
                ' Picks the first free folder name, checking only folders, so a single-file note
                ' named "Note.txt" does not block a folder named "Note". With overwrite the first
                ' name is taken and its old pages are removed so that they are replaced.
                Do

                    If i = 0 Then
                        FileName = ValidFilePrefix
                    Else
                        FileName = ValidFilePrefix & i.ToString
                    End If
                    FilePath = NotePrefix & FileName & "\"
                    i = i + 1
                Loop While Not OverwriteDuplicate AndAlso Directory.Exists(FilePath)
                If OverwriteDuplicate AndAlso Directory.Exists(FilePath) Then Directory.Delete(FilePath, True)

                ' We'll put the pages in this directory on the iPod

                Do

                    ' Keeps the form responsive while a long note is split into many page files.
                    Application.DoEvents()

                    PageNum = PageNum + 1
                    PageFileName = "Page " & PageNum.ToString & ".txt"
                    PagePath = FilePath & PageFileName

                    ' Make sure we'll have a valid directory
                    If Not Directory.Exists(FilePath) Then Directory.CreateDirectory(FilePath)

                    ' Write the current page out to the file
                    Dim FP As New StreamWriter(PagePath, False, Encoding.UTF8)

                    Try
                        FP.WriteLine("<?xml encoding=""UTF8""?>")

                        PageTitle = "Page " & PageNum.ToString
                        FP.WriteLine("<TITLE>" & PageTitle & "</TITLE>")

                        ' Write the maximum number of characters to this page
                        MaxLength = 3800 - PageTitle.Length
                        Dim TotalLength As Integer = 0

                        Do While Not (TotalLength >= MaxLength _
                             Or MainBodyIndex >= Body.Length)

                            Dim c As Char = TextChars(MainBodyIndex)
                            TotalLength = TotalLength + Encoding.UTF8.GetByteCount(CStr(c))
                            FP.Write(c)
                            MainBodyIndex = MainBodyIndex + 1

                        Loop

                        ' Add a link to the next page if we have more text
                        Dim NextPageNum As Integer
                        ' Only pages with text still to follow get a link, so the last page has
                        ' none. GetEntireNoteText cuts each page at the last blank line before
                        ' such a link, and this layout must match it.
                        If MainBodyIndex < Body.Length Then
                            NextPageNum = PageNum + 1
                            Dim NextPageFile As String = "Page " & NextPageNum.ToString & ".txt"
                            FP.WriteLine(Environment.NewLine & Environment.NewLine & _
                                "<a href=""" & NextPageFile & """>" & _
                                "Page " & NextPageNum.ToString & "</a>")
                        End If

                    Catch ex As Exception
                        ' The Finally closes the page file first, then the outer handler shows the
                        ' message and returns the path reached so far.
                        Throw ex
                    Finally
                        FP.Close()
                    End Try

                    ' For a paged note the returned path is the folder, with a trailing "\", not a
                    ' page file.
                    NotePath = FilePath

                Loop While MainBodyIndex < Body.Length

            End If

        Catch ex As Exception

            ' On failure the message is shown and the method returns either "" or the last page
            ' folder already assigned.
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

        Return NotePath

    End Function

    ''' <summary>
    ''' Saves the current note to the iPod as a vCard 
    ''' </summary>
    ''' <param name="iPodDriveLetter">Drive on the iPod to store the contact</param>
    ''' <param name="Title"></param>
    ''' <param name="Body"></param>
    ''' <param name="NoteDir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Overloads Shared Function SaveNoteAsContact(ByVal iPodDriveLetter As String, _
                                        ByVal Title As String, ByVal Body As String, _
                                        ByVal NoteDir As String, ByVal NamePrefix As String) As String

        Return SaveNoteAsContact(iPodDriveLetter, Title, Body, NoteDir, NamePrefix, Title)

    End Function

    ''' <summary>
    ''' Saves the current note to the iPod as a vCard 
    ''' </summary>
    ''' <param name="iPodDriveLetter">Drive on the iPod to store the contact</param>
    ''' <param name="Title"></param>
    ''' <param name="Body"></param>
    ''' <param name="NoteDir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Overloads Shared Function SaveNoteAsContact(ByVal iPodDriveLetter As String, _
                                        ByVal Title As String, ByVal Body As String, _
                                        ByVal NoteDir As String, ByVal NamePrefix As String, _
                                        ByVal FilePrefix As String) As String
        ' rv is set before writing and reset to "" on any error, so a non-empty result means the
        ' vCard was written.
        Dim rv As String = ""

        Try

            Dim ContactPath As String = iPodDriveLetter & "Contacts\" & _
                                        Application.ProductName & "\" & NoteDir
            ' One vCard per file prefix. An existing file of the same name is overwritten.
            Dim FilePath As String = ContactPath & "\" & MakeValidFileSystemName(FilePrefix, False) & _
                                     ".vcf"
            rv = FilePath

            If Not Directory.Exists(ContactPath) Then Directory.CreateDirectory(ContactPath)

            Using nf As New StreamWriter(FilePath, False, Encoding.UTF8)
                nf.WriteLine("BEGIN:VCARD")
                ' GetNoteList and GetEntireNoteText accept only vCards whose second line is exactly
                ' this PRODID line, which tells these notes apart from other contacts.
                nf.WriteLine("PRODID:" & Application.ProductName)
                nf.WriteLine("FN:" & NamePrefix & Title)

                ' Drops one leading line break so the first ORG line carries text.
                If Body.StartsWith(Environment.NewLine) Then _
                    Body = Body.Substring(Environment.NewLine.Length)
                Dim sr As New StringReader(Body)
                Dim ContentLine As String = sr.ReadLine()
                Do Until ContentLine Is Nothing

                    ' Each body line becomes its own ORG line. Blank lines are written as "ORG: " and
                    ' read back as a single space.
                    If ContentLine.Trim.Length = 0 Then
                        nf.WriteLine("ORG: ")
                    Else
                        nf.WriteLine("ORG:" & ContentLine)
                    End If

                    ContentLine = sr.ReadLine()
                Loop

                sr.Close()

                nf.WriteLine("END:VCARD")

            End Using

        Catch ex As Exception

            rv = ""
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

        Return rv

    End Function
#End Region

#Region "Note Deletion"

    ''' <summary>
    ''' Delete the note folder, i.e. all note files, from the iPod
    ''' </summary>
    ''' <param name="iPodDriveLetter">The drive letter of the iPod storing the note</param>
    ''' <param name="NoteDir">The folder path</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteNoteDirectory(ByVal iPodDriveLetter As String, ByVal NoteDir As String)
        ' Deletes the whole folder recursively. The root searched follows the NoteLocation setting
        ' at the time of deletion, not the setting used when the notes were written.
        Dim settings As New SettingsDB

        Dim NoteLocation As String = settings.GetSetting("Notes Library", "NoteLocation", "N")
        If NoteLocation = "C" Then
            ' We saved these notes as Contacts
            DeleteNoteDirectoryAsContacts(iPodDriveLetter, NoteDir)
            Exit Sub
        End If

        Dim DestinationPath As String
        Dim IncludeAppFolder As Boolean = _
                System.Convert.ToBoolean(settings.GetSetting("Notes Library", "IncludeAppFolder", "False"))
        If IncludeAppFolder Then
            DestinationPath = iPodDriveLetter & "Notes\" & Application.ProductName & "\" & NoteDir
        Else
            DestinationPath = iPodDriveLetter & "Notes\" & NoteDir
        End If
        If Directory.Exists(DestinationPath) Then
            Directory.Delete(DestinationPath, True)
        End If

    End Sub

    ''' <summary>
    ''' Always includes the ProductName folder, matching where SaveNoteAsContact writes.
    ''' </summary>
    Private Shared Sub DeleteNoteDirectoryAsContacts(ByVal iPodDriveLetter As String, ByVal NoteDir As String)
        Dim DestinationPath As String = iPodDriveLetter & "Contacts\" & _
            Application.ProductName & "\" & NoteDir
        If Directory.Exists(DestinationPath) Then
            Directory.Delete(DestinationPath, True)
        End If
    End Sub

    ''' <summary>
    ''' This method goes through the temporary directory and removes notes from iPod older than
    ''' a certain date
    ''' </summary>
    ''' <param name="iPodDriveLetter">Represents the disk drive for the iPod if running in Windows</param>
    ''' <param name="NotePath">Specifies the unique path on the iPod to the notes.  Root is provided programatically.</param>
    ''' <param name="DeleteToDate">Older than the date provided</param>
    ''' <returns>Returns TRUE if any files were removed or FALSE otherwise</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function DeleteNotesByDate(ByVal iPodDriveLetter As String, _
                                       ByVal NotePath As String, _
                                       ByVal DeleteToDate As Date) As Boolean

        ' Both roots are always pruned, whatever NoteLocation is set to. The result is True if
        ' either call returns True.
        Dim NotesDeleted As Boolean = DeleteNotesByDate(iPodDriveLetter, NotePath, DeleteToDate, False)
        Dim ContactsDeleted As Boolean = DeleteNotesByDate(iPodDriveLetter, NotePath, DeleteToDate, True)

        If NotesDeleted Then
            Return True
        End If

        Return ContactsDeleted

    End Function

    ''' <summary>
    ''' This method goes through the temporary directory and removes notes from iPod older than
    ''' a certain date
    ''' </summary>
    ''' <param name="iPodDriveLetter">Represents the disk drive for the iPod if running in Windows</param>
    ''' <param name="DestinationNotePath">Specifies the unique path on the iPod to the notes.  Root is provided programatically.</param>
    ''' <param name="DeleteToDate">Older than the date provided</param>
    ''' <returns>Returns TRUE if any files were removed or FALSE otherwise</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function DeleteNotesByDate(ByVal iPodDriveLetter As String, _
                                       ByVal DestinationNotePath As String, _
                                       ByVal DeleteToDate As Date, _
                                       ByVal AsContact As Boolean) As Boolean
        Dim rv As Boolean = False

        Dim settings As New SettingsDB
        Dim DestinationPath As String
        Dim IncludeAppFolder As Boolean = _
                System.Convert.ToBoolean(settings.GetSetting("Notes Library", "IncludeAppFolder", "False"))

        Try

            If Not AsContact Then

                If IncludeAppFolder Then
                    DestinationPath = iPodDriveLetter & "Notes\" & Application.ProductName & "\" & _
                        DestinationNotePath
                Else
                    DestinationPath = iPodDriveLetter & "Notes\" & DestinationNotePath
                End If

                ' The trailing separator keeps the prefix usable for GetDirectories and GetFiles.
                If Not DestinationPath.EndsWith("\") Then DestinationPath = DestinationPath & "\"

                If Directory.Exists(DestinationPath) Then

                    ' Delete the multi-note directories
                    For Each dirName As String In Directory.GetDirectories(DestinationPath)

                        ' Multi-page notes are aged by their folder's own timestamp and removed as
                        ' a whole. Strict less-than keeps entries written exactly at DeleteToDate.
                        If Directory.GetLastWriteTime(dirName) < DeleteToDate Then
                            Directory.Delete(dirName, True)
                            rv = True
                        End If

                    Next

                    ' Delete the individual files within the directory
                    For Each fileName As String In Directory.GetFiles(DestinationPath)

                        If File.GetLastWriteTime(fileName) < DeleteToDate Then
                            File.Delete(fileName)
                            rv = True
                        End If

                    Next

                    ' If the folder is left empty it is removed as well. The next transfer
                    ' recreates it with CreateDirectory.
                    If Directory.GetFileSystemEntries(DestinationPath).GetLength(0) = 0 Then
                        ' Remove the empty directory
                        Directory.Delete(DestinationPath, True)
                    End If

                End If

            Else

                ' Delete as vCards
                DestinationPath = iPodDriveLetter & "Contacts\" & Application.ProductName & "\" & DestinationNotePath
                If Directory.Exists(DestinationPath) Then

                    ' Delete the individual files within the directory
                    For Each fileName As String In Directory.GetFiles(DestinationPath)

                        If File.GetLastWriteTime(fileName) < DeleteToDate Then
                            File.Delete(fileName)
                            rv = True
                        End If

                    Next

                    If Directory.GetFileSystemEntries(DestinationPath).GetLength(0) = 0 Then
                        ' Remove the empty directory
                        Directory.Delete(DestinationPath, True)
                    End If

                End If

            End If

        Catch ex As Exception

            LogFile.WriteLog("NoteLibrary.DeleteNotesByDatet", ex.Message, True, True)

        End Try

        Return rv

    End Function

    ''' <summary>
    ''' Deletes the note from the iPod. If note text file is multipart, i.e. stored as Directory with 
    ''' individual text files then it deletes the Directory as well. 
    ''' </summary>
    ''' <param name="iPodDriveLetter">Specifies the drive letter to the iPod Notes</param>
    ''' <param name="NotePath">Specifies the location of the note file on the iPod</param>
    ''' <param name="NoteFileName">Specifies the file name of the note</param>
    ''' <returns>Returns TRUE if the note was deleted, else FALSE</returns>
    ''' <remarks></remarks>
    Public Shared Function DeleteNoteFromiPod(ByVal iPodDriveLetter As String, _
                                              ByVal NotePath As String, _
                                              ByVal NoteFileName As String, _
                                              ByVal AsContact As Boolean) As Boolean

        Dim rv As Boolean = False

        Dim settings As New SettingsDB
        Dim IncludeAppFolder As Boolean = _
                System.Convert.ToBoolean(settings.GetSetting("Notes Library", "IncludeAppFolder", "False"))

        Try

            If Not AsContact Then

                If IncludeAppFolder Then
                    NotePath = iPodDriveLetter & "Notes\" & Application.ProductName & "\" & NotePath
                Else
                    NotePath = iPodDriveLetter & "Notes\" & NotePath
                End If
                If Not NotePath.EndsWith("\") Then NotePath = NotePath & "\"

                ' NoteFileName is the "filename" value from GetNoteList: a page folder name, or a
                ' .txt name with its extension. A folder of that name is checked first.
                If Directory.Exists(NotePath & NoteFileName) Then
                    Directory.Delete(NotePath & NoteFileName, True)
                    rv = True
                ElseIf File.Exists(NotePath & NoteFileName) Then
                    File.Delete(NotePath & NoteFileName)
                    rv = True
                End If

            Else

                ' Delete from the iPod as a Contact
                NotePath = iPodDriveLetter & "Contacts\" & Application.ProductName & "\" & NotePath
                If Not NotePath.EndsWith("\") Then NotePath &= "\"
                If File.Exists(NotePath & NoteFileName) Then
                    File.Delete(NotePath & NoteFileName)
                    rv = True
                End If

            End If

        Catch ex As Exception

            LogFile.WriteLog("NoteLibrary.GetEntireNoteText", ex.Message, True, True)

        End Try

        Return rv

    End Function

#End Region

    ''' <summary>
    ''' Lists only the immediate subfolders, giving the last path segment as "foldername" and the
    ''' full path as "folderpath". A missing folder gives an empty table.
    ''' </summary>
    Public Shared Function GetFolderList(ByVal iPodDriveLetter As String, _
                                         ByVal NoteDir As String, _
                                         ByVal NotesAsContacts As Boolean) As DataTable

        Dim rv As New DataTable("folders")
        rv.Columns.Add("foldername", Type.GetType("System.String"))
        rv.Columns.Add("folderpath", Type.GetType("System.String"))

        Dim settings As New SettingsDB
        Dim IncludeAppFolder As Boolean = _
            System.Convert.ToBoolean(settings.GetSetting("Notes Library", "IncludeAppFolder", "False"))

        If NoteDir.Length Then NoteDir &= "\"

        Dim _ipodnoteroot As String
        If NotesAsContacts Then
            _ipodnoteroot = "Contacts\"
        Else
            _ipodnoteroot = "Notes\"
        End If

        Dim NotePrefix As String
        If IncludeAppFolder OrElse NotesAsContacts Then
            ' Contacts always lie under the ProductName folder, where SaveNoteAsContact writes
            ' them; text notes only when IncludeAppFolder is set.
            NotePrefix = iPodDriveLetter & _ipodnoteroot & Application.ProductName & "\" & NoteDir
        Else
            NotePrefix = iPodDriveLetter & _ipodnoteroot & NoteDir
        End If

        If Directory.Exists(NotePrefix) Then

            For Each dirPath As String In Directory.GetDirectories(NotePrefix)

                Dim NewRow As DataRow = rv.NewRow
                Dim lastIndex As Integer = dirPath.LastIndexOf("\")
                Dim fname As String
                If lastIndex > -1 Then
                    fname = dirPath.Substring(lastIndex + 1)
                Else
                    fname = dirPath
                End If
                NewRow.Item("foldername") = fname
                NewRow.Item("folderpath") = dirPath
                rv.Rows.Add(NewRow)

            Next

        End If

        Return rv

    End Function

    ''' <summary>
    ''' Returns one row per note with title, full path, file name, and whether it is a paged folder.
    ''' A missing folder gives an empty table.
    ''' </summary>
    Public Shared Function GetNoteList(ByVal iPodDriveLetter As String, _
                                       ByVal NoteDir As String, _
                                       ByVal NotesAsContacts As Boolean) As DataTable

        Dim rv As New DataTable("notes")
        rv.Columns.Add("title", Type.GetType("System.String"))
        rv.Columns.Add("path", Type.GetType("System.String"))
        rv.Columns.Add("filename", Type.GetType("System.String"))
        rv.Columns.Add("multipart", Type.GetType("System.Boolean"))

        Dim settings As New SettingsDB
        Dim IncludeAppFolder As Boolean = _
            System.Convert.ToBoolean(settings.GetSetting("Notes Library", "IncludeAppFolder", "False"))

        If NotesAsContacts Then

            ' Retrieve these from vcards
            If NoteDir.Length Then NoteDir &= "\"

            Dim _contactsdir As String = iPodDriveLetter & "Contacts\" & _
                                        Application.ProductName & "\" & NoteDir

            If Directory.Exists(_contactsdir) Then

                Dim _fname As String

                For Each _vcfPath As String In Directory.GetFiles(_contactsdir, "*.vcf")
                    Dim reader As New StreamReader(_vcfPath, Encoding.UTF8)
                    ' Skips BEGIN:VCARD. Comparing Nothing with "=" in VB treats it as "", so a
                    ' one-line file is simply skipped.
                    reader.ReadLine()
                    Dim _vcfLine As String = reader.ReadLine()

                    Try

                        If _vcfLine = "PRODID:" & Application.ProductName Then

                            Dim lastIndex As Integer = _vcfPath.LastIndexOf("\")
                            _fname = _vcfPath.Substring(lastIndex + 1)

                            _vcfLine = reader.ReadLine()
                            Dim _title As String
                            If _vcfLine.StartsWith("FN:") Then
                                ' Substring(4) drops "FN:" and one more character, which is the
                                ' "_" that TransferNoteToiPod adds. For example, "FN:_Shopping"
                                ' gives "Shopping".
                                _title = _vcfLine.Substring(4)
                            Else
                                _title = _fname
                            End If

                            Dim NewRow As DataRow = rv.NewRow
                            NewRow.Item("title") = _title
                            NewRow.Item("path") = _vcfPath
                            NewRow.Item("filename") = _fname
                            NewRow.Item("multipart") = False

                            rv.Rows.Add(NewRow)

                        End If

                    Catch ex As Exception
                        LogFile.WriteLog("NoteLibrary.GetNoteList", ex.Message, True, True)
                    Finally
                        reader.Close()
                    End Try

                Next

            End If

        Else

            If NoteDir.Length Then NoteDir &= "\"

            Dim NotePrefix As String
            If IncludeAppFolder Then
                NotePrefix = iPodDriveLetter & "Notes\" & Application.ProductName & "\" & NoteDir
            Else
                NotePrefix = iPodDriveLetter & "Notes\" & NoteDir
            End If

            If Directory.Exists(NotePrefix) Then

                Dim Title As String
                Dim NoteFileName As String

                ' Retrieve the collection of directories on the iPod that represent a multi-part note
                For Each dirPath As String In Directory.GetDirectories(NotePrefix)

                    Dim lastIndex As Integer = dirPath.LastIndexOf("\")
                    If lastIndex > -1 Then
                        NoteFileName = dirPath.Substring(lastIndex + 1)
                    Else
                        NoteFileName = dirPath
                    End If
                    Dim NewRow As DataRow = rv.NewRow
                    ' Page files only carry "Page N" titles, so a paged note is listed under its
                    ' folder name.
                    NewRow.Item("title") = NoteFileName
                    NewRow.Item("path") = dirPath
                    ' This is to maintain the uniqueness for the selection of the note by title
                    NewRow.Item("filename") = NoteFileName
                    NewRow.Item("multipart") = True
                    rv.Rows.Add(NewRow)

                Next

                ' Retrieve the collection of txt files on the iPod that represent 
                ' a single note or page
                For Each NotePath As String In Directory.GetFiles(NotePrefix, "*.txt")

                    ' Notes are written with a UTF-8 preamble, which StreamReader detects by
                    ' default. Encoding.Default only applies to files without one.
                    Dim oReader As New StreamReader(NotePath, Encoding.Default)
                    Title = oReader.ReadLine ' Read the title off of the first line
                    If Title IsNot Nothing AndAlso Title.StartsWith("<?xml encoding") Then _
                        Title = oReader.ReadLine
                    oReader.Close()

                    Dim lastIndex As Integer = NotePath.LastIndexOf("\")
                    If lastIndex > -1 Then
                        NoteFileName = NotePath.Substring(lastIndex + 1)
                    Else
                        NoteFileName = NotePath
                    End If
                    If Title IsNot Nothing Then
                        ' The title tags are removed by plain replacement, not parsed. An empty
                        ' file falls back to the file name.
                        Title = Title.Replace("<TITLE>", "")
                        Title = Title.Replace("</TITLE>", "").Trim
                    Else
                        Title = NoteFileName
                    End If

                    Dim NewRow As DataRow = rv.NewRow
                    NewRow.Item("title") = Title
                    NewRow.Item("path") = NotePath
                    NewRow.Item("filename") = NoteFileName
                    NewRow.Item("multipart") = False
                    rv.Rows.Add(NewRow)

                Next

            End If

        End If

        Return rv

    End Function

    Public Shared Function GetEntireNoteText(ByVal iPodDriveLetter As String, _
                                             ByVal NotePath As String, _
                                             ByVal NoteFileName As String, _
                                             ByVal AsContact As Boolean) As String

        ' Supplies the localized "note not found" message.
        Dim rm As New ResourceManager("Galsato.Mark.Springfield.Libraries.PluginLibrary.AppText", Assembly.GetExecutingAssembly)

        Dim settings As New SettingsDB
        Dim SB As New StringBuilder
        Dim NoteText As String
        Dim IncludeAppFolder As Boolean = _
                System.Convert.ToBoolean(settings.GetSetting("Notes Library", "IncludeAppFolder", "False"))

        Try

            If Not AsContact Then

                If IncludeAppFolder Then
                    NotePath = iPodDriveLetter & "Notes\" & Application.ProductName & "\" & NotePath
                Else
                    NotePath = iPodDriveLetter & "Notes\" & NotePath
                End If
                If Not NotePath.EndsWith("\") Then NotePath = NotePath & "\"
                ' A page folder takes precedence over a file of the same name.
                If Directory.Exists(NotePath & NoteFileName) Then
                    ' Need to iterate through directory to get all files
                    Dim CurrentPageNum As Integer = 0
                    Dim SuccessfullyRead As Boolean = True
                    ' Pages are read as "Page 1.txt", "Page 2.txt"… until the first missing
                    ' number, so a gap ends the note there.
                    Do

                        CurrentPageNum = CurrentPageNum + 1
                        Dim CurrentDir As String = NotePath & NoteFileName & "\"
                        Dim CurrentFile As String = "Page " & CurrentPageNum.ToString & ".txt"
                        If File.Exists(CurrentDir & CurrentFile) Then
                            Dim reader As New StreamReader(CurrentDir & CurrentFile, System.Text.Encoding.UTF8)
                            ' The header and title lines are discarded; only the body after them
                            ' is kept. Pages are joined with no separator because the body was
                            ' split mid-text.
                            NoteText = reader.ReadLine
                            If NoteText.StartsWith("<?xml encoding") Then _
                                NoteText = reader.ReadLine
                            NoteText = reader.ReadToEnd
                            reader.Close()
                            ' A page holding a next-page link is cut at its last blank line, which
                            ' is where the link was written. For example, "text\r\n\r\n<a
                            ' href=…>Page 2</a>" keeps only "text".
                            Dim EndCode As Integer = NoteText.LastIndexOf(""">Page ")
                            If EndCode > -1 Then
                                EndCode = NoteText.LastIndexOf(Environment.NewLine & Environment.NewLine)
                                If EndCode > -1 Then
                                    SB.Append(NoteText.Substring(0, EndCode))
                                Else
                                    SB.Append(NoteText)
                                End If
                            Else
                                SB.Append(NoteText)
                            End If
                        Else
                            SuccessfullyRead = False
                        End If

                    Loop While SuccessfullyRead

                ElseIf File.Exists(NotePath & NoteFileName) Then
                    Dim reader As New StreamReader(NotePath & NoteFileName, System.Text.Encoding.UTF8)
                    NoteText = reader.ReadLine
                    If NoteText.StartsWith("<?xml encoding") Then _
                        NoteText = reader.ReadLine
                    NoteText = reader.ReadToEnd
                    reader.Close()
                    ' This branch cuts only when the text contains both "\">Page" and "<br><br>".
                    ' Single-file notes written by TransferNoteToiPod have no link, so they come
                    ' back whole.
                    Dim EndCode As Integer = NoteText.LastIndexOf(""">Page")
                    If EndCode > -1 Then
                        EndCode = NoteText.LastIndexOf("<br><br>")
                        If EndCode > -1 Then
                            SB.Append(NoteText.Substring(0, EndCode))
                        Else
                            SB.Append(NoteText)
                        End If
                    Else
                        SB.Append(NoteText)
                    End If
                Else
                    ' A missing note shows a warning and returns an empty string.
                    MessageBox.Show(String.Format(rm.GetString("ERR_LOCATING_NOTE"), NoteFileName), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            Else

                ' The separator is added only for a non-empty folder, matching how
                ' SaveNoteAsContact builds its path.
                If NotePath.Length Then NotePath &= "\"
                NotePath = iPodDriveLetter & "Contacts\" & Application.ProductName & "\" & NotePath

                If File.Exists(NotePath & NoteFileName) Then

                    Dim reader As New StreamReader(NotePath & NoteFileName, System.Text.Encoding.UTF8)
                    reader.ReadLine()
                    Dim _vcfLine As String = reader.ReadLine()

                    Try

                        ' vCards from other sources yield an empty string.
                        If Not _vcfLine = "PRODID:" & Application.ProductName Then

                            ' This is some other contact without notes.

                        Else

                            Do

                                _vcfLine = reader.ReadLine()
                                ' Substring(4) removes exactly "ORG:". Each line gets a line break
                                ' appended, so the result ends with one.
                                If Not _vcfLine Is Nothing AndAlso _vcfLine.StartsWith("ORG:") Then
                                    SB.Append(_vcfLine.Substring(4))
                                    SB.Append(Environment.NewLine)
                                End If

                            Loop While Not _vcfLine Is Nothing

                        End If

                    Catch ex As Exception
                        LogFile.WriteLog("NoteLibrary.GetEntireNoteText", ex.Message, True, True)
                    Finally
                        reader.Close()
                    End Try

                End If

            End If

        Catch ex As Exception

            LogFile.WriteLog("NoteLibrary.GetEntireNoteText", ex.Message, True, True)

        End Try

        ' Empty when the note was missing, was not written by this application, or failed to read.
        Return SB.ToString

    End Function

End Class
