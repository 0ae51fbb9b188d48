' Builds and maintains a tree of folders, scripts and one-liners in TreeView1, and writes the tree
' to XML or checks an XML file against a schema. Every node carries a TreeEntry in its Tag and
' uses its GUID string as its Name key, while ImageIndex 0, 1 and 2 mark folders, one-liners and
' scripts. The Add methods pick the target collection the same way, insert the node, fill its
' TreeEntry and call Save, so each change is persisted at once. Serialization first rebuilds the
' _autoselect map of folders that hold checked nodes, then writes the nodes.
Imports System.IO
Imports TracerX
Imports Microsoft.Win32
Imports System.Xml
Imports System.Xml.Schema
Imports PSP.NativeAPI
Imports DevComponents

Partial Friend Class TreeViewSelector
    Inherits System.Windows.Forms.UserControl

#Region " Declarations "

    Private _readOnly As Boolean = False

    Private _curPath As String = ""

    Private _meAllowDrop As Boolean = True

    Private _defPath As String = ""

    Dim WithEvents f2 As treeTooltip
    Dim _SchemaPath As String
    Dim _XsdPath As String
    ''' <summary>
    ''' Created once and reused for every validation; the handler stores each reported event in
    ''' xmlValidationError, which IsValidXMLSchema reads afterwards.
    ''' </summary>
    Dim xmlValidationEventHandler As System.Xml.Schema.ValidationEventHandler = New ValidationEventHandler(AddressOf ValidationEventHandler)
    Dim _curY As Integer = -1
    Private _curmode As String = ""
    ''' <summary>
    ''' Public buffer pre-sized to MAPSIZE characters so appends up to that length need no
    ''' reallocation.
    ''' </summary>
    Public NewNodeMap As Text.StringBuilder = New Text.StringBuilder(MAPSIZE)
#End Region

