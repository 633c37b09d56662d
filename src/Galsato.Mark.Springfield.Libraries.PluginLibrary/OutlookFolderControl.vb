' Shows the user's Outlook folders as a checkable tree and keeps the checked set in an XML file
' per item type, one row per folder with its store ID and entry ID. RefreshFolders must run after
' OutlookNS and OutlookItemType are set: it loads the data set, which also fixes the file path
' Save later uses, and then builds the top-level store nodes. Subfolders are built lazily in
' BeforeExpand, and each user check in AfterCheck updates the rows, saves the file and raises
' FolderSelectionChanged. The shared expanding flag stops checks set during tree building from
' being treated as user edits.
Imports System.Xml
Imports System.Windows.Forms


Public Class OutlookFolderControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Raised after each user check or uncheck has been written to the XML file, so handlers can
    ''' read CheckedFolderTable.
    ''' </summary>
    Public Event FolderSelectionChanged()

    Private settingsLib As New SettingsDB
    Private checkedFolderDataSet As DataSet
    Private dbFile As String
    ''' <summary>
    ''' True only while BeforeExpand fills a node's children, so AfterCheck ignores the Checked
    ''' values set from saved rows.
    ''' </summary>
    Private expanding As Boolean = False

    Private _OutlookApp As Outlook.Application

    <System.ComponentModel.Browsable(False)> _
    <CLSCompliant(False)> _
    Property OutlookApp() As Outlook.Application
        Get
            Return _OutlookApp
        End Get
        Set(ByVal Value As Outlook.Application)
            _OutlookApp = Value
        End Set
    End Property

    Private _OutlookNS As Outlook.NameSpace

    <System.ComponentModel.Browsable(False)> _
    <CLSCompliant(False)> _
    Property OutlookNS() As Outlook.NameSpace
        Get
            Return _OutlookNS
        End Get
        Set(ByVal Value As Outlook.NameSpace)
            _OutlookNS = Value
        End Set
    End Property

    Private _OutlookItemType As Outlook.OlItemType

    <System.ComponentModel.Browsable(False)> _
    <CLSCompliant(False)> _
    Property OutlookItemType() As Outlook.OlItemType
        Get
            Return _OutlookItemType
        End Get
        Set(ByVal Value As Outlook.OlItemType)
            _OutlookItemType = Value
        End Set
    End Property

    ''' <summary>
    ''' Valid only after RefreshFolders has loaded the data set; before that the backing field is
    ''' Nothing.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    ReadOnly Property CheckedFolderTable() As DataTable
        Get
            Return checkedFolderDataSet.Tables(0)
        End Get
    End Property

    Private Sub OutlookFolderControl_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        Save()
    End Sub

    ''' <summary>
    ''' Writes to the path last set by GetCheckedFolderDataSet. The schema goes with the data, so
    ''' the table name and column types survive a reload; errors are logged, not raised.
    ''' </summary>
    Private Sub Save()
        Try
            checkedFolderDataSet.WriteXml(dbFile, XmlWriteMode.WriteSchema)
        Catch ex As Exception
            WriteLog("PluginLibrary.OutlookFolderControl.Save", ex.Message, True, True)
        End Try
    End Sub

    <CLSCompliant(False)> _
     Public Function GetCheckedFolderDataSet(ByVal OutlookItemType As Outlook.OlItemType) As DataSet
        WriteDebugLog("getcheckfolderdataset START")
        ' One file per item type, so a contacts tree and a calendar tree keep separate selections,
        ' e.g. "CheckedFolders_olContactItem.xml".
        Dim dbFileName As String = "CheckedFolders_" & OutlookItemType.ToString & ".xml"
        Dim dataPath As String = Application.UserAppDataPath
        WriteDebugLog("dbfilename=" & dbFileName)
        WriteDebugLog("datapath=" & dataPath)
        ' Stored in the field as well as used here, because Save writes to this same path later.
        dbFile = dataPath & "\" & dbFileName
        WriteDebugLog("dbfile=" & dbFile)
        Dim ds As New DataSet("checkedfolderds")
        Dim dt As DataTable
        If System.IO.File.Exists(dbFile) Then
            WriteDebugLog("about to read dbfile")
            ds.ReadXml(dbFile)
            WriteDebugLog("about to ugpradedata")
            ' A file written by another product version gets its table renamed, so the rest of the
            ' control always sees the current version's name.
            UpgradeData(ds)
            WriteDebugLog("done upgrading data")
        Else
            WriteDebugLog("dbfile doesn't exist - create new table")
            dt = New DataTable("v" & Me.ProductVersion.Replace(".", "_"))
            dt.Columns.Add("storeid", System.Type.GetType("System.String"))
            dt.Columns.Add("entryid", System.Type.GetType("System.String"))
            ds.Tables.Add(dt)
            WriteDebugLog("table created")
        End If
        WriteDebugLog("about to return from getcheckedfolderdataset")
        Return ds
    End Function

    ''' <summary>
    ''' Only the first table's name is changed; rows and columns are kept as read.
    ''' </summary>
    Private Sub UpgradeData(ByVal ds As DataSet)
        Dim curTableName As String = "v" & Me.ProductVersion.Replace(".", "_")
        If ds.Tables(0).TableName <> curTableName Then
            ds.Tables(0).TableName = curTableName
        End If
    End Sub

    Public Sub RefreshFolders()
        Try
            If OutlookNS IsNot Nothing Then
                ' The data set must be loaded before GetParentFolders, because building the nodes
                ' reads saved rows to set their checks.
                checkedFolderDataSet = GetCheckedFolderDataSet(OutlookItemType)
                GetParentFolders()
            End If
        Catch ex As Exception
            WriteLog("OutlookFolderControl.RefreshFolders", ex.Message, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' The saved rows for a folder's StoreID and EntryID pair.
    ''' </summary>
    Private Function SavedRows(ByVal Folder As Outlook.MAPIFolder) As DataRow()
        ' A folder is matched only when both IDs agree, since an entry ID alone is looked up
        ' within its store.
        Return checkedFolderDataSet.Tables(0).Select("storeid = '" & Folder.StoreID & "' AND entryid = '" & Folder.EntryID & "'")
    End Function

    Public Sub GetParentFolders()
        Dim storeFolders As Outlook.Folders
        With OutlookNS
            storeFolders = .Folders
        End With
        ' Rebuilding from scratch lets RefreshFolders be called again, e.g. after OutlookItemType
        ' changes.
        trvFolders.Nodes.Clear()
        Dim folder As Outlook.MAPIFolder
        For Each folder In storeFolders
            Try
                ' Only stores that have subfolders are listed; an empty store has nothing to
                ' select below it.
                If folder.Folders.Count > 0 Then
                    Dim newnode As New TreeNode(folder.Name())
                    newnode.ImageIndex = 0
                    newnode.SelectedImageIndex = 0
                    newnode.Tag = folder
                    ' The placeholder child makes the node show an expand sign; BeforeExpand
                    ' clears it and adds the real subfolders.
                    newnode.Nodes.Add("dummy node")
                    ' Checked before the node joins the tree, so AfterCheck does not run for it.
                    newnode.Checked = SavedRows(folder).GetLength(0) > 0
                    trvFolders.Nodes.Add(newnode)
                End If
            Catch
            End Try
        Next
    End Sub

    Private Sub trvFolders_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvFolders.AfterCheck
        WriteDebugLog("start of trvFolders_AfterCheck")
        If Not expanding Then
            Try
                WriteDebugLog("about to expand node")
                ' Expanding first makes sure the children exist, so the loop below can pass the
                ' new check state down to them.
                e.Node.Expand()
                WriteDebugLog("node expanded")
                Dim f As Outlook.MAPIFolder = e.Node.Tag
                WriteDebugLog("dimmed f")
                Dim thisfolderid As String = f.StoreID & "|" & f.EntryID
                WriteDebugLog("thisfolderid = " & thisfolderid)
                Dim dra() As DataRow = SavedRows(f)
                WriteDebugLog("just dimmed dra")
                Dim found As Boolean = dra.GetLength(0) > 0
                WriteDebugLog("found=" & found.ToString)
                ' An unchecked folder loses its saved row and a checked one gains a row; if the
                ' row already matches the node, nothing changes.
                If found And Not e.Node.Checked Then
                    WriteDebugLog("about to delete dra(0)")
                    dra(0).Delete()
                End If
                If Not found And e.Node.Checked Then
                    WriteDebugLog("about to add new object to dataset")
                    'add to dataset
                    Me.checkedFolderDataSet.Tables(0).Rows.Add(New Object() {f.StoreID, f.EntryID})
                End If
                WriteDebugLog("about to go to For loop")
                Dim n As TreeNode
                For Each n In e.Node.Nodes
                    WriteDebugLog("about to set node to checked")
                    ' Setting a child's Checked runs this handler again for that child, so the
                    ' state cascades down the subtree, each level expanding, saving and raising
                    ' the event.
                    n.Checked = e.Node.Checked
                Next
                WriteDebugLog("after for loop")
                Save()
                WriteDebugLog("after save")
                RaiseEvent FolderSelectionChanged()
                WriteDebugLog("after raiseevent")
            Catch ex As Exception
                WriteLog("OutlookContact", ex.Message, True, True)
            End Try
            WriteDebugLog("after try")
        End If
        WriteDebugLog("end of aftercheck sub")
    End Sub

    Private Sub trvFolders_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvFolders.BeforeExpand
        WriteDebugLog("start of beforexpand")
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim skip As Boolean
            ' Tag holds the folder object set when the node was created, so no lookup by name is
            ' needed.
            Dim f As Outlook.MAPIFolder = e.Node.Tag
            WriteDebugLog("just dimmed f")
            expanding = True
            ' Removes the placeholder, or children from an earlier expand, so every expand
            ' rebuilds the list from Outlook.
            e.Node.Nodes.Clear()
            WriteDebugLog("cleared nodes")
            Dim f2 As Outlook.MAPIFolder
            For Each f2 In f.Folders
                WriteDebugLog("top of for loop")
                skip = False
                ' Subfolders whose default item type differs are left out, along with anything
                ' beneath them.
                If f2.DefaultItemType = OutlookItemType Then
                    WriteDebugLog("is outlookitemtype")
                    Dim newnode As New TreeNode(f2.Name())
                    ' The image index follows the folder's item type, 1 to 5; 0 is the plain
                    ' container image also used for store nodes.
                    Select Case f2.DefaultItemType
                        Case Outlook.OlItemType.olMailItem
                            newnode.ImageIndex = 1
                            newnode.SelectedImageIndex = 1
                        Case Outlook.OlItemType.olAppointmentItem
                            newnode.ImageIndex = 2
                            newnode.SelectedImageIndex = 2
                        Case Outlook.OlItemType.olContactItem
                            newnode.ImageIndex = 3
                            newnode.SelectedImageIndex = 3
                        Case Outlook.OlItemType.olTaskItem
                            newnode.ImageIndex = 4
                            newnode.SelectedImageIndex = 4
                        Case Outlook.OlItemType.olNoteItem
                            newnode.ImageIndex = 5
                            newnode.SelectedImageIndex = 5
                        Case Else
                            ' Reached only when OutlookItemType is none of the listed types. Such
                            ' a folder is shown as a container if it has subfolders and skipped
                            ' otherwise.
                            If f2.Folders.Count > 0 Then
                                newnode.ImageIndex = 0
                                newnode.SelectedImageIndex = 0
                            Else
                                skip = True
                            End If
                    End Select
                    If Not skip Then
                        WriteDebugLog("not skip")
                        newnode.Tag = f2
                        If f2.Folders.Count > 0 Then
                            WriteDebugLog("about to add dummy node")
                            newnode.Nodes.Add("dummy node")
                        End If
                        WriteDebugLog("about to add node")
                        ' The node joins the tree before its check is set, so AfterCheck fires;
                        ' the expanding flag keeps that from saving or cascading.
                        e.Node.Nodes.Add(newnode)
                        WriteDebugLog("ab out to select recs")
                        Dim dra() As DataRow = SavedRows(f2)
                        Dim checkednode As Boolean = dra.GetLength(0) > 0
                        WriteDebugLog("checkednode = " & checkednode.ToString)
                        If newnode.Checked <> checkednode Then
                            newnode.Checked = checkednode
                        End If
                        WriteDebugLog("after endif")
                    End If
                End If
            Next
        Catch ex As Exception
            WriteLog("OutlookFolderControl.BeforeExpand", ex.Message, True, True)
        Finally
            ' Reset in Finally, so an Outlook error part way through does not leave AfterCheck
            ' ignoring later user checks or the wait cursor showing.
            expanding = False
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
        WriteDebugLog("about to return from beforeexpand")
    End Sub

End Class
