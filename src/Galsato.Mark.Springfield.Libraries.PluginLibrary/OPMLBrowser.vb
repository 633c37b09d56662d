' Shows an OPML directory as a checkable tree and returns the checked feed links as rows of a
' table. On load, the form downloads the document at OPMLUrl and patches common markup faults in
' the raw text. It can then walk down to the outline named by StartPath, and it turns nested
' outline elements into tree nodes. Outlines whose url ends in ".opml" get a placeholder child, so
' expanding them later downloads that sub-directory into the same node. Checking a node checks its
' whole subtree, and OK copies every checked non-directory node into SelectedLinks. Events report
' when each download starts and finishes and which kind of failure occurred.
Imports System.Xml
Imports System.IO

Public Class OPMLBrowser
    ''' <summary>
    ''' Raised at the start of every LoadOPML call, including the lazy loads made when a
    ''' sub-directory node is expanded.
    ''' </summary>
    Public Event OPMLDownloadingDirectory(ByVal OPMLName As String)
    Public Event OPMLDownloadingDirectoryComplete()
    ''' <summary>
    ''' Raised when the download result starts with "ERROR" and contains "Forbidden"; any other
    ''' "ERROR" result raises OPMLWebsiteAccessError instead.
    ''' </summary>
    Public Event OPMLWebsiteForbiddenError()
    Public Event OPMLWebsiteAccessError()
    ''' <summary>
    ''' Raised when an exception escapes LoadOPML itself; errors met while handling single outlines
    ''' are shown in message boxes instead.
    ''' </summary>
    Public Event OPMLBranchAccessError()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AfterInitialize()

    End Sub