#Region " Subs and Functions"

    ''' <summary>
    ''' BeginUpdate and EndUpdate send the same window message with 0 and -1, so each BeginUpdate
    ''' must be matched by an EndUpdate; failures are only logged.
    ''' </summary>
    Private Sub BeginUpdate()
        Try
            Native.SendMessage(Me.Handle, &HB, 0, 0)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub 'BeginUpdate

    Private Sub EndUpdate()
        Try
            Native.SendMessage(Me.Handle, &HB, -1, 0)
            ' Passing True also invalidates child controls, so the tree repaints once the message
            ' is sent.
            Me.Invalidate(True)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub 'EndUpdate

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim appFolder As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.TreeDefinition)
        ' The default tree definition file sits in the application's tree-definition folder,
        ' resolved once at construction.
        _defPath = Path.Combine(appFolder, XML_DEFAULT_FILE)
    End Sub

    Private Sub TreeViewSelector_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        TreeView1.AllowDrop = True
        ' An empty tree gets a single "Root" folder node (image 0) keyed "root", so later adds
        ' always have a place to go.
        If TreeView1.Nodes.Count = 0 Then
            Dim rootNode As TreeEntry = New TreeEntry
            rootNode.Modified = Now
            rootNode.Created = Now
            rootNode.Name = "Root"
            rootNode.Type = TreeEntry.EntryType.Folder
            TreeView1.Nodes.Add("root", "Root", 0, 0).Tag = rootNode
        End If
        _menuLock = False
        TreeView1.AllowDrop = True
        ' Label editing stays off until an add or rename turns it on for one node.
        TreeView1.LabelEdit = False
    End Sub
 
    Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean

        ' Handled keys return True so the base class does not process them; unhandled keys fall
        ' through to MyBase.
        Select Case keyData
            Case Keys.Delete
                If TreeView1.SelectedNode Is Nothing Then
                    'DO nothing
                Else
                    ' Delete is handled only when a node is selected and no label is being edited;
                    ' otherwise the key reaches the label editor through the base call.
                    If Not _IsLabelEditMode Then
                        DeleteEntry(True)

                        Return True
                    End If
                End If

            Case Keys.F2 'Rename
                RenameItem()
                Return True

            Case Keys.Control Or Keys.Alt Or Keys.F       'create Folder
                AddFolder("")
                Return True

            Case Keys.Control Or Keys.Alt Or Keys.S      'save
                AddCurrentScript(True)
                Return True

            Case Keys.Control Or Keys.Alt Or Keys.O      'open
                AddCurrentConsole()
                Return True

            Case Keys.Control Or Keys.Alt Or Keys.E      'local execution
                ExecuteCurrentNode(InsertMode.ConsoleExecute, False, True)
                Return True

            Case Keys.Control Or Keys.Alt Or Keys.R      'remote execution
                ExecuteRemoteCurrentNode(InsertMode.ConsoleExecute, False)
                Return True

        End Select

        Return MyBase.ProcessDialogKey(keyData)

    End Function

    ''' <summary>
    ''' Adds a script node whose Content is the given path and whose text is the file name without
    ''' extension, e.g. "C:\s\Backup.ps1" gives "Backup"; on an empty path or a name error it keeps
    ''' NEW_SCRIPT.
    ''' </summary>
    Public Sub AddScript(Optional ByVal path As String = "")
        Dim insindex As Integer = -1
        Dim newNode As TreeNode
        Dim ne As New TreeEntry
        Dim tname As String = NEW_SCRIPT
        Dim CNC As TreeNodeCollection
        ' Placement rule shared with AddLine and AddFolder: with no selection the node is appended
        ' at top level, on a folder it is appended as a child, and on a non-folder it goes right
        ' after that node among its siblings.
        If TreeView1.SelectedNode Is Nothing Then                         'add to root node
            CNC = TreeView1.Nodes

        ElseIf TreeView1.SelectedNode.ImageIndex <> 0 Then                'currently not on a folder, so find the parent
            If TreeView1.SelectedNode.Parent Is Nothing Then
                CNC = TreeView1.Nodes
                insindex = TreeView1.SelectedNode.Index
            Else
                insindex = TreeView1.SelectedNode.Index
                ' Selection moves to the parent so the insert happens in the parent's child list;
                ' e.g. a script at index 3 in folder F makes the new node index 4 of F.
                TreeView1.SelectedNode = TreeView1.SelectedNode.Parent
                CNC = TreeView1.SelectedNode.Nodes
            End If
        Else
            CNC = TreeView1.SelectedNode.Nodes
        End If
        ne.GUID = System.Guid.NewGuid
        ne.Content = path
        If path <> "" Then
            Try
                tname = System.IO.Path.GetFileNameWithoutExtension(path)
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        End If
        If insindex = -1 Then
            newNode = CNC.Add(tname)
        Else
            newNode = New TreeNode(tname)
            CNC.Insert(insindex + 1, newNode)
        End If
        ' The GUID string becomes the node key, linking the TreeNode to its TreeEntry.
        newNode.Name = ne.GUID.ToString()
        newNode.ImageIndex = 2
        newNode.SelectedImageIndex = 2
        newNode.EnsureVisible()
        TreeView1.SelectedNode = newNode
        ne.Name = newNode.Text
        ne.Type = TreeEntry.EntryType.Script
        ne.Created = Now
        ne.Modified = Now
        newNode.Tag = ne
        TreeView1.LabelEdit = True
        ' The label opens for editing right away while Save below already writes the default name.
        newNode.BeginEdit()
        Save()
    End Sub

    ''' <summary>
    ''' Sets only direct children; grandchildren keep their check state.
    ''' </summary>
    Private Sub SetCheckedState(ByVal node As TreeNode, ByVal state As Boolean)
        For Each childNode As TreeNode In node.Nodes
            childNode.Checked = state
        Next
    End Sub

    ''' <summary>
    ''' Checks the contiguous run between nodeStart and nodeEnd in either order among the direct
    ''' members of nodes.
    ''' </summary>
    Private Sub SetCheckedStateEx(ByVal nodes As TreeNodeCollection, ByVal state As Boolean, ByVal nodeStart As TreeNode, ByVal nodeEnd As TreeNode)
        Dim SSet As Boolean = False
        For Each childNode As TreeNode In nodes
            If Not SSet Then
                If childNode Is nodeStart Then
                    SSet = True
                ElseIf childNode Is nodeEnd Then
                    SSet = True
                    ' When the end node is met first the bounds swap; with A,B,C,D, start C and
                    ' end A, the loop checks A, B, C and stops.
                    nodeEnd = nodeStart
                End If
            End If
            ' If only one bound is found, every node from it to the end of the collection is set;
            ' if neither is found nothing changes.
            If SSet Then
                childNode.Checked = state
                If childNode Is nodeEnd Then Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds an empty one-liner (image 1) using the same placement rule, then opens EditEntry for
    ''' its content before saving.
    ''' </summary>
    Private Sub AddLine()
        Dim newNode As TreeNode
        Dim ne As New TreeEntry
        Dim insindex As Integer = -1
        Dim CNC As TreeNodeCollection
        If TreeView1.SelectedNode Is Nothing Then
            CNC = TreeView1.Nodes
        ElseIf TreeView1.SelectedNode.ImageIndex <> 0 Then
            If TreeView1.SelectedNode.Parent Is Nothing Then
                CNC = TreeView1.Nodes
                insindex = TreeView1.SelectedNode.Index
            Else
                insindex = TreeView1.SelectedNode.Index
                TreeView1.SelectedNode = TreeView1.SelectedNode.Parent
                CNC = TreeView1.SelectedNode.Nodes
            End If
        Else
            CNC = TreeView1.SelectedNode.Nodes
        End If
        ne.GUID = System.Guid.NewGuid
        If insindex = -1 Then
            newNode = CNC.Add(NEW_ONELINER)
        Else
            newNode = New TreeNode(NEW_ONELINER)
            CNC.Insert(insindex + 1, newNode)
        End If
        newNode.Name = ne.GUID.ToString()
        newNode.ImageIndex = 1
        newNode.SelectedImageIndex = 1
        newNode.EnsureVisible()
        TreeView1.SelectedNode = newNode
        ne.Name = newNode.Text
        ne.Content = ""
        ne.Type = TreeEntry.EntryType.OneLiner
        ne.Created = Now
        ne.Modified = Now
        newNode.Tag = ne
        EditEntry()
        Save()
    End Sub

    Public Sub AddFolder(ByVal foldername As String)
        Dim newNode As TreeNode
        Dim ne As New TreeEntry
        Dim insindex As Integer = -1
        Dim CNC As TreeNodeCollection

        If TreeView1.SelectedNode Is Nothing Then
            CNC = TreeView1.Nodes

        ElseIf TreeView1.SelectedNode.ImageIndex <> 0 Then
            If TreeView1.SelectedNode.Parent Is Nothing Then
                CNC = TreeView1.Nodes
                insindex = TreeView1.SelectedNode.Index
            Else
                insindex = TreeView1.SelectedNode.Index
                TreeView1.SelectedNode = TreeView1.SelectedNode.Parent
                CNC = TreeView1.SelectedNode.Nodes
            End If
        Else
            CNC = TreeView1.SelectedNode.Nodes
        End If
        ne.GUID = System.Guid.NewGuid
        ' An empty name falls back to NEW_FOLDER.
        If foldername = "" Then foldername = NEW_FOLDER
        If insindex = -1 Then
            newNode = CNC.Add(foldername)
        Else
            newNode = New TreeNode(foldername)
            CNC.Insert(insindex + 1, newNode)
        End If
        newNode.Name = ne.GUID.ToString()
        newNode.ImageIndex = 0
        newNode.SelectedImageIndex = 0
        newNode.EnsureVisible()
        TreeView1.SelectedNode = newNode
        TreeView1.LabelEdit = True
        newNode.BeginEdit()
        ne.Name = newNode.Text
        ne.Content = ""
        ne.Type = TreeEntry.EntryType.Folder
        ne.Created = Now
        ne.Modified = Now
        newNode.Tag = ne
        Save()
    End Sub

    ''' <summary>
    ''' Writes a "TreeView" root element with attributes from the tree's TreeEntry and then all
    ''' nodes via SaveNodes; the file is replaced at path and encoded as UTF-8.
    ''' </summary>
    Public Sub SerializeTreeView(ByVal treeview As TreeView, _
                                 ByVal path As String, _
                                 Optional ByVal exporting As Boolean = False)

        Dim xtw As XmlTextWriter = New XmlTextWriter(path, System.Text.Encoding.UTF8)
        xtw.Formatting = Formatting.Indented
        xtw.IndentChar = " "c
        xtw.Indentation = 5

        With xtw
            .WriteStartDocument()
            .WriteStartElement("TreeView")
            Dim te As TreeEntry
            Try
                te = treeview.Tag
            Catch ex As Exception
                te = New TreeEntry
            End Try
            ' A missing Tag still yields attribute values, taken from a fresh TreeEntry.
            If te Is Nothing Then te = New TreeEntry
            If exporting Then
                .WriteAttributeString("Name", te.Name)
            Else
                .WriteAttributeString("Name", te.Name)
            End If
            .WriteAttributeString("GUID", ReturnGuid(treeview.Tag).ToString)
            .WriteAttributeString("Description", te.Description)
            .WriteAttributeString("Tags", te.Tags)
            .WriteAttributeString("Created", XmlConvert.ToString(te.Created, "yyyy-MM-ddTHH:mm:ss"))
            ' Modified is always written as the current time, while Created comes from the entry.
            .WriteAttributeString("Modified", XmlConvert.ToString(Now, "yyyy-MM-ddTHH:mm:ss"))
            .WriteAttributeString("Version", "1.1")
            te.Modified = XmlConvert.ToString(Now, "yyyy-MM-ddTHH:mm:ss")
            ' _autoselect is rebuilt on every save so it reflects only the current check marks.
            _autoselect = New Dictionary(Of Integer, Boolean)
            If TreeView1.CheckBoxes Then
                ' When no node anywhere is checked, checkboxes are switched off before nodes are
                ' written.
                If Not CheckFolder(treeview.Nodes) Then TreeView1.CheckBoxes = False
            End If
            SaveNodes(treeview.Nodes, xtw, exporting)
            .WriteEndElement()
            .Close()
        End With
    End Sub

    ''' <summary>
    ''' Returns the entry's GUID, or a new random one when the entry is missing, reading it fails or
    ''' it equals Guid.Empty (Nothing); such trees get a different GUID on each call.
    ''' </summary>
    Private Function ReturnGuid(ByVal ne As TreeEntry) As Guid
        Dim g As Guid = New System.Guid
        If ne Is Nothing Then Return System.Guid.NewGuid
        Try
            g = ne.GUID   'could still be null (new treeview) or new DDC tree
        Catch ex As Exception
            Return System.Guid.NewGuid
        End Try
        If g = Nothing Then
            Return System.Guid.NewGuid
        Else
            Return g
        End If
    End Function

    ''' <summary>
    ''' Returns True when any node in the collection or below it is checked.
    ''' </summary>
    Private Function CheckFolder(ByVal nodescollection As TreeNodeCollection) As Boolean
        Dim res As Boolean = False
        For Each node As TreeNode In nodescollection
            If node.Checked Then
                res = True
                ' A directly checked node ends the scan at this level, so later siblings are not
                ' visited.
                Exit For
            ElseIf node.Nodes.Count > 0 AndAlso CheckFolder(node.Nodes) Then
                res = True
                ' Folders that contain a checked descendant are recorded by hash code; the scan
                ' continues, so several such folders can be recorded.
                If node.ImageIndex = 0 Then _autoselect.Add(node.GetHashCode, True)
            End If
        Next
        Return res
    End Function
    Private Enum IsValidResult
        ''' <summary>
        ''' The value 1 matches what IsValidXMLSchema returns for a file with a schema error.
        ''' </summary>
        Nogood_compatible = 1
    End Enum
    ''' <summary>
    ''' Returns 1 when validation reports an error and 0 otherwise, including when the schema folder
    ''' does not exist; Load exceptions propagate to the caller.
    ''' </summary>
    Private Function IsValidXMLSchema(ByVal path As String) As Integer
        Dim res As Integer
        Dim myXmlDocument As New XmlDocument
        Dim tsPath As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.TreeSchema)
        Dim xsdPath As String = ""
        If Not Directory.Exists(tsPath) Then Return 0
        ' With no resolver, external DTDs and entities referenced by the file are not fetched
        ' during Load.
        myXmlDocument.XmlResolver = Nothing
        myXmlDocument.Load(path)
        xsdPath = System.IO.Path.Combine(tsPath, XML_SCHEMA_FILE)
        ' The schema is registered for elements with no namespace.
        myXmlDocument.Schemas.Add("", xsdPath)
        ' Cleared first so an event left from an earlier call does not count.
        xmlValidationError = Nothing
        myXmlDocument.Validate(xmlValidationEventHandler)
        ' Only the last reported event is kept, so the result depends on the severity of that one
        ' event.
        If Not xmlValidationError Is Nothing Then
            If xmlValidationError.Severity = XmlSeverityType.Error Then
                res = 1
            Else
                res = 0
            End If
        Else
            res = 0
        End If
        xmlValidationError = Nothing
        Return res
    End Function

    Private Sub ValidationEventHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        xmlValidationError = e
        Select Case e.Severity
            Case XmlSeverityType.Error
            Case XmlSeverityType.Warning
        End Select
    End Sub

#End Region

#Region " Public Events "

#End Region

End Class
