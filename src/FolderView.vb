' Shows a folder tree of snippet files under a root path and keeps it in step with the disk. Init
' or Refresh clears the tree and rebuilds it through SearchFolder, Addfile and addnode, and each
' node's Tag holds a TreeEntry whose Origin is the full disk path. Right-click and double-click
' first set _contextnode, and the menu handlers then read it to create, rename, delete, edit or
' insert folders and snippets, changing the disk before the tree. Most handlers then reload
' _PSCodeSnippets and _snippetRoot from FolderFactory. Hovering arms a 300 ms timer whose tick
' builds markup from the node's TreeEntry and places the f2 window beside the node.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.IO
Imports DevComponents.DotNetBar
Imports TracerX.Logger
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.IntelliPrompt
Imports ActiproSoftware.SyntaxEditor.Addons.Web
Imports ActiproSoftware.Shared
Imports PSP.My.Resources

''' <summary>
''' User control that wraps TreeView1, its context menu ContextMenuFolder, SaveFileDialog1 and
''' TimerTooltip; every disk operation goes through the TreeEntry stored in a node's Tag.
''' </summary>
Friend Class FolderView
    Inherits UserControl

    ''' <summary>
    ''' Set to True when the tick shows the f2 window and to False wherever that window is hidden
    ''' with ShowWindow(..., 0).
    ''' </summary>
    Private _qtvisible As Boolean
    ''' <summary>
    ''' Created on the first timer tick that has a node to describe and reused afterwards;
    ''' HideTooltip and MouseLeave do nothing with it while it is Nothing.
    ''' </summary>
    Private WithEvents f2 As treeTooltip
    ''' <summary>
    ''' Root path given to Init; Refresh and the new-snippet handler rebuild the whole tree from it,
    ''' and both do nothing useful while it is still "".
    ''' </summary>
    Private _currentRoot As String = ""
    ''' <summary>
    ''' Node the context-menu handlers act on, set by a right-click or a double-click before any of
    ''' them runs.
    ''' </summary>
    Private _contextnode As TreeNode
    ''' <summary>
    ''' Key of the single root node, equal to the root path; Addfile also removes this string from
    ''' each full path to get the relative path that addnode splits.
    ''' </summary>
    Private _rootnodekey As String = ""
    Private _target As TreeNode
    Private _current As TreeNode

    Private _curY As Integer = -1
    Private _curmode As String = ""
    Private _nodeToChange As TreeNode
    Private _nodeInsertAfter As TreeNode
    Private _nodeInsertBefore As TreeNode
    Private _actualNode As TreeNode
    ''' <summary>
    ''' Cleared by the placeholder drawing routines and set by RefreshTree, so RefreshTree repaints
    ''' the tree only once after each drawing.
    ''' </summary>
    Private _refreshed As Boolean
    Private _currentFolderNode As TreeNode
    Private _currentEnterTime As DateTime

    ''' <summary>
    ''' Win32 ShowWindow command that shows a window without activating it, so keyboard focus stays
    ''' in the tree.
    ''' </summary>
    Private Const SW_SHOWNA As Int32 = 8
    ''' <summary>
    ''' Win32 SetWindowPos flag that moves and sizes a window without activating it.
    ''' </summary>
    Private Const SWP_NOACTIVATE As Int32 = &H10

    Private _meAllowDrop As Boolean = True

    ''' <summary>
    ''' Takes the handle as an Integer, the form callers produce with Handle.ToInt32, and turns it
    ''' back into an IntPtr for the native call.
    ''' </summary>
    Private Shared Function ShowWindow(ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
        Return CInt(NativeAPI.Native.ShowWindow(New IntPtr(hwnd), nCmdShow))
    End Function

    ''' <summary>
    ''' Passes its arguments to the native SetWindowPos unchanged; the tooltip placement in
    ''' TimerTooltip_Tick calls it with SWP_NOACTIVATE.
    ''' </summary>
    Friend Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Int32) As Boolean
        Return NativeAPI.Native.SetWindowPos(hWnd, hWndInsertAfter, X, Y, cx, cy, uFlags)
    End Function

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' UserDefined is the default kind; FolderType only stores the value and nothing else in
        ' this class reads it.
        FolderType = SnippetType.UserDefined
    End Sub

    ''' <summary>
    ''' Needs a non-blank start path; a blank one returns before anything changes, so _currentRoot
    ''' and the current tree stay as they were.
    ''' </summary>
    Public Sub Init(ByVal startpath As String, ByVal subfolders As Boolean)
        If startpath = "" Then Exit Sub

        _currentRoot = startpath
        SearchFolder(startpath)
    End Sub

    ''' <summary>
    ''' F2 and Delete end without setting a result, so after handling them the function returns
    ''' False, the default Boolean; every other key goes to the base class.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Dim retval As Boolean
        Dim deletefilename As String

        Select Case keyData
            Case Keys.F2
                ' LabelEdit is switched on here and back off in AfterLabelEdit, so labels can be
                ' edited only after F2, Rename or New Folder.
                If Not (Me.TreeView1.SelectedNode Is Nothing) Then
                    Me.TreeView1.LabelEdit = True
                    Me.TreeView1.SelectedNode.BeginEdit()
                End If

            Case Keys.Delete
                ' While a label is being edited, Delete belongs to the edit box, so the key goes
                ' to the base class and removes text, not the node.
                If Not (Me.TreeView1.SelectedNode Is Nothing) AndAlso Me.TreeView1.SelectedNode.IsEditing Then
                    Return MyBase.ProcessCmdKey(msg, keyData)
                End If
                If Not (Me.TreeView1.SelectedNode Is Nothing) Then
                    ' delete treenode and file

                    Dim tentry As TreeEntry = DirectCast(Me.TreeView1.SelectedNode.Tag, TreeEntry)
                    ' Delete works on the selected node, which can be any folder or snippet except
                    ' the root and the built-in folders below it. The node is removed only after
                    ' the disk delete succeeds; if it fails, the error is logged and the node stays.
                    Dim selnode As TreeNode = Me.TreeView1.SelectedNode
                    ' FullPath joins node texts, not disk paths, so these checks match only when
                    ' the root node's text is "Snippets"; under any other root only the root
                    ' itself is protected.
                    If selnode.Parent Is Nothing OrElse (selnode.Parent.FullPath = "Snippets" AndAlso (selnode.FullPath = "Snippets\CommonSnippets" OrElse selnode.FullPath = "Snippets\ConsoleSnippets" OrElse selnode.FullPath = "Snippets\EditorSnippets")) Then
                        Return False
                    End If
                    deletefilename = tentry.Origin
                    ' Only a Yes answer touches the disk; No leaves both the file and the node
                    ' unchanged.
                    If MessageBoxEx.Show(Messages.fv7 & vbCrLf & deletefilename, "Delete?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Try
                            If tentry.Type = TreeEntry.EntryType.Folder Then
                                ' The recursive flag removes the folder together with every file
                                ' and subfolder inside it.
                                Directory.Delete(deletefilename, True)
                                ' TreeNode.Remove detaches the node from whichever
                                ' parent holds it, so this also works for nested nodes.
                                Me.TreeView1.SelectedNode.Remove()
                            Else
                                ' A snippet entry is a single file, so File.Delete is enough, and
                                ' the node is removed only after that call returns.
                                File.Delete(deletefilename)
                                Me.TreeView1.SelectedNode.Remove()
                            End If
                        Catch ex As System.Exception
                            ' Failures are only written to the log, so the user sees the node stay
                            ' and gets no message.
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                    End If
                End If

            Case Else
                Return MyBase.ProcessCmdKey(msg, keyData)

        End Select
    End Function
    ''' <summary>
    ''' Folder and root nodes start with image 0 and snippets with 2; expanding a node switches it
    ''' to image 1, and collapsing switches it back to 0.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        e.Node.ImageIndex = 1
        e.Node.SelectedImageIndex = 1
    End Sub
    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        e.Node.ImageIndex = 0
        e.Node.SelectedImageIndex = 0
    End Sub

    ''' <summary>
    ''' A right-click chooses one of three menu layouts: the root (no parent), a folder entry, or a
    ''' snippet entry. It then opens the context menu at the click point.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        If e.Button.Equals(Windows.Forms.MouseButtons.Right) Then
            _contextnode = e.Node
            Me.TreeView1.SelectedNode = e.Node

            ' For the root the tag is never read, because the Parent test comes first.
            Dim tentry As TreeEntry = DirectCast(e.Node.Tag, TreeEntry)
            If e.Node.Parent Is Nothing Then
                'root
                Me.NewFolderToolStripMenuItem.Visible = True
                Me.NewSnippetsToolStripMenuItem.Visible = True
                Me.InsertSnippetToolStripMenuItem.Visible = False
                Me.ToolStripMenuItem1.Visible = False
                Me.DeleteFolderToolStripMenuItem.Visible = False
                Me.DeleteSnippetsToolStripMenuItem.Visible = False
                Me.EditSnippetsToolStripMenuItem.Visible = False
                Me.menuRename.Visible = False
                Me.ToolStripSeparator2.Visible = False


            ElseIf tentry.Type = TreeEntry.EntryType.Folder Then
                ' folder
                Me.InsertSnippetToolStripMenuItem.Visible = False
                Me.ToolStripMenuItem1.Visible = False
                Me.NewFolderToolStripMenuItem.Visible = True


                Me.DeleteFolderToolStripMenuItem.Visible = True
                Me.NewSnippetsToolStripMenuItem.Visible = True
                Me.DeleteSnippetsToolStripMenuItem.Visible = False
                Me.EditSnippetsToolStripMenuItem.Visible = False

                ' Under the "Snippets" root the three built-in folders keep the New items but lose
                ' Rename and Delete; every other folder gets both.
                If e.Node.Parent.FullPath = "Snippets" Then
                    If e.Node.FullPath = "Snippets\CommonSnippets" Or e.Node.FullPath = "Snippets\ConsoleSnippets" Or e.Node.FullPath = "Snippets\EditorSnippets" Then
                        Me.menuRename.Visible = False
                        Me.DeleteFolderToolStripMenuItem.Visible = False
                    Else
                        Me.menuRename.Visible = True
                        Me.DeleteFolderToolStripMenuItem.Visible = True
                    End If
                Else
                    Me.menuRename.Visible = True
                    Me.DeleteFolderToolStripMenuItem.Visible = True
                End If
                Me.ToolStripSeparator2.Visible = True
            Else
                ' file
                Me.InsertSnippetToolStripMenuItem.Visible = True
                Me.ToolStripMenuItem1.Visible = True
                Me.NewFolderToolStripMenuItem.Visible = False
                Me.DeleteFolderToolStripMenuItem.Visible = False
                Me.NewSnippetsToolStripMenuItem.Visible = False
                Me.DeleteSnippetsToolStripMenuItem.Visible = True
                Me.EditSnippetsToolStripMenuItem.Visible = True
                Me.menuRename.Visible = False
                Me.ToolStripSeparator2.Visible = True
            End If
            Me.ContextMenuFolder.Show(Me, e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Picks the first free name from Messages.fv8, then Messages.fv8 with "(1)", "(2)" and so on,
    ''' creates that folder, adds its node and starts a label edit so the user types the real name.
    ''' AfterLabelEdit then renames the folder on disk.
    ''' </summary>
    Private Sub NewFolderToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewFolderToolStripMenuItem.Click
        Dim nr As Integer
        Dim foldername As String, newfolderpath As String
        Dim pathnode As TreeNode

        Dim tentry As TreeEntry = DirectCast(_contextnode.Tag, TreeEntry)

        nr = 0
        foldername = tentry.Origin
        newfolderpath = ""
        ' The loop ends only by creating a folder (Exit Do) or by an exception (Exit Sub). For
        ' example, if the base name and "(1)" already exist, nr goes 0, 1, 2 and the "(2)" folder
        ' is created.
        Do
            If nr > 0 Then
                newfolderpath = Path.Combine(foldername, Messages.fv8 & "(" & nr.ToString & ")")
            Else
                newfolderpath = Path.Combine(foldername, Messages.fv8)
            End If
            Try
                If Directory.Exists(newfolderpath) Then
                    nr += 1
                Else
                    Directory.CreateDirectory(newfolderpath)
                    ' new node
                    pathnode = _contextnode.Nodes.Add(newfolderpath, newfolderpath.Substring(newfolderpath.LastIndexOf(Path.DirectorySeparatorChar) + 1), 0)
                    pathnode.SelectedImageIndex = 0

                    Dim content As String = ""
                    Dim itemRange As Integer = -1
                    Dim description As String = ""
                    Dim _tentry As New TreeEntry
                    _tentry.Name = ""
                    _tentry.Content = ""
                    _tentry.Origin = ""
                    _tentry.Description = ""

                    Dim info As FileInfo

                    content = ""
                    _tentry.Type = TreeEntry.EntryType.Folder
                    ' The folder's times and read-only state are read through a FileInfo on the
                    ' directory path, the same way SearchFolder does for the root.
                    info = New FileInfo(newfolderpath)
                    _tentry.Origin = newfolderpath
                    _tentry.Content = content
                    _tentry.Modified = info.LastWriteTime
                    _tentry.Created = info.CreationTime
                    _tentry.Tags = ""

                    description = ""
                    ' The same two-line date text is used for root and folder entries, so the
                    ' tooltip of a new folder looks like one loaded from disk.
                    description += "Modify date : " & info.LastWriteTime.ToString() & vbCrLf & "Create date : " & info.CreationTime.ToString()
                    If info.IsReadOnly Then description += vbCrLf & "ReadOnly"
                    _tentry.Description = description

                    pathnode.Tag = _tentry

                    TreeView1.SelectedNode = pathnode

                    ' Editing starts on the new node immediately; the name the user types is
                    ' applied to the disk by AfterLabelEdit.
                    TreeView1.LabelEdit = True
                    pathnode.BeginEdit()
                    Exit Do
                End If
            Catch ex As System.Exception
                ' An error shows a message and leaves through Exit Sub, which skips the snippet
                ' reload at the end.
                MessageBoxEx.Show(Messages.fv11 & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                Exit Sub
            End Try

        Loop
        ' Both lists are reassigned from separate GetSnippetsAll calls after the disk change, so
        ' they include the new folder.
        _PSCodeSnippets = FolderFactory.GetSnippetsAll()
        _snippetRoot = FolderFactory.GetSnippetsAll()
    End Sub

    ''' <summary>
    ''' Only starts the edit; AfterLabelEdit checks the name and moves the folder.
    ''' </summary>
    Private Sub menuRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuRename.Click
        Me.TreeView1.LabelEdit = True
        _contextnode.BeginEdit()
    End Sub

    ''' <summary>
    ''' Applies a typed label to the disk. A label that is Nothing (no change), blank or holds an
    ''' invalid file-name character is rejected. A folder moves to parent\label, a snippet to
    ''' parent\label.snippet, and the edit is cancelled if the target already exists.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit
        Dim testPath As String
        Dim info As DirectoryInfo

        Try
            If Not e.Label = Nothing Then
                ' Trim makes labels of spaces only count as empty, which cancels the edit and
                ' keeps the old text.
                If e.Label.Trim = "" Then
                    ' label error
                    e.CancelEdit = True
                Else
                    ' invalid characters ?
                    Dim strInvalidChars As Char() = Path.GetInvalidFileNameChars()
                    ' Any one character from Path.GetInvalidFileNameChars, such as a separator,
                    ' rejects the whole label before anything on disk is touched.
                    For Each invalidChar As Char In strInvalidChars
                        If e.Label.Contains(invalidChar) Then
                            MessageBoxEx.Show("Label contains invalid filename character(s)", "Invalid Character(s)", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            e.CancelEdit = True
                            Exit Sub
                        End If
                    Next

                    ' Leaving CancelEdit False lets the tree keep the typed text as the node's new
                    ' label.
                    e.CancelEdit = False

                    Dim tentry As TreeEntry = DirectCast(e.Node.Tag, TreeEntry)
                    Dim parentFolder As String

                    Dim foldername As String
                    Dim newfolderpath As String

                    If tentry.Type = TreeEntry.EntryType.Folder Then

                        parentFolder = IO.Path.GetDirectoryName(tentry.Origin)
                        foldername = tentry.Origin

                        ' For example, Origin C:\S\Old with label New gives testPath C:\S\New,
                        ' which must not exist yet.
                        testPath = IO.Path.Combine(parentFolder, e.Label)

                        If Directory.Exists(testPath) Then
                            ' Rename Folder Exists
                            e.CancelEdit = True
                            MessageBoxEx.Show(Messages.fv12)
                            Return

                        Else
                            ' The directory is moved before the Tags of this node and its
                            ' descendants are updated. If MoveTo throws, the exception is logged,
                            ' the edit is cancelled and the entries keep the old path.
                            info = New DirectoryInfo(foldername)
                            info.MoveTo(testPath) 'rename folder
                            tentry.Origin = testPath
                            e.Node.Tag = tentry
                            ' Only the Tags of the descendant nodes change here; their node keys
                            ' and texts stay as they were.
                            UpdateLabel(e.Node, foldername, testPath) 'rename and update labels
                        End If
                    Else
                        ' snippet
                        parentFolder = IO.Path.GetDirectoryName(tentry.Origin)
                        newfolderpath = tentry.Origin

                        ' The label becomes the file name plus ".snippet", while the snippet's
                        ' Title inside the file stays unchanged. Renaming to Loop gives
                        ' parent\Loop.snippet.
                        testPath = IO.Path.Combine(parentFolder, e.Label & ".snippet")
                        ' Both a file and a folder with the target name block the rename, since
                        ' either would make the move fail.
                        If File.Exists(testPath) OrElse Directory.Exists(testPath) Then
                            ' target exists
                            e.CancelEdit = True
                            MessageBoxEx.Show(Messages.fv12)
                            Return
                        Else
                            Dim myInfo As New DirectoryInfo(newfolderpath)
                            ' Snippet files are renamed through DirectoryInfo.MoveTo, the same
                            ' call used for folders above.
                            myInfo.MoveTo(testPath) 'rename file
                            tentry.Origin = testPath
                            e.Node.Tag = tentry
                        End If

                    End If
                End If
            Else
                ' A Nothing label means the text was not changed, so the edit is dropped.
                e.CancelEdit = True
            End If

            ' disable after renaming
            TreeView1.LabelEdit = False
        Catch ex As System.Exception
            e.CancelEdit = True
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Recursively rewrites the Origin of every descendant of node, replacing the old folder path
    ''' with the new one. Both sides are lowercased first, so the results come out in lower case.
    ''' For example, before C:\S\Old, after C:\S\New and child C:\S\Old\A.snippet give
    ''' c:\s\new\a.snippet.
    ''' </summary>
    Private Sub UpdateLabel(ByVal node As TreeNode, ByVal before As String, ByVal after As String)
        Dim entry As TreeEntry
        For Each child As TreeNode In node.Nodes
            ' set origins for folder
            entry = DirectCast(child.Tag, TreeEntry)
            ' Replace changes every occurrence of the old path inside the Origin, not only the
            ' leading one.
            entry.Origin = entry.Origin.ToLower.Replace(before.ToLower, after.ToLower)
            child.Tag = entry
            UpdateLabel(child, before, after) ' recursed
        Next
    End Sub

    ''' <summary>
    ''' Deletes the folder under _contextnode together with its contents after confirmation; the
    ''' snippet lists are reloaded whether or not anything was deleted.
    ''' </summary>
    Private Sub DeleteFolderToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteFolderToolStripMenuItem.Click
        Dim deletefolder As String
        Dim tentry As TreeEntry = DirectCast(_contextnode.Tag, TreeEntry)
        deletefolder = tentry.Origin
        If MessageBoxEx.Show(Messages.fv7 & vbCrLf & deletefolder, "Delete?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' delete treenode and file
            Try
                Directory.Delete(deletefolder, True)
                ' The node is removed only after the recursive delete returns, so on failure the
                ' tree still shows the folder.
                _contextnode.Remove()
            Catch ex As System.Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        End If
        _PSCodeSnippets = FolderFactory.GetSnippetsAll()
        _snippetRoot = FolderFactory.GetSnippetsAll()
    End Sub

    ''' <summary>
    ''' Deletes the snippet file of _contextnode but removes the tree's SelectedNode; the two are
    ''' the same node after a right-click, because NodeMouseClick sets both.
    ''' </summary>
    Private Sub DeleteSnippetsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteSnippetsToolStripMenuItem.Click
        Dim deletefilename As String
        Dim tentry As TreeEntry = DirectCast(_contextnode.Tag, TreeEntry)
        deletefilename = tentry.Origin
        If MessageBoxEx.Show("Delete snippet: " & vbCrLf & deletefilename, "Delete Snippet", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' delete treenode and file
            Try

                File.Delete(deletefilename)
                Me.TreeView1.SelectedNode.Remove()
            Catch ex As System.Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        End If

        _PSCodeSnippets = FolderFactory.GetSnippetsAll()
        _snippetRoot = FolderFactory.GetSnippetsAll()
    End Sub

    Private Sub FolderView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' HideSelection False keeps the selection drawn while focus is elsewhere, and
        ' OwnerDrawText makes DrawNode run for every label.
        TreeView1.HideSelection = False
        TreeView1.DrawMode = TreeViewDrawMode.OwnerDrawText
        TreeView1.AllowDrop = True
        ' Label editing stays off until F2, Rename or New Folder turns it on.
        TreeView1.LabelEdit = False
    End Sub

    ''' <summary>
    ''' Only the selected node's text is painted here: a Highlight-filled rectangle, widened 2
    ''' pixels to the left, with white text. Every other node uses the default drawing.
    ''' </summary>
    Private Sub myTreeView_DrawNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles TreeView1.DrawNode

        If (e.State And TreeNodeStates.Selected) <> 0 Then

            Dim RowBounds As Rectangle = _
                New Rectangle(e.Node.Bounds.Left - 2, e.Node.Bounds.Top, _
                    e.Node.Bounds.Width + 2, e.Node.Bounds.Height)

            ' The brush is disposed after filling; the white text brush comes from the shared
            ' Brushes set and is not disposed.
            Dim mybrush As New SolidBrush(Color.FromKnownColor(KnownColor.Highlight))
            e.Graphics.FillRectangle(mybrush, RowBounds)
            mybrush.Dispose()
            Dim nodeFont As Font = e.Node.NodeFont
            ' A node with no font of its own falls back to the tree's font, the same font default
            ' drawing uses.
            If nodeFont Is Nothing Then nodeFont = DirectCast(sender, TreeView).Font

            e.Graphics.DrawString(e.Node.Text, nodeFont, System.Drawing.Brushes.White, e.Bounds.Left - 2, e.Bounds.Top)

        Else
            e.DrawDefault = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree: clears it, adds one root node keyed by folderPath, then adds every
    ''' subfolder and then every .snippet file at any depth through Addfile. Errors are logged, and
    ''' whatever was added before the error stays in the tree.
    ''' </summary>
    Private Sub SearchFolder(ByVal folderPath As String)
        Me.TreeView1.Enabled = True
        ' DoEvents here and in both loops lets the window repaint and handle input during long
        ' scans, so other handlers can run in the middle of a rebuild.
        System.Windows.Forms.Application.DoEvents()
        Try
            Dim foldername As String = Path.GetFileName(folderPath)
            ' GetFileName gives "" for a drive root such as C:\, so the root node shows the whole
            ' path instead.
            If foldername = "" Then foldername = folderPath
            Me.TreeView1.Nodes.Clear()
            _rootnodekey = folderPath
            Dim _tentry As New TreeEntry
            _tentry.Name = ""
            _tentry.Content = ""
            _tentry.Origin = ""
            _tentry.Description = ""

            Dim fileInfo As FileInfo = New FileInfo(folderPath)

            Dim description As String

            _tentry.Type = TreeEntry.EntryType.Folder
            _tentry.Origin = folderPath
            _tentry.Content = ""
            _tentry.Modified = fileInfo.LastWriteTime
            _tentry.Created = fileInfo.CreationTime
            _tentry.Tags = ""

            description = ""
            description += "Modify date : " & fileInfo.LastWriteTime.ToString() & vbCrLf & "Create date : " & fileInfo.CreationTime.ToString()
            If fileInfo.IsReadOnly Then description += vbCrLf & "ReadOnly"
            _tentry.Description = description

            'adding node root folder
            Dim _node As TreeNode
            _node = Me.TreeView1.Nodes.Add(_rootnodekey, foldername, 0)
            _node.Tag = _tentry

            Dim searchFilter As String = "*"
            ' get directories
            For Each folder As String In Directory.GetDirectories(folderPath, searchFilter, SearchOption.AllDirectories)
                Application.DoEvents()
                Addfile(folder, True)
            Next
            ' get files
            searchFilter = "*.snippet"
            ' Only files matching *.snippet are loaded; other files in the folders do not appear
            ' in the tree.
            For Each snippetFile As String In Directory.GetFiles(folderPath, searchFilter, SearchOption.AllDirectories)
                Application.DoEvents()
                Addfile(snippetFile, False)
            Next

        Catch ex As System.Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        ' Outside the Try, so the root is expanded even when the scan stopped early on an error.
        TreeView1.Nodes(_rootnodekey).Expand()
    End Sub
    ''' <summary>
    ''' Builds a TreeEntry for one folder or .snippet file, turns the full path into a path relative
    ''' to the root, and passes it to addnode under the root node. Any error, including an
    ''' unreadable snippet, is logged and only that entry is skipped.
    ''' </summary>
    Private Sub Addfile(ByVal filePath As String, ByVal _directory As Boolean)

        Try
            Dim content As String = ""
            Dim itemRange As Integer = -1
            Dim description As String = ""
            Dim shortfilename As String = ""
            Dim _tentry As New TreeEntry
            _tentry.Name = ""
            _tentry.Content = ""
            _tentry.Origin = ""
            _tentry.Description = ""
            Dim fileInfo As FileInfo = New FileInfo(filePath)

            If Not _directory Then
                ' Only the first snippet in the file is used; a file with no snippets makes (0)
                ' throw, and the catch skips it.
                Dim snippet As CodeSnippet = ActiproSoftware.SyntaxEditor.CodeSnippet.LoadFromXml(filePath, False)(0)
                _tentry.Type = TreeEntry.EntryType.Script
                _tentry.Origin = filePath
                _tentry.Content = snippet.CodeText
                _tentry.Modified = fileInfo.LastWriteTime
                _tentry.Created = fileInfo.CreationTime
                ' Tags holds the snippet author, and the tooltip checks Tags for a "*BLOCKED"
                ' ending.
                _tentry.Tags = snippet.Author

                description = "Title : " & snippet.Title & vbCrLf & "Author : " & snippet.Author & vbCrLf & "Shortcut : " & snippet.Shortcut & vbCrLf & "File : " & Path.GetFileName(filePath) & vbCrLf & "Description : " & snippet.Description
                If fileInfo.IsReadOnly Then description += vbCrLf & "ReadOnly"
                _tentry.Description = description

                ' remove rootnodekey
                shortfilename = filePath.Replace(_rootnodekey, "").Replace(Path.DirectorySeparatorChar, "\"c)
                ' remove filename snippet
                shortfilename = shortfilename.Remove(shortfilename.LastIndexOf("\")) & "\" & snippet.Title
            Else
                content = ""

                _tentry.Type = TreeEntry.EntryType.Folder
                _tentry.Origin = filePath
                _tentry.Content = content
                _tentry.Modified = fileInfo.LastWriteTime
                _tentry.Created = fileInfo.CreationTime
                _tentry.Tags = ""

                description = ""
                description += "Modify date : " & fileInfo.LastWriteTime.ToString() & vbCrLf & "Create date : " & fileInfo.CreationTime.ToString()
                If fileInfo.IsReadOnly Then description += vbCrLf & "ReadOnly"
                _tentry.Description = description

                ' remove rootnodekey
                shortfilename = filePath.Replace(_rootnodekey, "").Replace(Path.DirectorySeparatorChar, "\"c)
            End If

            'insert in tree
            addnode(shortfilename, Me.TreeView1.Nodes(_rootnodekey), _tentry, _directory)

        Catch ex As System.Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Public, so code outside the class can also add a backslash path under any parent node.
    ''' </summary>
    Public Sub addnode(ByVal nodedef As String, ByVal parentnode As TreeNode, ByVal tentry As TreeEntry, ByVal _directory As Boolean)
        ' This tree is loaded up from a list where each item contains slashes which
        ' represent the hierarchy of the tree...this function parses each string looking
        ' for the slashes (\) to determine when to create child nodes.
        Dim node As TreeNode
        Try
            ' With a count of 2 and empty entries dropped, \Sub\Loop splits into Sub and Loop: the
            ' first segment and the untouched remainder.
            Dim nodeArray As String() = nodedef.Split(New [String]() {"\"}, 2, StringSplitOptions.RemoveEmptyEntries)

            If nodeArray.Length > 1 Then
                ' there is more than one element in the array, meaning more nesting levels to go
                Dim matches As TreeNode() = parentnode.Nodes.Find(nodeArray(0).Trim(), False)
                If matches.Length > 0 Then
                    ' pass the first child node, plus the remainder of the file path into this function again
                    addnode(nodeArray(1), matches(0), tentry, _directory)
                Else
                    ' we didn't find a matching treenode.  pass the last found parent node back into this function with the next
                    ' node in the path
                    addnode(nodeArray(1), parentnode.Nodes.Add(nodeArray(0).Trim(), nodeArray(0).Trim(), 0), tentry, _directory)
                End If
            Else
                ' there is only one element in the array, meaning we are at the level where we have the last folder name.
                If Not _directory Then
                    ' Add does not reject an existing key, so two snippets with the same title in
                    ' one folder become two nodes, and Find returns the first of them.
                    node = (parentnode.Nodes.Add(nodeArray(0).Trim(), nodeArray(0).Trim(), 2))
                    node.SelectedImageIndex = 2
                    node.Tag = tentry
                Else
                    node = parentnode.Nodes.Add(nodeArray(0).Trim(), nodeArray(0).Trim(), 0)
                    node.SelectedImageIndex = 0
                    node.Tag = tentry
                End If


            End If
        Catch e As Exception
            ' Unlike Addfile, which logs, a failure here shows a message box, once for each entry
            ' that fails.
            MessageBoxEx.Show(e.Message, "Snippet", MessageBoxButtons.OK, MessageBoxIcon.[Error])
        End Try
    End Sub

    Friend Enum SnippetType
        UserDefined = 1
        SystemDefined
    End Enum
    ''' <summary>
    ''' Plain stored value with no checks; the constructor sets it to UserDefined.
    ''' </summary>
    Public Property FolderType() As SnippetType
        Get
            Return m_FolderType
        End Get
        Set(ByVal value As SnippetType)
            m_FolderType = value
        End Set
    End Property
    Private m_FolderType As SnippetType

    ''' <summary>
    ''' Picks the first free name New Snippet, New Snippet(1) and so on in the context folder and
    ''' offers it in a save dialog. It then copies the default.snippet template to the chosen file
    ''' with its Title set to the generated name. If the user chose another folder the tree is
    ''' rebuilt; otherwise one node is added.
    ''' </summary>
    Private Sub NewSnippetsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewSnippetsToolStripMenuItem.Click
        Dim snippetname As String, snippetpath As String, newsnippetpath As String
        Dim pathnode As TreeNode

        Dim tentry As TreeEntry = DirectCast(_contextnode.Tag, TreeEntry)

        ' save snippet in selected folder
        Dim nr As Integer = 0

        snippetpath = tentry.Origin
        newsnippetpath = ""
        snippetname = ""
        Dim snippet As CodeSnippet = Nothing
        Do
            If nr > 0 Then
                snippetname = "New Snippet" & "(" & nr.ToString & ")"
                newsnippetpath = Path.Combine(snippetpath, snippetname & ".snippet")
            Else
                snippetname = "New Snippet"
                newsnippetpath = Path.Combine(snippetpath, snippetname & ".snippet")
            End If
            'File Exists !!
            Try
                ' For example, if New Snippet.snippet exists but New Snippet(1).snippet does not,
                ' the dialog starts with the "(1)" name.
                If File.Exists(newsnippetpath) Then
                    nr += 1
                Else

                    Dim dialog As SaveFileDialog = Me.SaveFileDialog1
                    dialog.AddExtension = True
                    dialog.CheckPathExists = True
                    dialog.CheckFileExists = False
                    ' The dialog itself does not warn about an existing file; that case is checked
                    ' just after it closes.
                    dialog.OverwritePrompt = False
                    dialog.Title = "New Snippet"
                    dialog.Filter = "Snippet Document|*.snippet"
                    dialog.DefaultExt = ".snippet"
                    dialog.FilterIndex = 1
                    dialog.RestoreDirectory = True
                    dialog.ValidateNames = True
                    dialog.InitialDirectory = Path.GetDirectoryName(newsnippetpath)
                    dialog.FileName = Path.GetFileName(newsnippetpath)
                    Dim result As DialogResult = dialog.ShowDialog()
                    If result = DialogResult.OK Then
                        newsnippetpath = dialog.FileName

                        If File.Exists(newsnippetpath) Then
                            ' The user may type a different name in the dialog, so the check is
                            ' repeated on the file actually chosen, and an existing file stops the
                            ' command.
                            DevComponents.DotNetBar.MessageBoxEx.Show("The snippet file with same name already exist.", "File Exists", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End If
                    Else
                        ' Cancel leaves the command without writing a file or reloading the
                        ' snippet lists.
                        Return
                    End If
                    dialog = Nothing

                    Dim templatesFolder As String = CStr(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Templates))
                    templatesFolder = Path.Combine(templatesFolder, "default.snippet")

                    snippet = CodeSnippet.LoadFromXml(templatesFolder, False)(0)
                    ' The Title is always the generated name, so choosing Foo.snippet in the
                    ' dialog still gives a snippet titled with the generated name.
                    snippet.Title = snippetname
                    snippet.SaveToXml(newsnippetpath)


                    ' The folder is compared case-insensitively with the context folder; a file
                    ' saved anywhere else cannot be placed under _contextnode, so the tree is
                    ' rebuilt from _currentRoot.
                    If Not String.Equals(Path.GetDirectoryName(newsnippetpath), Path.GetDirectoryName(Path.Combine(snippetpath, snippetname & ".snippet")), StringComparison.OrdinalIgnoreCase) Then
                        SearchFolder(_currentRoot)
                        Exit Do
                    End If
                    ' The node is keyed by the full file path and shows the generated name, which
                    ' is also the snippet's Title.
                    pathnode = _contextnode.Nodes.Add(newsnippetpath, snippetname, 2)
                    pathnode.SelectedImageIndex = 2

                    Dim content As String = ""
                    Dim itemRange As Integer = -1
                    Dim description As String = ""
                    Dim _tentry As New TreeEntry
                    _tentry.Name = ""
                    _tentry.Content = ""
                    _tentry.Origin = ""
                    _tentry.Description = ""

                    Dim info As FileInfo

                    content = ""
                    _tentry.Type = TreeEntry.EntryType.Script
                    info = New FileInfo(newsnippetpath)
                    _tentry.Type = TreeEntry.EntryType.Script
                    _tentry.Origin = newsnippetpath
                    _tentry.Content = snippet.CodeText
                    _tentry.Modified = info.LastWriteTime
                    _tentry.Created = info.CreationTime
                    _tentry.Tags = snippet.Author

                    description = "Title : " & snippet.Title & vbCrLf & "Author : " & snippet.Author & vbCrLf & "Shortcut : " & snippet.Shortcut & vbCrLf & "File : " & Path.GetFileName(newsnippetpath) & vbCrLf & "Description : " & snippet.Description
                    If info.IsReadOnly Then description += vbCrLf & "ReadOnly"

                    _tentry.Description = description

                    pathnode.Tag = _tentry

                    TreeView1.SelectedNode = pathnode

                    Exit Do
                End If
            Catch ex As System.Exception
                MessageBoxEx.Show(Messages.fv11 & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                Exit Sub
            End Try


        Loop
        _PSCodeSnippets = FolderFactory.GetSnippetsAll()
        _snippetRoot = FolderFactory.GetSnippetsAll()
    End Sub

    ''' <summary>
    ''' Opens the context node's snippet file through _mainapp.OpenFile; folder entries are ignored.
    ''' </summary>
    Private Sub EditSnippetsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditSnippetsToolStripMenuItem.Click
        Dim filename As String = ""
        Try
            Dim tentry As TreeEntry = DirectCast(_contextnode.Tag, TreeEntry)
            If tentry.Type = TreeEntry.EntryType.Script Then
                filename = tentry.Origin
                _mainapp.OpenFile(filename)
            End If
        Catch ex As System.Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        _PSCodeSnippets = FolderFactory.GetSnippetsAll()
        _snippetRoot = FolderFactory.GetSnippetsAll()
    End Sub

    ''' <summary>
    ''' A double-click on a snippet inserts it into the current document. Folders and nodes without
    ''' a Tag only become selected.
    ''' </summary>
    Private Sub TreeView1_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        Dim tentry As TreeEntry = DirectCast(e.Node.Tag, TreeEntry)
        _contextnode = e.Node
        Me.TreeView1.SelectedNode = e.Node
        If tentry IsNot Nothing AndAlso tentry.Type <> TreeEntry.EntryType.Folder Then
            ' _contextnode is set before this call because the insert handler reads the entry from
            ' it.
            InsertSnippetToolStripMenuItem_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Passes the snippet file path to _mainapp.InsertSnippet; non-Script entries do nothing.
    ''' Double-click also uses this handler.
    ''' </summary>
    Private Sub InsertSnippetToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertSnippetToolStripMenuItem.Click
        Dim filename As String = ""
        Try
            Dim tentry As TreeEntry = DirectCast(_contextnode.Tag, TreeEntry)
            If tentry.Type = TreeEntry.EntryType.Script Then
                filename = tentry.Origin
                _mainapp.InsertSnippet(filename)
            End If
        Catch ex As System.Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        _PSCodeSnippets = FolderFactory.GetSnippetsAll()
        _snippetRoot = FolderFactory.GetSnippetsAll()
    End Sub

    ''' <summary>
    ''' Depth-first search for endnode by reference under startnode. Nodes with image 2 (snippets)
    ''' are not searched further, while folders with image 0 or 1 are.
    ''' </summary>
    Private Function ContainsNode(ByVal startnode As TreeNode, ByVal endnode As TreeNode) As Boolean
        For Each nd As TreeNode In startnode.Nodes
            If nd Is endnode Then
                Return True
            End If
            If nd.ImageIndex <> 2 Then
                If Me.ContainsNode(nd, endnode) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Repaints the tree once and sets _refreshed; later calls do nothing until a placeholder
    ''' routine clears the flag again.
    ''' </summary>
    Private Sub RefreshTree()
        If Not _refreshed Then
            TreeView1.Refresh()
            _refreshed = True
        End If
    End Sub

    ''' <summary>
    ''' Draws a small black arrow 6 pixels right of the node's label directly onto the screen.
    ''' refreshme repaints first so an earlier mark is erased, and the next repaint removes this
    ''' one.
    ''' </summary>
    Private Sub DrawAddToFolderPlaceholder(ByVal NodeOver As TreeNode)
        Dim tgtx As Integer
        Dim g As Graphics = TreeView1.CreateGraphics()

        tgtx = NodeOver.Bounds.Right + 6
        ' For Bounds Y 20 and Height 16 the midpoint is 28, giving points (tgtx,32), (tgtx,32),
        ' (tgtx-4,28), (tgtx-4,27) and (tgtx,23): an arrowhead pointing left toward the node.
        Dim p As Point() = New Point() {New Point(tgtx, CInt(NodeOver.Bounds.Y + NodeOver.Bounds.Height / 2 + 4)), New Point(tgtx, CInt(NodeOver.Bounds.Y + NodeOver.Bounds.Height / 2 + 4)), New Point(tgtx - 4, CInt(NodeOver.Bounds.Y + NodeOver.Bounds.Height / 2)), New Point(tgtx - 4, CInt(NodeOver.Bounds.Y + NodeOver.Bounds.Height / 2 - 1)), New Point(tgtx, CInt(NodeOver.Bounds.Y + NodeOver.Bounds.Height / 2 - 5))}

        Me.refreshme()
        g.FillPolygon(System.Drawing.Brushes.Black, p)
        _refreshed = False
    End Sub

    ''' <summary>
    ''' Draws a 2-pixel line across the node's top edge, with an arrowhead at each end, from the
    ''' left edge of its image to 4 pixels short of the tree width. No repaint comes first, so
    ''' earlier marks stay until the next refresh.
    ''' </summary>
    Private Sub DrawLeafTopPlaceholders(ByVal NodeOver As TreeNode)
        Dim g As Graphics = TreeView1.CreateGraphics()
        Dim tgtx As Integer, t As Integer
        Dim p As Point()
        Dim p1 As Point()


        ' Steps back over the node's image plus 8 pixels; for example, Bounds.Left 40 with a
        ' 16-pixel image gives tgtx 16.
        Dim x As Int32 = TreeView1.ImageList.Images(NodeOver.ImageIndex).Size.Width + _
        8
        tgtx = NodeOver.Bounds.Left - x
        t = TreeView1.Width - 4
        p = New Point() {New Point(tgtx, NodeOver.Bounds.Top - 4), New Point(tgtx, NodeOver.Bounds.Top + 4), New Point(tgtx + 4, NodeOver.Bounds.Y), New Point(tgtx + 4, NodeOver.Bounds.Top - 1), New Point(tgtx, NodeOver.Bounds.Top - 5)}
        p1 = New Point() {New Point(t, NodeOver.Bounds.Top - 4), New Point(t, NodeOver.Bounds.Top + 4), New Point(t - 4, NodeOver.Bounds.Y), New Point(t - 4, NodeOver.Bounds.Top - 1), New Point(t, NodeOver.Bounds.Top - 5)}
        g.FillPolygon(System.Drawing.Brushes.Black, p)
        g.FillPolygon(System.Drawing.Brushes.Black, p1)
        g.DrawLine(New Pen(System.Drawing.Color.Black, 2), New Point(tgtx, NodeOver.Bounds.Top), _
            New Point(t, NodeOver.Bounds.Top))

        _refreshed = False
    End Sub
    ''' <summary>
    ''' Same marker as the top version, drawn on the node's bottom edge. When ParentDragDrop is
    ''' given, the line starts at that node's indent instead, lining up with the parent's level.
    ''' </summary>
    Private Sub DrawLeafBottomPlaceholders(ByVal NodeOver As TreeNode, ByVal ParentDragDrop As TreeNode)
        Dim g As Graphics = TreeView1.CreateGraphics()
        Dim tgtx As Integer, t As Integer
        Dim p As Point()
        Dim p1 As Point()
        Dim x As Int32 = TreeView1.ImageList.Images(NodeOver.ImageIndex).Size.Width + _
        8

        If ParentDragDrop IsNot Nothing Then
            tgtx = ParentDragDrop.Bounds.Left - (TreeView1.ImageList.Images(ParentDragDrop.ImageIndex).Size.Width + 8)
        Else
            tgtx = NodeOver.Bounds.Left - x
        End If

        t = TreeView1.Width - 4
        p = New Point() {New Point(tgtx, NodeOver.Bounds.Bottom - 4), New Point(tgtx, NodeOver.Bounds.Bottom + 4), New Point(tgtx + 4, NodeOver.Bounds.Bottom), New Point(tgtx + 4, NodeOver.Bounds.Bottom - 1), New Point(tgtx, NodeOver.Bounds.Bottom - 5)}
        p1 = New Point() {New Point(t, NodeOver.Bounds.Bottom - 4), New Point(t, NodeOver.Bounds.Bottom + 4), _
        New Point(t - 4, NodeOver.Bounds.Bottom), New Point(t - 4, NodeOver.Bounds.Bottom - 1), New Point(t, NodeOver.Bounds.Bottom - 5)}
        g.FillPolygon(System.Drawing.Brushes.Black, p)
        g.FillPolygon(System.Drawing.Brushes.Black, p1)
        g.DrawLine(New Pen(System.Drawing.Color.Black, 2), New Point(tgtx, NodeOver.Bounds.Bottom), New Point(t, NodeOver.Bounds.Bottom))

        _refreshed = False
    End Sub

    ''' <summary>
    ''' Same geometry as DrawLeafTopPlaceholders, drawn above a folder node.
    ''' </summary>
    Private Sub DrawFolderTopPlaceholders(ByVal NodeOver As TreeNode)
        Dim g As Graphics = TreeView1.CreateGraphics()
        Dim tgtx As Integer, t As Integer
        Dim p As Point()
        Dim p1 As Point()


        Dim x As Int32 = TreeView1.ImageList.Images(NodeOver.ImageIndex).Size.Width + _
           8
        tgtx = NodeOver.Bounds.Left - x
        t = TreeView1.Width - 4
        p = New Point() {New Point(tgtx, NodeOver.Bounds.Top - 4), New Point(tgtx, NodeOver.Bounds.Top + 4), New Point(tgtx + 4, NodeOver.Bounds.Y), New Point(tgtx + 4, NodeOver.Bounds.Top - 1), New Point(tgtx, NodeOver.Bounds.Top - 5)}
        p1 = New Point() {New Point(t, NodeOver.Bounds.Top - 4), New Point(t, NodeOver.Bounds.Top + 4), New Point(t - 4, NodeOver.Bounds.Y), New Point(t - 4, NodeOver.Bounds.Top - 1), New Point(t, NodeOver.Bounds.Top - 5)}
        g.FillPolygon(System.Drawing.Brushes.Black, p)
        g.FillPolygon(System.Drawing.Brushes.Black, p1)
        g.DrawLine(New Pen(System.Drawing.Color.Black, 2), New Point(tgtx, NodeOver.Bounds.Top), _
           New Point(t, NodeOver.Bounds.Top))

        _refreshed = False
    End Sub

    ''' <summary>
    ''' Control.Refresh invalidates and repaints at once, so placeholder marks drawn with
    ''' CreateGraphics are wiped before new ones are drawn.
    ''' </summary>
    Private Sub refreshme()
        Me.Refresh()
    End Sub

    Private Sub RefreshToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshToolStripMenuItem.Click
        ' Does nothing until Init has stored a root path.
        If _currentRoot = "" Then Exit Sub
        SearchFolder(_currentRoot)
        _PSCodeSnippets = FolderFactory.GetSnippetsAll()
        _snippetRoot = FolderFactory.GetSnippetsAll()
    End Sub
    ''' <summary>
    ''' Turns the Insert menu item on or off.
    ''' </summary>
    Public Sub EnableInsert(ByVal bool As Boolean)
        InsertSnippetToolStripMenuItem.Enabled = bool
    End Sub
    ''' <summary>
    ''' Expanding moves the nodes below, so an open tooltip would no longer sit beside its node.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        HideTooltip()
    End Sub

    Private Sub TreeView1_NodeMouseHover(ByVal sender As Object, ByVal e As TreeNodeMouseHoverEventArgs) Handles TreeView1.NodeMouseHover
        refreshTooltip(e.Node)
    End Sub

    ''' <summary>
    ''' With _actualNode cleared, the tick describes the selected node instead of a hovered one.
    ''' </summary>
    Public Sub refreshTooltip()
        HideTooltip()
        _actualNode = Nothing
        ' HideTooltip switches the timer off first, so turning it back on restarts the full 300 ms
        ' wait on every call.
        TimerTooltip.Interval = 300
        TimerTooltip.Enabled = True
    End Sub
    ''' <summary>
    ''' Remembers the hovered node so the tick describes it even when another node is selected.
    ''' </summary>
    Public Sub refreshTooltip(ByVal node As TreeNode)
        HideTooltip()
        _actualNode = node
        TimerTooltip.Interval = 300
        TimerTooltip.Enabled = True
    End Sub

    Private Sub TreeView1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.Leave
        HideTooltip()
    End Sub
    ''' <summary>
    ''' Stops any pending tick, resets linkclicked, and hides the f2 window with ShowWindow command
    ''' 0 (SW_HIDE) if it exists.
    ''' </summary>
    Public Sub HideTooltip()
        If linkclicked Then linkclicked = False
        TimerTooltip.Enabled = False
        If Not f2 Is Nothing Then
            ShowWindow(f2.Handle.ToInt32, 0)
            _qtvisible = False
        End If
    End Sub
    ''' <summary>
    ''' Keeps the tooltip when the pointer leaves the tree onto the f2 window, with its edges
    ''' counted as inside, so the pointer can move onto it; anywhere else hides it.
    ''' </summary>
    Private Sub TreeView1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.MouseLeave
        Dim p As Point = Control.MousePosition

        If f2 Is Nothing Then
            Return
        End If

        Dim f2P As Point = f2.Location
        If p.Y >= f2P.Y And p.Y <= (f2P.Y + f2.Height) Then
            If p.X >= f2P.X And p.X <= (f2P.X + f2.Width) Then
                Exit Sub
            End If
        End If

        HideTooltip()

    End Sub
    ''' <summary>
    ''' Strips only trailing line breaks: first whole CR LF pairs, then any single CR or LF left.
    ''' For example, x followed by two CR LF pairs becomes x, and line breaks inside the text stay.
    ''' </summary>
    Private Function RemoveBlankLines(ByVal inputText As String) As String
        While inputText.EndsWith(vbCrLf)
            Try
                inputText = inputText.Substring(0, inputText.Length - 2)
            Catch ex As System.Exception
                Exit While
            End Try
        End While

        While inputText.EndsWith(vbLf) OrElse inputText.EndsWith(vbCr)
            Try
                inputText = inputText.Substring(0, inputText.Length - 1)
            Catch ex As System.Exception
                Exit While
            End Try
        End While
        Return inputText
    End Function

    ''' <summary>
    ''' Runs once for each arming of the timer. It describes the hovered node, or the selected node
    ''' when none was hovered, as escaped markup by entry type, then sizes and places the f2 window
    ''' beside the node and shows it without taking focus.
    ''' </summary>
    Private Sub TimerTooltip_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerTooltip.Tick
        Dim smallScreen As Boolean = False
        ' to stay on screen
        Dim rightspace As Integer = -1
        Dim leftspace As Integer = -1
        TimerTooltip.Enabled = False

        ' With neither a hovered nor a selected node there is nothing to describe, so an existing
        ' window is hidden.
        If Me.TreeView1.SelectedNode Is Nothing AndAlso _actualNode Is Nothing Then
            If Not f2 Is Nothing Then
                ShowWindow(f2.Handle.ToInt32, 0)
                _qtvisible = False
            End If
            Exit Sub
        Else
            If f2 Is Nothing Then
                f2 = New treeTooltip
            End If

            Dim node As TreeNode
            If _actualNode Is Nothing Then
                node = Me.TreeView1.SelectedNode
            Else
                node = _actualNode
            End If

            Try
                'attempt at avoiding tooltip flickering
                ' if the mouse comes too close,
                ' the tooltip state seems to change and
                ' causes flickering if the mouse moves to
                ' quickly across nodes. the next line of code
                ' causes it to return now.
                If node.Text = "" Then
                    ShowWindow(f2.Handle.ToInt32, 0)
                    _qtvisible = False
                    Exit Sub
                End If

                ' The space left and right of the tree is measured on the virtual screen; for
                ' example, width 1920, tree at X 1500 and 300 wide leave 1500 on the left and 120
                ' on the right.
                Dim screenWidth As Integer = System.Windows.Forms.SystemInformation.VirtualScreen.Width
                Dim p As Point = Me.TreeView1.PointToScreen(New Point(Me.TreeView1.Left, Me.TreeView1.Top))
                leftspace = p.X
                rightspace = screenWidth - (p.X + Me.TreeView1.Width)
                smallScreen = (leftspace) > (rightspace)

                Dim point1 As New Point(0, node.Bounds.Top)

                'we compose the text to show
                Dim s As String = ""

                Dim tentry As TreeEntry = DirectCast(node.Tag, TreeEntry)
                ' A node without a Tag, such as a middle folder added by addnode, gets an empty
                ' entry here instead of throwing on the Select Case.
                If tentry Is Nothing Then tentry = New TreeEntry ' avoid null error

                Select Case tentry.Type
                    Case TreeEntry.EntryType.Folder
                        ' folder
                        If Not (tentry.Description = "") Then
                            s = EscapeMarkupText(tentry.Description)
                        Else
                            s = "<span style=""color: green;"">This container has no description.</span>"
                        End If

                    Case TreeEntry.EntryType.OneLiner
                        ' oneliner
                        Dim txtArr As String() = tentry.Content.Split("|"c)
                        Dim commandText As String = ""
                        Dim separator As String = ""
                        For Each line As String In txtArr
                            commandText &= separator & EscapeMarkupText(line)
                            separator = "|<br/>"
                        Next line

                        Dim shortcutText As String = ""
                        If tentry.Shortcut <> "" Then
                            shortcutText = "Shortcut: <b>" & EscapeMarkupText(tentry.Shortcut) & "</b><br/>"
                        End If

                        ' description
                        If Not (tentry.Description = "") Then
                            s = shortcutText & EscapeMarkupText(tentry.Description) & "<br/><span style=""font-family:Courier New;color:Green"">" & commandText & "</span>"
                        Else
                            ' no description
                            s = shortcutText & "One-Liner:<br/><span style=""font-family:Courier New;color:Green"">" & commandText & "</span>"
                        End If

                    Case TreeEntry.EntryType.Script
                        ' script (file)
                        Dim content As String = ""
                        Dim contentIndex As Integer = -1
                        Dim contentSignature As String = String.Empty
                        Dim warningblock As String = ""

                        ' For snippets Tags holds the author, so this warning appears whenever the
                        ' text ends with "*BLOCKED".
                        If tentry.Tags.EndsWith("*BLOCKED") Then
                            warningblock = "<br/><span style=""color:Red"">Script is blocked. Unblock using the Context Menu or Properties dialog.</span><br/>"
                        End If

                        Try
                            ' Content may name a file; if that file exists its text is shown,
                            ' otherwise Content itself is treated as the code.
                            If IO.File.Exists(tentry.Content) Then
                                content = My.Computer.FileSystem.ReadAllText(tentry.Content, System.Text.Encoding.Default).Trim
                            Else
                                content = tentry.Content.Trim
                            End If

                            'remove signature
                            contentIndex = content.ToLower().IndexOf("# SIG # Begin signature block".ToLower)
                            If contentIndex > 0 Then
                                content = content.Substring(0, contentIndex - 1)
                                contentSignature = "<br/><span style=""color:Blue"">File is digitally signed.</span>"
                            End If
                        Catch ex As System.Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try

                        content = RemoveBlankLines(content)
                        ' The preview is capped at 3000 characters plus "..." so a long script
                        ' cannot produce a huge window.
                        If content.Length > 3000 Then content = content.Substring(0, 3000) + "..."

                        Dim shortcutText As String = ""
                        If tentry.Shortcut <> "" Then
                            shortcutText = "Shortcut: <b>" & EscapeMarkupText(tentry.Shortcut) & "</b><br/>"
                        End If

                        ' description
                        If Not (tentry.Description = "") Then
                            ' description
                            s = warningblock & shortcutText & EscapeMarkupText(tentry.Description) & "<br/><span style=""color:DarkGray"">" & EscapeMarkupText(tentry.Origin) & "</span><br/><br/><span style=""font-family:Courier New;color:Green"">" & EscapeMarkupText(content) & "</span>" & contentSignature
                        Else
                            ' no description
                            s = warningblock & shortcutText & "External Script:" & "<br/><span style=""color:DarkGray"">" & EscapeMarkupText(tentry.Origin) & "</span><br/><br/><span style=""font-family:Courier New;color:Green"">" & EscapeMarkupText(content) & "</span>" & contentSignature
                        End If
                    Case TreeEntry.EntryType.EmbeddedScript
                        ' script is embedded
                        Dim contentIndex As Integer = -1
                        Dim content As String = tentry.Content.Trim
                        Dim warningblock As String = ""

                        If tentry.Tags.EndsWith("*BLOCKED") Then
                            warningblock = "<br/><span style=""color:Red"">Script is blocked. Unblock using the Context Menu or Properties dialog.</span><br/>"
                        End If

                        Try
                            'remove signature
                            contentIndex = content.ToLower().IndexOf("# SIG # Begin signature block".ToLower)
                            If contentIndex > 0 Then
                                content = content.Substring(0, contentIndex - 1)
                            End If
                        Catch ex As System.Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try

                        content = RemoveBlankLines(content)
                        If content.Length > 3000 Then content = content.Substring(0, 3000) + "..."

                        ' description
                        If Not (tentry.Description = "") Then
                            ' description
                            s = warningblock & EscapeMarkupText(tentry.Description) & "<br/><span style=""font-family:Courier New;color:Green"">" & EscapeMarkupText(content) & "</span>"
                        Else
                            ' no description
                            s = warningblock & "Embedded Script:" & "<br/><span style=""font-family:Courier New;color:Green"">" & EscapeMarkupText(content) & "</span>"
                        End If
                End Select

                ' The label may wrap to the wider side's space; above 2000 pixels it is held to
                ' 600. For example, 1500 stays 1500 and 2400 becomes 600.
                Dim maxw As Integer = Math.Max(rightspace, leftspace)
                If maxw > 2000 Then maxw = 600
                f2.MarkupLabel1.MaxWidth = maxw
                f2.MarkupLabel1.Text = s
                Dim sz As Size = f2.MarkupLabel1.GetPreferredSize

                ' The window goes left of the node only when it does not fit on the right and the
                ' left side is wider. Its right edge then ends 10 pixels before a point 30 pixels
                ' left of the node; otherwise it starts 15 pixels right of the label.
                If sz.Width > rightspace AndAlso leftspace > rightspace Then
                    point1.X += node.Bounds.Left - 30
                    point1 = Me.TreeView1.PointToScreen(point1)
                    FolderView.SetWindowPos(f2.Handle, IntPtr.Zero, point1.X - f2.MarkupLabel1.GetPreferredSize.Width - 10, point1.Y, f2.MarkupLabel1.GetPreferredSize.Width + 2, f2.MarkupLabel1.GetPreferredSize.Height, SWP_NOACTIVATE)
                Else
                    point1.X += node.Bounds.Right + 15
                    point1 = Me.TreeView1.PointToScreen(point1)
                    FolderView.SetWindowPos(f2.Handle, IntPtr.Zero, point1.X, point1.Y, f2.MarkupLabel1.GetPreferredSize.Width + 2, f2.MarkupLabel1.GetPreferredSize.Height, SWP_NOACTIVATE)
                End If
                ' SW_SHOWNA together with SWP_NOACTIVATE above keeps keyboard focus in the tree
                ' while the window shows.
                ShowWindow(f2.Handle.ToInt32, SW_SHOWNA)
                _qtvisible = True
            Catch ex As System.Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reloads the one node whose Origin equals the given file, for example after that snippet was
    ''' saved; a blank name does nothing.
    ''' </summary>
    Public Sub updateSnippetNode(ByVal file As String)
        Try
            If file = "" Then Exit Sub
            findnode(TreeView1.Nodes(_rootnodekey), file)
        Catch ex As System.Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Searches depth-first for the first child whose Origin equals testvalue exactly, case
    ''' included, then reloads that snippet and sets the node text to its Title. After a folder
    ''' rename UpdateLabel has lowercased descendant origins, so testvalue must match that case.
    ''' </summary>
    Public Sub findnode(anode As TreeNode, testvalue As String)
        Dim tnode As TreeNode
        Dim value As String
        Dim tentry As TreeEntry
        Dim fileInfo As FileInfo
        Dim snippet As CodeSnippet
        Dim description As String

        If Not anode Is Nothing Then
            For Each tnode In anode.Nodes
                tentry = DirectCast(tnode.Tag, TreeEntry)
                value = tentry.Origin
                ' Exit For ends only the current level's loop; a caller higher up keeps scanning
                ' its remaining siblings.
                If value = testvalue Then
                    'just update
                    tentry.Name = ""
                    tentry.Content = ""
                    tentry.Origin = ""
                    tentry.Description = ""

                    fileInfo = New FileInfo(value)

                    snippet = ActiproSoftware.SyntaxEditor.CodeSnippet.LoadFromXml(value, False)(0)
                    ' A matched node is always rebuilt as a Script entry from the file, whatever
                    ' it held before.
                    tentry.Type = TreeEntry.EntryType.Script
                    tentry.Origin = value

                    tentry.Content = snippet.CodeText
                    tentry.Modified = fileInfo.LastWriteTime
                    tentry.Created = fileInfo.CreationTime
                    tentry.Tags = snippet.Author

                    description = "Title : " & snippet.Title & vbCrLf & _
                    "Author : " & snippet.Author & vbCrLf & _
                    "Shortcut : " & snippet.Shortcut & vbCrLf & _
                    "File : " & Path.GetFileName(value) & vbCrLf & _
                    "Description : " & snippet.Description

                    If fileInfo.IsReadOnly Then
                        description += vbCrLf & "ReadOnly"
                    End If
                    tentry.Description = description

                    tnode.Tag = tentry
                    ' The node text follows the Title, the same way Addfile names snippet nodes.
                    tnode.Text = snippet.Title
                    Exit For
                Else
                    If tnode.Nodes.Count > 0 Then
                        ' Only nodes with children are searched further.
                        Me.findnode(tnode, testvalue)
                    End If
                End If
            Next
        End If

    End Sub ' findnode
End Class