#Region " Variable Declarations"
    Private iLib As New Internet
    ''' <summary>
    ''' True while LoadOPML builds nodes, so BeforeExpand does nothing during that time; it is reset
    ''' in LoadOPML's Finally block.
    ''' </summary>
    Private loading As Boolean = False
    Private _OPMLUrl As String
    Private _Title As String = "OPML Directory"
    ''' <summary>
    ''' An empty value means that nodes are built from the top of the document.
    ''' </summary>
    Private _StartPath As String = ""
    ''' <summary>
    ''' Filled only by btnOK_Click; its rows need the description, url and path columns that
    ''' AfterInitialize creates.
    ''' </summary>
    Private _SelectedLinks As DataTable
    Private _ProgressCancelled As Boolean = False
#End Region

#Region "AfterInitialize"
    Private Sub AfterInitialize()
        ' Builds the result table schema once per form, so a table assigned through SelectedLinks
        ' must have the same three column names.
        _SelectedLinks = New DataTable("link")
        _SelectedLinks.Columns.Add("description", Type.GetType("System.String"))
        _SelectedLinks.Columns.Add("url", Type.GetType("System.String"))
        _SelectedLinks.Columns.Add("path", Type.GetType("System.String"))
    End Sub
#End Region

#Region "Properties"
    Public Property OPMLUrl() As String
        Get
            Return _OPMLUrl
        End Get
        Set(ByVal Value As String)
            _OPMLUrl = Value
        End Set
    End Property


    Public Property Title() As String
        Get
            Return Me._Title
        End Get
        Set(ByVal Value As String)
            Me._Title = Value
        End Set
    End Property

    ''' <summary>
    ''' A backslash-separated list of outline text values, such as "News\Tech", which names the
    ''' branch to show instead of the whole document.
    ''' </summary>
    Public Property StartPath() As String
        Get
            Return Me._StartPath
        End Get
        Set(ByVal Value As String)
            Me._StartPath = Value
        End Set
    End Property

    Public Property SelectedLinks() As DataTable
        Get
            Return Me._SelectedLinks
        End Get
        Set(ByVal Value As DataTable)
            Me._SelectedLinks = Value
        End Set
    End Property

    Public Property ProgressCancelled() As Boolean
        Get
            Return Me._ProgressCancelled
        End Get
        Set(ByVal Value As Boolean)
            Me._ProgressCancelled = Value
        End Set
    End Property
#End Region

#Region "Form Event Handlers"
    ''' <summary>
    ''' Nothing is loaded when OPMLUrl is empty, and the form then stays open with an empty tree. If
    ''' loading yields no top-level node, the form closes itself at once.
    ''' </summary>
    Private Sub OPMLBrowser_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If OPMLUrl IsNot Nothing AndAlso OPMLUrl.Length > 0 Then
            Internet.SetupProxy() 'incase the default one requires a login
            LoadOPML(Nothing, OPMLUrl, Title, StartPath)
            If tvwItems.GetNodeCount(False) = 0 Then
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' When NodeToLoad is Nothing, the outlines are built under a temporary root whose children are
    ''' moved to tvwItems at the end. Otherwise they are added directly under NodeToLoad. The
    ''' Finally block raises the completion event on every path.
    ''' </summary>
    Private Sub LoadOPML(ByVal NodeToLoad As TreeNode, ByVal OPMLUrl As String, ByVal OPMLName As String, ByVal StartPath As String)
        Try
            RaiseEvent OPMLDownloadingDirectory(OPMLName)
            Dim XMLDoc As String
            XMLDoc = iLib.WebDownloadToStringAsync(OPMLUrl)

            ' The download helper's result is treated as a failure message when it starts with
            ' "ERROR"; anything else is parsed as OPML text.
            If XMLDoc.StartsWith("ERROR") = False Then
                ' Drops any text before the first "<?", so the parser starts at the declaration;
                ' if there is no "<?" at all, the text is kept unchanged.
                If XMLDoc.StartsWith("<?") = False Then 'remove any extraneous characters before the start of the beginning of the file
                    Dim indexOf As Integer
                    indexOf = XMLDoc.IndexOf("<?")
                    If indexOf > -1 Then
                        XMLDoc = XMLDoc.Substring(indexOf)
                    End If
                End If

                ' Rewrites the colon spelling of the stylesheet instruction to the hyphen form
                ' that XML readers accept.
                XMLDoc = XMLDoc.Replace("<?xml:stylesheet", "<?xml-stylesheet")

                'fix link attribute
                Dim foundPosition As Integer = 0
                Dim endOfAttributePosition As Integer
                Dim ampersandPosition As Integer
                Dim semicolonPosition As Integer
                Const OPENQUOTEHTTP As String = "=""http://"


                Do
                    foundPosition = XMLDoc.IndexOf(OPENQUOTEHTTP, foundPosition + 1)
                    If foundPosition > -1 Then
                        ' Starting at foundPosition + 5 skips the opening quote, so the next quote
                        ' found is the one that closes the value.
                        endOfAttributePosition = XMLDoc.IndexOf("""", foundPosition + 5)
                        If endOfAttributePosition > -1 Then
                            ' Only the first '&' after the match is examined. It counts as an
                            ' existing entity when a ';' follows it before the closing quote,
                            ' and otherwise becomes "&amp;". The text grows by four characters
                            ' after the match, so searching on from foundPosition + 1 still
                            ' works.
                            ampersandPosition = XMLDoc.IndexOf("&", foundPosition)
                            If ampersandPosition > -1 Then
                                If ampersandPosition < endOfAttributePosition Then
                                    semicolonPosition = XMLDoc.IndexOf(";", ampersandPosition)
                                    If semicolonPosition = -1 Or semicolonPosition > endOfAttributePosition Then
                                        XMLDoc = XMLDoc.Substring(0, ampersandPosition) & "&amp;" & XMLDoc.Substring(ampersandPosition + 1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop Until foundPosition = -1

                'fix text attribute
                foundPosition = 0
                Const OPENQUOTETEXT As String = " text="""
                ' Repeats the ampersand repair for text attribute values, which hold the titles
                ' shown in the tree.
                Do
                    foundPosition = XMLDoc.IndexOf(OPENQUOTETEXT, foundPosition + 1)
                    If foundPosition > -1 Then
                        ' foundPosition points at the leading space of ' text="', so the search
                        ' for the closing quote starts after the opening quote.
                        endOfAttributePosition = XMLDoc.IndexOf("""", foundPosition + 8)
                        If endOfAttributePosition > -1 Then
                            ampersandPosition = XMLDoc.IndexOf("&", foundPosition)
                            If ampersandPosition > -1 Then
                                If ampersandPosition < endOfAttributePosition Then
                                    semicolonPosition = XMLDoc.IndexOf(";", ampersandPosition)
                                    If semicolonPosition = -1 Or semicolonPosition > endOfAttributePosition Then
                                        XMLDoc = XMLDoc.Substring(0, ampersandPosition) & "&amp;" & XMLDoc.Substring(ampersandPosition + 1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop Until foundPosition = -1


                'fix another text attribute
                foundPosition = 0
                Do
                    ' Same scan as above, but it turns the first apostrophe inside each text
                    ' value into "&apos;".
                    foundPosition = XMLDoc.IndexOf(OPENQUOTETEXT, foundPosition + 1)
                    If foundPosition > -1 Then
                        endOfAttributePosition = XMLDoc.IndexOf("""", foundPosition + 8)
                        If endOfAttributePosition > -1 Then
                            Dim singlequote As Integer = XMLDoc.IndexOf("'", foundPosition)
                            If singlequote > -1 Then
                                If singlequote < endOfAttributePosition Then
                                    XMLDoc = XMLDoc.Substring(0, singlequote) & "&apos;" & XMLDoc.Substring(singlequote + 1)
                                End If
                            End If
                        End If
                    End If
                Loop Until foundPosition = -1

                XMLDoc = XMLDoc.Replace("http://http://", "http://")


                If XMLDoc IsNot Nothing AndAlso XMLDoc.Length > 0 Then
                    Dim reader As TextReader = New StringReader(XMLDoc)
                    Dim xr As New XmlTextReader(reader)
                    ' With no resolver, the reader does not fetch external resources such as a DTD
                    ' while it parses.
                    xr.XmlResolver = Nothing
                    ' Trace for "News\Tech": the reader stops on the outline whose text is "News",
                    ' skipping the whole subtree of each sibling with other text, and then does
                    ' the same for "Tech" among the children of "News". If a name is never found,
                    ' the reader reaches the end and the tree stays empty.
                    If StartPath.Length > 0 Then
                        Dim roots As String() = StartPath.Split("\"c)
                        Dim skipped As Boolean = False
                        For Each root As String In roots
                            ' Skip leaves the reader on the next node already, which must be
                            ' checked before reading on.
                            While skipped OrElse xr.Read
                                skipped = False
                                If xr.NodeType = XmlNodeType.Element Then
                                    If xr.Name = "outline" Then
                                        If xr.GetAttribute("text") = root Then
                                            Exit While
                                        Else
                                            xr.Skip()
                                            skipped = True
                                        End If
                                    End If
                                End If
                            End While
                        Next
                    End If
                    ' folder is the node that new outlines are added under; it moves down into
                    ' each open outline and back up at each outline end.
                    Dim folder As TreeNode
                    If NodeToLoad Is Nothing Then
                        folder = New TreeNode 'root node
                    Else
                        folder = NodeToLoad
                    End If
                    loading = True
                    While xr.Read
                        Try
                            If xr.NodeType = XmlNodeType.Element Then
                                If xr.Name = "outline" Then 'add a new folder to the TreeView
                                    Try

                                        Dim Title As String = xr.GetAttribute("text")
                                        Dim Type As String = xr.GetAttribute("type")
                                        Dim outlineNode As New TreeNode
                                        outlineNode.Text = Title
                                        Dim IsDirectory As Boolean = True
                                        outlineNode.Tag = ""
                                        ' Outlines with no type, or with type "link", look for
                                        ' their address in url, xmlUrl, Url and URL, in that
                                        ' order. Outlines of other types stay directories with an
                                        ' empty Tag, which BeforeExpand never downloads.
                                        If Type Is Nothing OrElse Type = "link" Then
                                            Try
                                                Dim Url As String = xr.GetAttribute("url")
                                                If Url Is Nothing Then
                                                    Url = xr.GetAttribute("xmlUrl")
                                                End If
                                                If Url Is Nothing Then
                                                    Url = xr.GetAttribute("Url")
                                                End If
                                                If Url Is Nothing Then
                                                    Url = xr.GetAttribute("URL")
                                                End If
                                                outlineNode.Tag = Url
                                                ' When none of the attributes exists, Url is Nothing
                                                ' and ToUpper throws. The empty Catch then leaves
                                                ' IsDirectory True and Tag Nothing, so the node
                                                ' shows as a folder that never loads.
                                                IsDirectory = Url.ToUpper.EndsWith(".OPML")
                                                If IsDirectory Then
                                                    ' The placeholder makes the node expandable;
                                                    ' BeforeExpand recognises it by this exact text and
                                                    ' replaces it with the downloaded outlines.
                                                    outlineNode.Nodes.Add("DummyNode")
                                                End If
                                            Catch
                                            End Try
                                        End If
                                        If IsDirectory Then
                                            ' Index pair 0/1 marks directories and pair 2/3 marks
                                            ' links, for the normal and the selected state.
                                            outlineNode.ImageIndex = 0
                                            outlineNode.SelectedImageIndex = 1
                                        Else
                                            outlineNode.ImageIndex = 2
                                            outlineNode.SelectedImageIndex = 3
                                        End If
                                        Try
                                            folder.Nodes.Add(outlineNode)
                                            ' Only a non-empty outline becomes the new parent: a
                                            ' self-closing outline produces no end element, so
                                            ' moving folder into it would leave folder one level
                                            ' too deep.
                                            If xr.IsEmptyElement = False Then
                                                folder = outlineNode
                                            End If
                                        Catch ex As Exception
                                            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End Try
                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End Try
                                End If 'add folder
                            End If 'Element 
                            If xr.NodeType = XmlNodeType.EndElement Then
                                If xr.Name = "outline" Then 'up 1 directory
                                    Try
                                        ' An outline end while folder has no parent means the
                                        ' branch chosen by StartPath has closed, so reading stops
                                        ' there instead of picking up its siblings.
                                        If folder.Parent Is Nothing = False Then
                                            folder = folder.Parent
                                        Else
                                            Exit While
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End Try
                                End If
                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End Try
                    End While
                    ' Only the top-level load uses the temporary root, so its children are added
                    ' to the tree view's top level here.
                    If NodeToLoad Is Nothing Then
                        For Each TreeNodeInCollection As TreeNode In folder.Nodes
                            tvwItems.Nodes.Add(TreeNodeInCollection)
                        Next
                    End If
                End If 'XMLDoc length>0 
            ElseIf XMLDoc.IndexOf("Forbidden") > -1 Then
                RaiseEvent OPMLWebsiteForbiddenError()
            Else
                RaiseEvent OPMLWebsiteAccessError()
            End If

        Catch ex As Exception
            RaiseEvent OPMLBranchAccessError()
        Finally
            RaiseEvent OPMLDownloadingDirectoryComplete()
            loading = False
        End Try
    End Sub

    Private Sub tvwItems_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles tvwItems.BeforeExpand
        If loading = False AndAlso e.Node.Tag Is Nothing = False Then
            ' An empty Tag also counts as a directory, but the length check below then stops any
            ' download for it.
            Dim IsDirectory As Boolean = e.Node.Tag.ToString = "" OrElse e.Node.Tag.ToString.ToUpper.EndsWith(".OPML")
            Dim DirectoryUrl As String = e.Node.Tag.ToString
            ' Loads only while the single placeholder child is present, and removes it before
            ' loading, so each directory is downloaded at most once. Later expansions find real
            ' children and do nothing.
            If IsDirectory AndAlso DirectoryUrl.Length > 0 AndAlso e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Text = "DummyNode" Then
                e.Node.Nodes(0).Remove()
                LoadOPML(e.Node, DirectoryUrl, e.Node.Text, "")
            End If
        End If
    End Sub

    Private Sub tvwItems_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvwItems.AfterCheck
        ' Expanding everything first makes BeforeExpand download any unloaded sub-directories, so
        ' their new children exist when the check state is copied down. Each child's Checked
        ' change raises this handler again for that child.
        e.Node.ExpandAll()
        CheckAllChildren(e.Node, e.Node.Checked)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        'build up the SelectedLinks collection of checked items
        SelectedLinks.Rows.Clear()
        ' Passing Nothing starts the walk at the tree's top-level nodes.
        AddChildNodes(Nothing)
        ' Clicking OK with nothing selected returns Cancel, so callers can treat OK as meaning at
        ' least one row exists.
        If SelectedLinks.Rows.Count > 0 Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first and adds one row per checked node whose Tag is a non-empty
    ''' address not ending in ".opml". The children of every node are visited even when that node is
    ''' unchecked, so a checked link under an unchecked folder is still collected. path holds the
    ''' node's FullPath.
    ''' </summary>
    Private Sub AddChildNodes(ByVal ParentNode As TreeNode)
        Dim nodeCollection As TreeNodeCollection
        If ParentNode Is Nothing Then
            nodeCollection = tvwItems.Nodes
        Else
            nodeCollection = ParentNode.Nodes
        End If
        For Each ChildNode As TreeNode In nodeCollection
            If ChildNode.Checked Then
                If ChildNode.Tag IsNot Nothing AndAlso ChildNode.Tag.ToString.Length > 0 AndAlso ChildNode.Tag.ToString.ToUpper.EndsWith(".OPML") = False Then
                    Dim newRow As DataRow = SelectedLinks.NewRow
                    newRow.Item("description") = ChildNode.Text
                    newRow.Item("url") = ChildNode.Tag.ToString
                    newRow.Item("path") = ChildNode.FullPath
                    SelectedLinks.Rows.Add(newRow)
                End If
            End If
            AddChildNodes(ChildNode)
        Next
    End Sub

    ''' <summary>
    ''' Sets every descendant to the given state, recursing to any depth; ParentNode must not be
    ''' Nothing.
    ''' </summary>
    Private Sub CheckAllChildren(ByVal ParentNode As TreeNode, ByVal Checked As Boolean)
        For Each ChildNode As TreeNode In ParentNode.Nodes
            ChildNode.Checked = Checked
            CheckAllChildren(ChildNode, Checked)
        Next
    End Sub
#End Region


End Class
