''' <summary>
''' Drives the OPMLBrowser dialog against a local TestWebServer that serves OPML documents. Open
''' sets the document URL and start path and shows the dialog. The tests then read its tree view,
''' check nodes and press OK, or listen to its error and completion events. The Directory text takes
''' the server URL through String.Format, so its Branch link points back at branch.opml on the same
''' server.
''' </summary>
Public Class OPMLBrowserTests

    ''' <summary>
    ''' The tests expect the text before the XML declaration to be passed over and the raw
    ''' ampersands in attributes to come back unchanged.
    ''' </summary>
    Private Const Directory As String = "junk before the document<?xml version=""1.0""?><opml version=""1.0""><body>" &
        "<outline text=""Skipped""><outline text=""Not loaded"" type=""link"" url=""http://example.invalid/no.xml""/></outline>" &
        "<outline text=""Shows"">" &
        "<outline text=""Talk & Chat"" type=""link"" url=""http://example.invalid/talk.xml?a=1&b=2""/>" &
        "<outline text=""Branch"" type=""link"" url=""{0}branch.opml""/>" &
        "</outline><outline text=""After"" type=""link"" url=""http://example.invalid/after.xml""/></body></opml>"
    ''' <summary>
    ''' Served as branch.opml and reached through the Branch link.
    ''' </summary>
    Private Const Branch As String = "<?xml version=""1.0""?><opml version=""1.0""><body>" &
        "<outline text=""Episode"" type=""link"" url=""http://example.invalid/ep.mp3""/></body></opml>"

    Private Shared Function Open(Server As TestWebServer, Document As String, StartPath As String) As OPMLBrowser
        Dim dialog As New OPMLBrowser With {.OPMLUrl = Server.Url & Document, .StartPath = StartPath}
        ' The tests read the tree right after Show, so the load finishes within this call.
        dialog.Show()
        Return dialog
    End Function

    <Fact>
    Public Sub LoadsFromTheStartPathExpandsABranchAndReturnsTheCheckedLinks()
        Using server As New TestWebServer
            server.Add("dir.opml", String.Format(Directory, server.Url))
            server.Add("branch.opml", Branch)
            Dim dialog As OPMLBrowser = Open(server, "dir.opml", "Shows")
            Dim nodes As TreeNodeCollection = dialog.tvwItems.Nodes
            ' With StartPath set to Shows, the children of that outline become the top-level
            ' nodes, and Skipped and After are left out.
            Assert.Equal({"Talk & Chat", "Branch"}, nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            ' Each link node keeps its url in Tag.
            Assert.Equal("http://example.invalid/talk.xml?a=1&b=2", nodes(0).Tag)

            ' Expanding the Branch node loads branch.opml into its children.
            nodes(1).Expand()
            Assert.Equal("Episode", nodes(1).Nodes.Cast(Of TreeNode).Single.Text)
            nodes(1).Checked = True
            ' Checking a node also checks its children.
            Assert.True(nodes(1).Nodes(0).Checked)
            dialog.btnOK.PerformClick()

            Assert.Equal(DialogResult.OK, dialog.DialogResult)
            Dim link As DataRow = dialog.SelectedLinks.Rows.Cast(Of DataRow).Single
            ' Only the checked leaf is returned, as its name, its url and the path of texts from
            ' the top node down. Neither Branch itself nor the unchecked link becomes a row.
            Assert.Equal({"Episode", "http://example.invalid/ep.mp3", "Branch\Episode"}, link.ItemArray)
        End Using
    End Sub

    <Fact>
    Public Sub AForbiddenAnswerRaisesItsEventAndClosesTheDialog()
        Using server As New TestWebServer
            Dim raised As New List(Of String)
            ' No document is added for secret.opml, and the test expects the forbidden event, not
            ' the access event.
            Dim dialog As New OPMLBrowser With {.OPMLUrl = server.Url & "secret.opml"}
            AddHandler dialog.OPMLWebsiteForbiddenError, Sub() raised.Add("forbidden")
            AddHandler dialog.OPMLWebsiteAccessError, Sub() raised.Add("access")
            AddHandler dialog.OPMLDownloadingDirectoryComplete, Sub() raised.Add("complete")
            dialog.Show()
            ' The forbidden event comes before completion, and the access event never fires.
            Assert.Equal({"forbidden", "complete"}, raised)
            ' A disposed dialog and a hidden one both count as closed.
            Assert.True(dialog.IsDisposed OrElse Not dialog.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub LoadsEverythingWithoutAStartPathAndCancelsWhenNothingIsChecked()
        Using server As New TestWebServer
            server.Add("dir.opml", String.Format(Directory, server.Url))
            server.Add("broken.opml", "<?xml version=""1.0""?><opml><body><outline text=""A"">")
            Dim dialog As OPMLBrowser = Open(server, "dir.opml", "")
            ' Without a start path every top-level outline is loaded, Skipped included.
            Assert.Equal({"Skipped", "Shows", "After"}, dialog.tvwItems.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal({"Talk & Chat", "Branch"}, dialog.tvwItems.Nodes(1).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            dialog.btnOK.PerformClick()
            ' Pressing OK with nothing checked gives Cancel.
            Assert.Equal(DialogResult.Cancel, dialog.DialogResult)

            Dim branchError As Boolean = False
            dialog = New OPMLBrowser With {.OPMLUrl = server.Url & "broken.opml"}
            ' The unclosed outline makes the document unreadable, which raises the branch error.
            AddHandler dialog.OPMLBranchAccessError, Sub() branchError = True
            dialog.Show()
            Assert.True(branchError)
        End Using
    End Sub

End Class
