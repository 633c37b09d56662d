''' <summary>
''' Does a host program's part for the library: notes on a device folder, the OPML dialog and the
''' Outlook folder picker (on folders made through the Outlook stand-in).
''' Usage: LibraryExample &lt;iPod folder&gt; &lt;OPML url&gt;
''' </summary>
Module LibraryExample

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for its dialogs, so Main runs in one.
    ''' </summary>
    <STAThread>
    Sub Main(ByVal args As String())
        If args.Length < 2 Then
            Console.WriteLine("Usage: LibraryExample <iPod folder> <OPML url>")
            Return
        End If

        ' Trimming either kind of slash and then adding the platform's separator leaves exactly
        ' one at the end. Where the separator is "/", both "/media/ipod/" and "/media/ipod" give
        ' "/media/ipod/".
        Dim drive As String = args(0).TrimEnd("/"c, "\"c) & IO.Path.DirectorySeparatorChar
        Console.WriteLine("Note written: " & Note.TransferNoteToiPod(drive, "Example", "Written by the library example.<br>Second line.", "Examples"))
        For Each row As DataRow In Note.GetNoteList(drive, "Examples", False).Rows
            Console.WriteLine("Note """ & row("title").ToString & """ reads: " & Note.GetEntireNoteText(drive, "Examples", row("filename").ToString, False))
        Next

        ' Using disposes the dialog after it closes, because ShowDialog does not dispose it.
        Using browser As New OPMLBrowser With {.OPMLUrl = args(1)}
            If browser.ShowDialog() = DialogResult.OK Then
                For Each link As DataRow In browser.SelectedLinks.Rows
                    Console.WriteLine("Link chosen: " & link("path").ToString & " = " & link("url").ToString)
                Next
            End If
        End Using

        Dim app As New Outlook.Application
        ' In the stub, a top-level store's StoreID is its own EntryID, and each child folder
        ' copies its parent's StoreID. A child added without a type takes its parent's type, so
        ' Inbox, Receipts and Sent Items are mail folders and only Contacts is a contact folder.
        Dim store As Outlook.MAPIFolder = app.GetNamespace("MAPI").Folders.Add("Personal Folders", Outlook.OlItemType.olMailItem)
        store.Folders.Add("Inbox").Folders.Add("Receipts")
        store.Folders.Add("Sent Items")
        store.Folders.Add("Contacts", Outlook.OlItemType.olContactItem)
        Dim picker As New OutlookFolderControl With {.Dock = DockStyle.Fill, .OutlookApp = app, .OutlookNS = app.GetNamespace("MAPI"), .OutlookItemType = Outlook.OlItemType.olMailItem}
        Using host As New Form With {.Text = "Mail folders"}
            host.Controls.Add(picker)
            picker.RefreshFolders()
            host.ShowDialog()
        End Using
        ' Select() with no filter returns every row of the table.
        For Each row As DataRow In picker.CheckedFolderTable.Select()
            Console.WriteLine("Folder checked: store " & row("storeid").ToString & ", entry " & row("entryid").ToString)
        Next
    End Sub

End Module
