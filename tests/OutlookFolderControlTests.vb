' Tests that OutlookFolderControl keeps its checked folders, one file per item type, under
' Application.UserAppDataPath. Show builds a control for one item type, hosts it on a shown form
' and calls RefreshFolders. The test checks folders in one control, then opens new controls on the
' same Application to see what they read back.
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class OutlookFolderControlTests

    Private Shared Function Show(App As Outlook.Application, ItemType As Outlook.OlItemType) As OutlookFolderControl
        ' The control gets its Application, MAPI namespace and item type before RefreshFolders
        ' reads them.
        Dim control As New OutlookFolderControl With {.OutlookApp = App, .OutlookNS = App.GetNamespace("MAPI"), .OutlookItemType = ItemType}
        Dim host As New Form
        host.Controls.Add(control)
        ' RefreshFolders is called only after the control has been placed on a form that is shown.
        host.Show()
        control.RefreshFolders()
        Return control
    End Function

    <Fact>
    Public Sub CheckingAFolderSavesItAndANewControlShowsItChecked()
        ' The file for mail folders is deleted first, so no earlier checks carry over.
        File.Delete(Path.Combine(Application.UserAppDataPath, "CheckedFolders_olMailItem.xml"))
        Dim app As New Outlook.Application
        Dim store As Outlook.MAPIFolder = app.GetNamespace("MAPI").Folders.Add("Personal Folders", Outlook.OlItemType.olMailItem)
        Dim inbox As Outlook.MAPIFolder = store.Folders.Add("Inbox", Outlook.OlItemType.olMailItem)
        Dim receipts As Outlook.MAPIFolder = inbox.Folders.Add("Receipts")
        store.Folders.Add("Contacts", Outlook.OlItemType.olContactItem)
        ' A store with no folders at all, used to check which stores get listed.
        app.GetNamespace("MAPI").Folders.Add("Empty Store")

        Dim control As OutlookFolderControl = Show(app, Outlook.OlItemType.olMailItem)
        Dim changes As Integer = 0
        AddHandler control.FolderSelectionChanged, Sub() changes += 1
        ' Only the store with a mail folder appears; the empty store is left out.
        Assert.Equal({"Personal Folders"}, control.trvFolders.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Dim storeNode As TreeNode = control.trvFolders.Nodes(0)
        storeNode.Expand()
        ' The Contacts folder is not shown for mail items.
        Assert.Equal({"Inbox"}, storeNode.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        storeNode.Nodes(0).Checked = True

        ' Checking Inbox also checks Receipts, with one change event for each.
        Assert.Equal(2, changes)
        Assert.Equal({inbox.EntryID, receipts.EntryID}, control.CheckedFolderTable.Rows.Cast(Of DataRow).Select(Function(r) r("entryid")))
        ' Each row carries the folder's EntryID and its store's StoreID.
        Assert.All(control.CheckedFolderTable.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(store.StoreID, r("storeid")))

        ' A new control reads the saved checks back.
        Dim again As OutlookFolderControl = Show(app, Outlook.OlItemType.olMailItem)
        again.trvFolders.Nodes(0).Expand()
        Dim inboxNode As TreeNode = again.trvFolders.Nodes(0).Nodes(0)
        Assert.True(inboxNode.Checked)
        inboxNode.Expand()
        Assert.True(inboxNode.Nodes(0).Checked)

        ' Unchecking removes the folders again, and the contacts list keeps its own file.
        inboxNode.Checked = False
        ' Unchecking Inbox clears both rows.
        Assert.Equal(0, again.CheckedFolderTable.Rows.Count)
        Dim contacts As OutlookFolderControl = Show(app, Outlook.OlItemType.olContactItem)
        contacts.trvFolders.Nodes(0).Expand()
        Assert.Equal({"Contacts"}, contacts.trvFolders.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        ' The contacts control reads its own file, so Contacts is not checked there.
        Assert.False(contacts.trvFolders.Nodes(0).Nodes(0).Checked)

        ' A checked store is shown checked again too.
        again.trvFolders.Nodes(0).Checked = True
        ' Checking the store node itself is saved too, and a new control shows it checked.
        Assert.True(Show(app, Outlook.OlItemType.olMailItem).trvFolders.Nodes(0).Checked)
    End Sub

End Class
