' Lets users rearrange a tree of script entries by drag and drop, add dropped .ps1 and .xml files,
' and right-click nodes to edit, delete, email or run them on a remote target. ItemDrag packs the
' dragged TreeNode and a text form of its content. DragOver reads the cursor zone on each move,
' draws a placeholder and records the planned move in _nodeToChange, _nodeInsertBefore,
' _nodeInsertAfter and _target. DragDrop then applies that plan, so the fields from the last
' DragOver decide every internal move. _curY and _curmode cache the last position and zone so
' unchanged moves skip redrawing, and every completed change ends in Save().
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Text
Imports System.IO
Imports PSP.Components.PlusHost
Imports System.Web

Partial Class TreeViewSelector
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "


#End Region

#Region " Members "

#End Region

#Region " Drag & Drop "

    ''' <summary>
    ''' Handles three kinds of drop: a file list, a node moved before or after a sibling (_target is
    ''' Nothing), or a node dropped into a folder (_target set). A file drop always returns before
    ''' any node-move logic runs.
    ''' </summary>
    Private Sub TreeView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragDrop

        If _readOnly Then Exit Sub
        ' File drops take priority; nodes are only moved when the data holds no file list.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim AllFiles() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())

            ' The import dialog is shown once per drop. res is declared inside the loop, so it is
            ' reset to Nothing (zero) for each file; a later .xml file matches none of Yes, No or
            ' Cancel and is raised as LoadNewPane.
            Dim bBusyWithDialog As Boolean = False
            Dim nodes As TreeNodeCollection = Nothing
            For Each droppedFile As String In AllFiles
                If droppedFile.ToLower.EndsWith(".xml") Then

                    Dim res As MsgBoxResult = Nothing
                    If bBusyWithDialog = False Then
                        res = dlgImportXMLTree.ShowDialog()
                        bBusyWithDialog = True
                    End If
                    ' No opens the file in place of the current tree, Yes merges it into the tree,
                    ' and Cancel leaves the handler before the final Save.
                    If res = MsgBoxResult.No Then
                        Open(droppedFile)
                        Save()
                    ElseIf res = MsgBoxResult.Yes Then
                        Merge(droppedFile)
                        Save()
                    ElseIf res = MsgBoxResult.Cancel Then
                        Exit Sub
                    Else
                        ' Reached for every .xml file after the first one, and also for the first
                        ' one when the dialog returns anything other than Yes, No or Cancel.
                        RaiseEvent LoadNewPane(droppedFile)
                    End If

                ElseIf droppedFile.ToLower.EndsWith(".ps1") Then
                    ' insertpos is reset to -1 for each file, but nodes is fixed by the first .ps1
                    ' file. For example, dropping two scripts onto a script at index 2 puts the
                    ' first at index 3 and appends the second to the end of that same list.
                    Dim insertpos As Integer = -1
                    If nodes Is Nothing Then
                        ' The drop point arrives in screen coordinates and must be converted to
                        ' client coordinates for HitTest.
                        Dim targetNode As TreeNode = TreeView1.HitTest(TreeView1.PointToClient(New Drawing.Point(e.X, e.Y))).Node
                        If targetNode Is Nothing Then
                            nodes = TreeView1.Nodes
                        Else
                            Dim nodeEntry As TreeEntry = targetNode.Tag
                            ' A folder target takes the new script as its last child. A script
                            ' target takes it as the next sibling.
                            If nodeEntry.Type = TreeEntry.EntryType.Folder Then
                                nodes = targetNode.Nodes
                            Else

                                insertpos = targetNode.Index
                                Dim parentNode As TreeNode = targetNode.Parent
                                If parentNode Is Nothing Then
                                    nodes = TreeView1.Nodes
                                Else
                                    nodes = parentNode.Nodes
                                End If
                            End If
                        End If
                    End If
                    Dim entr As New TreeEntry
                    entr.Content = droppedFile
                    entr.Type = TreeEntry.EntryType.Script
                    entr.Created = Now
                    entr.Modified = Now
                    entr.Name = System.IO.Path.GetFileNameWithoutExtension(droppedFile)
                    entr.Tags = ""
                    Dim nw As New TreeNode(entr.Name)
                    nw.Tag = entr

                    ' Image index 5 is the icon these new script nodes get. Other code tells
                    ' folders from scripts by ImageIndex 0.
                    nw.SelectedImageIndex = 5
                    nw.ImageIndex = 5
                    If insertpos = -1 Then
                        nodes.Add(nw)
                    Else
                        nodes.Insert(insertpos + 1, nw)
                    End If
                    TreeView1.SelectedNode = nw
                    nw.EnsureVisible()

                End If

            Next
            ' One save covers all files added in this drop.
            Save()
            Exit Sub

        End If

        If _meAllowDrop = True Then
            ' Repaints to clear the placeholder lines that DragOver drew.
            refreshme()

            If _target Is Nothing Then
                ' DragOver clears _nodeToChange when the hovered position would leave the order
                ' unchanged, so such a drop does nothing.
                If _nodeToChange Is Nothing Then Exit Sub
                If _nodeInsertAfter IsNot Nothing Then

                    ' A root-level folder (ImageIndex 0) may not move into a nested list.
                    If _nodeToChange.Parent Is Nothing And _nodeInsertAfter.Parent IsNot Nothing Then
                        If _nodeToChange.ImageIndex = 0 Then
                            e.Effect = DragDropEffects.None
                            Exit Sub
                        End If
                    End If
                    If _nodeInsertAfter.Parent IsNot Nothing Then
                        ' Rejects the move when the destination's parent has the same Text as the
                        ' moved node. The test compares labels, not node identity.
                        If _nodeInsertAfter.Parent.Text = _nodeToChange.Text Then
                            e.Effect = DragDropEffects.None
                            Exit Sub
                        End If
                    End If

                    ' The node is removed before the insert index is read, so the index already
                    ' reflects the removal. Siblings A, B, C with A dropped after C: removing A
                    ' leaves B(0), C(1), and inserting at 1 + 1 gives B, C, A.
                    _nodeToChange.Remove()
                    If _nodeInsertAfter.Parent Is Nothing Then
                        Me.TreeView1.Nodes.Insert(_nodeInsertAfter.Index + 1, _nodeToChange)
                        Save()
                    Else
                        _nodeInsertAfter.Parent.Nodes.Insert(_nodeInsertAfter.Index + 1, _nodeToChange)
                        Save()
                    End If
                    _nodeToChange.EnsureVisible()
                    TreeView1.SelectedNode = _nodeToChange
                ElseIf _nodeInsertBefore IsNot Nothing Then
                    ' Unlike the insert-after case, any root-level node is refused here, not just
                    ' folders.
                    If _nodeToChange.Parent Is Nothing And _nodeInsertBefore.Parent IsNot Nothing Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                    If _nodeInsertBefore.Parent IsNot Nothing Then
                        If _nodeInsertBefore.Parent.Text = _nodeToChange.Text Then
                            e.Effect = DragDropEffects.None
                            Exit Sub
                        End If
                    End If
                    _nodeToChange.Remove()
                    If _nodeInsertBefore.Parent Is Nothing Then
                        ' Inserting at the target's own index puts the moved node right before it,
                        ' using the index read after the removal.
                        Me.TreeView1.Nodes.Insert(_nodeInsertBefore.Index, _nodeToChange)
                        Save()
                    Else
                        _nodeInsertBefore.Parent.Nodes.Insert(_nodeInsertBefore.Index, _nodeToChange)
                        Save()
                    End If
                    _nodeToChange.EnsureVisible()
                    TreeView1.SelectedNode = _nodeToChange
                End If
                TreeView1.Refresh()
                ' Clearing the plan means a later drop with no fresh DragOver does nothing.
                _nodeToChange = Nothing
            Else
                ' Check for TreeNode file format.
                If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) = True Then
                    ' A TreeNode is being dragged and the target
                    ' of the drag is the new parent node.
                    Dim selPath As String = ""
                    Dim targetpath As String = ""
                    Dim n As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
                    ' The full path is captured before Remove, because the node's path changes
                    ' once it is re-parented.
                    selPath = n.FullPath
                    Try
                        n.Remove()
                        ' The node becomes the folder's last child. Dropping onto a non-folder is
                        ' stopped in DragOver, which never sets _target for those.
                        _target.Nodes.Add(n)
                        n.EnsureVisible()
                        targetpath = n.FullPath
                        TreeView1.SelectedNode = n

                        Dim db As DataSet = PSP.Components.CodeExpansion.Database.GetEditorDatabase
                        ' Finds editor rows keyed by "~" & FileName & the old path, as a prefix
                        ' match with the LIKE wildcard. Rows for nodes under a moved folder are
                        ' caught too. Single quotes are doubled so the filter expression stays
                        ' valid.
                        Dim _appKeywords() As DataRow = db.Tables.Item("Editor").Select("Document_Filename like '~" & (FileName & selPath).Replace("'", "''") & "*'")
                        If _appKeywords.Length > 0 Then
                            For Each row As DataRow In _appKeywords
                                Dim nwrow As DataRow = db.Tables.Item("Editor").NewRow
                                nwrow("Type") = row("Type")
                                ' Replace swaps every occurrence of the old path. Moving "Lib\A"
                                ' into "Tools" gives a new path "Tools\A", so a key ending in
                                ' "Lib\A\B" becomes "Tools\A\B".
                                nwrow("Document_Filename") = row.Item("Document_Filename").ToString.Replace(selPath, targetpath)
                                nwrow("StartOff") = row.Item("StartOff")
                                nwrow("Endoff") = row.Item("Endoff")
                                nwrow("ParseData") = row.Item("ParseData")
                                nwrow("Line") = row.Item("Line")
                                nwrow("Text") = row.Item("Text")
                                db.Tables.Item("Editor").Rows.Add(nwrow)
                                ' The Select result is a separate array, so removing rows from the
                                ' table while looping over it does not disturb the loop.
                                db.Tables.Item("Editor").Rows.Remove(row)
                            Next
                        End If


                        Save()

                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the first drag effect shown when the cursor enters the tree.
    ''' </summary>
    Private Sub TreeView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragEnter
        If _readOnly Then Exit Sub

        If _meAllowDrop = True Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If

        ' This test runs last, so its result is what DragEnter leaves: Copy for a file list and
        ' None for anything else. An internal node drag gets its Move effect from DragOver.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' Searches depth-first for endnode among the descendants of startnode. It only descends into
    ''' folders (ImageIndex 0), since other nodes are not expected to have children. DragOver uses
    ''' it to stop a folder from being dropped inside itself.
    ''' </summary>
    Private Function ContainsNode(ByVal startnode As TreeNode, ByVal endnode As TreeNode) As Boolean
        For Each nd As TreeNode In startnode.Nodes
            If nd Is endnode Then
                Return True
            Else
                If nd.ImageIndex = 0 Then
                    If ContainsNode(nd, endnode) Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Runs on every mouse move during a drag. It auto-expands hovered folders, picks a drop zone
    ''' and records the planned move for DragDrop.
    ''' </summary>
    Private Sub TreeView1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragOver
        If _readOnly Then Exit Sub

        ' The hovered node comes from the live cursor position rather than the event coordinates.
        Dim targetNode As TreeNode = TreeView1.GetNodeAt(TreeView1.PointToClient(Cursor.Position))


        If targetNode Is Nothing Then
            Exit Sub
        End If

        ' Hovering over a collapsed folder for at least a second expands it. The timer restarts
        ' when the hovered folder changes.
        If targetNode.ImageIndex = 0 Then
            If _currentFolderNode Is Nothing Then
                _currentFolderNode = targetNode
                _currentEnterTime = Now
            Else
                If targetNode.IsExpanded = False Then
                    ' Folders are compared by Index, so two folders at the same index under
                    ' different parents count as the same folder for the timer.
                    If _currentFolderNode.Index = targetNode.Index Then
                        If DateDiff(DateInterval.Second, _currentEnterTime, Now) >= 1 Then
                            targetNode.Expand()
                            _currentEnterTime = Now
                        End If
                    Else
                        _currentFolderNode = targetNode
                        _currentEnterTime = Now
                    End If
                End If
            End If
        End If

        ' A file list is accepted as a Copy when any entry ends in .xml or .ps1, matching the two
        ' types DragDrop handles. Otherwise it is refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim AllFiles() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
            For Each droppedFile As String In AllFiles
                If droppedFile.ToLower.EndsWith(".xml") Then
                    e.Effect = DragDropEffects.Copy
                    Exit Sub
                ElseIf droppedFile.ToLower.EndsWith(".ps1") Then
                    e.Effect = DragDropEffects.Copy
                    Exit Sub
                End If
            Next
            e.Effect = DragDropEffects.None
            Exit Sub

        End If

        If _meAllowDrop = True Then

            ' Reads the node that ItemDrag put in the data object under its type name. This is
            ' Nothing when the drag did not come from a tree node.
            Dim nodeMoving As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

            If targetNode IsNot Nothing AndAlso nodeMoving IsNot Nothing AndAlso targetNode IsNot nodeMoving Then
                If nodeMoving.ImageIndex = 0 Then
                    ' Dropping a folder onto one of its own descendants would detach the subtree
                    ' from the tree, so it is refused.
                    If ContainsNode(nodeMoving, targetNode) Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If

                End If

                Try
                    ' Identical Y values are skipped so the zone is not recomputed and redrawn
                    ' while the cursor is still.
                    If _curY = e.Y Then Exit Sub
                    _curY = e.Y
                    ' _target is cleared on each new position, so only the middle zone can leave a
                    ' folder as the drop target.
                    _target = Nothing
                    Dim nodePosition As String = ""
                    Try
                        ' nodePosition joins the node index with a zone letter, for example "3A".
                        ' _curmode stores the last value so a repeated zone returns early.
                        nodePosition = CType(targetNode.Index, String)
                    Catch ex As Exception
                        refreshme()
                    End Try
                    Dim pt As Point = TreeView1.PointToClient(New Point(e.X, e.Y))
                    ' The top quarter means "before" (A), the bottom quarter means "after" (B) and
                    ' the middle half means "into" (C). With Top 40 and Height 16, Y below 44 is
                    ' A, Y above 52 is B, and 44 to 52 is C.
                    If pt.Y < targetNode.Bounds.Top + (targetNode.Bounds.Height / 4) Then
                        nodePosition &= "A"
                        If _curmode = nodePosition Then Exit Sub
                        _curmode = nodePosition
                        TreeView1.Refresh()
                        ' Dropping before the node that already follows the dragged one would
                        ' leave the order unchanged, so that zone is refused and the plan cleared.
                        If targetNode.PrevNode IsNot nodeMoving Then
                            DrawLeafTopPlaceholders(targetNode)
                            e.Effect = DragDropEffects.Move
                            _nodeToChange = nodeMoving
                            _nodeInsertBefore = targetNode
                            _nodeInsertAfter = Nothing
                        Else
                            _nodeToChange = Nothing
                            RefreshTree()
                            e.Effect = DragDropEffects.None
                        End If

                    ElseIf pt.Y > targetNode.Bounds.Bottom - (targetNode.Bounds.Height / 4) Then
                        nodePosition &= "B"
                        If _curmode = nodePosition Then Exit Sub
                        _curmode = nodePosition
                        TreeView1.Refresh()
                        ' Mirrors the top-zone case: dropping after the node just before the
                        ' dragged one is a no-op.
                        If targetNode.NextNode IsNot nodeMoving Then
                            DrawLeafBottomPlaceholders(targetNode, targetNode)
                            e.Effect = DragDropEffects.Move
                            _nodeToChange = nodeMoving
                            _nodeInsertBefore = Nothing
                            _nodeInsertAfter = targetNode
                        Else
                            _nodeToChange = Nothing
                            RefreshTree()
                            e.Effect = DragDropEffects.None
                        End If

                    Else
                        ' Only folders accept the middle zone. Over a script the drop is refused.
                        If targetNode.ImageIndex > 0 Then
                            RefreshTree()
                            e.Effect = DragDropEffects.None
                            Exit Sub
                        End If
                        _target = targetNode
                        _nodeToChange = Nothing
                        nodePosition &= "C"
                        If _curmode = nodePosition Then Exit Sub
                        _curmode = nodePosition
                        DrawAddToFolderPlaceholder(targetNode)
                        e.Effect = DragDropEffects.Move

                    End If
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try
            Else
                ' Reached when no node is being dragged or the cursor is over the dragged node
                ' itself. The "outside" mode keeps the refresh to one per entry into this state.
                Dim nodePosition As String = "outside"
                If _curmode = nodePosition Then Exit Sub
                _curmode = nodePosition
                RefreshTree()
                e.Effect = DragDropEffects.None
            End If

        End If

    End Sub

    ''' <summary>
    ''' Repaints only while _refreshed is False and then sets it. Repeated calls in DragOver cost
    ''' one repaint until something clears the flag again.
    ''' </summary>
    Private Sub RefreshTree()
        If Not _refreshed Then
            TreeView1.Refresh()
            _refreshed = True
        End If
    End Sub

    ''' <summary>
    ''' Repaints the whole user control, including the tree, which clears the placeholders drawn on
    ''' it.
    ''' </summary>
    Private Sub refreshme()
        Refresh()
    End Sub

    ''' <summary>
    ''' Starts an internal drag carrying two formats. The TreeNode is stored under its type name for
    ''' DragOver and DragDrop, and a string is added for drop targets that take text.
    ''' </summary>
    Private Sub TreeView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeView1.ItemDrag
        If _readOnly Then Exit Sub

        Dim dt As New Windows.Forms.DataObject
        dt.SetData(e.Item)
        Try
            Dim te As TreeEntry = TryCast(CType(e.Item, TreeNode).Tag, TreeEntry)
            If te IsNot Nothing Then
                If te.Type = TreeEntry.EntryType.Script Then
                    Dim f As String = te.Content
                    ' Script paths with spaces are wrapped in single quotes unless already quoted,
                    ' so C:\My Scripts\a.ps1 is offered as 'C:\My Scripts\a.ps1'.
                    If f.Contains(" ") AndAlso Not f.StartsWith("'") AndAlso Not f.StartsWith("""") Then
                        f = "'" & f & "'"
                    End If
                    dt.SetData(DataFormats.StringFormat, True, f)
                Else
                    dt.SetData(DataFormats.StringFormat, True, te.Content)
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        ' Only Move is offered, which is the effect DragOver sets for valid positions.
        DoDragDrop(dt, DragDropEffects.Move)
    End Sub


#End Region

#Region " Expand, Collapse, Select and Unselect "


    ''' <summary>
    ''' On right-click, selects the clicked node first so the menu actions apply to it, then fits
    ''' the menu to that node.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)

        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.Node IsNot Nothing Then
                TreeView1.SelectedNode = e.Node
                ' Execute, email and remote execution are shown only for non-folder nodes
                ' (ImageIndex above 0).
                ExecuteLocalToolStripMenuItem.Visible = TreeView1.SelectedNode.ImageIndex > 0
                ToolStripMenuItemEmail.Visible = TreeView1.SelectedNode.ImageIndex > 0
                ExecuteRemoteToolStripMenuItem.Visible = TreeView1.SelectedNode.ImageIndex > 0
                ToolStripSeparator1.Visible = True
                RenameToolStripMenuItem.Visible = True
                DeleteToolStripMenuItem.Visible = True
                EditToolStripMenuItem.Visible = True
                ToolStripSeparator11.Visible = True
                ' A node with no children gets a disabled item. Otherwise the text offers the
                ' opposite of the current expanded state.
                If TreeView1.SelectedNode.Nodes.Count = 0 Then
                    ExpandToolStripMenuItem.Text = MENUITEM_COLLAPSE
                    ExpandToolStripMenuItem.Enabled = False
                Else
                    ExpandToolStripMenuItem.Enabled = True
                    If TreeView1.SelectedNode.IsExpanded = True Then
                        ExpandToolStripMenuItem.Text = MENUITEM_COLLAPSE
                    Else
                        ExpandToolStripMenuItem.Text = MENUITEM_EXPAND
                    End If
                End If
                HideTooltip()

                ContextMenuStrip1.Show(TreeView1, e.X, e.Y)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Only a folder's check change is passed on through SetCheckedState. Layout and painting are
    ''' held off until that finishes.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck
        If e.Node.ImageIndex = 0 Then
            TreeView1.SuspendLayout()
            TreeView1.BeginUpdate()
            ' Set the node's state.
            SetCheckedState(e.Node, e.Node.Checked)
            TreeView1.EndUpdate()
            TreeView1.ResumeLayout()
        End If
    End Sub

#End Region

#Region " Rename Node "

    ''' <summary>
    ''' Turns on label editing and sets _IsLabelEditMode as the edit starts.
    ''' </summary>
    Private Sub TreeView1_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit
        TreeView1.LabelEdit = True
        _IsLabelEditMode = True
    End Sub
    Private Sub OneLinerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub ScriptToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub ContainerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContainerToolStripMenuItem.Click
        AddFolder("")
    End Sub


#End Region

#Region " Edit Node "
    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        EditEntry()
    End Sub


#End Region

#Region " Delete Node "

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteEntry(True)
    End Sub

#End Region

#Region " Execute Node "

#Region " Local Execution "

    Private Sub ExecuteLocalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteLocalToolStripMenuItem.Click
        ExecuteCurrentNode(InsertMode.ConsoleExecute, False, True)
    End Sub

#End Region


    ''' <summary>
    ''' Sends the selected script's text through the configured SMTP provider. A missing server name
    ''' or a failed send raises eEmailSetting.
    ''' </summary>
    Public Sub EmailCurrentNode(ByVal mode As InsertMode, Optional ByVal trigger As Boolean = False)
        Try

            If GlobalVars.SMTPProvider.ServerName.Trim.Length = 0 Then
                DevComponents.DotNetBar.MessageBoxEx.Show("Email settings are not configured.", "Email Configuration", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                RaiseEvent eEmailSetting()
                Exit Sub
            End If

            ' Folders (ImageIndex 0) and an empty selection are ignored.
            If TreeView1.SelectedNode Is Nothing Then Exit Sub
            If TreeView1.SelectedNode.ImageIndex = 0 Then Exit Sub
            Dim content As String
            Dim entry As TreeEntry = CType(TreeView1.SelectedNode.Tag, TreeEntry)
            Dim extension As String
            ' Embedded scripts send their stored text. File-based scripts send the file's content
            ' instead.
            If entry.Type = TreeEntry.EntryType.EmbeddedScript Then
                ' ImageIndex 9 to 12 marks VBScript nodes, and every other index is treated as
                ' PowerShell. The choice is kept in extension only; the stored entry's Language
                ' is left as it is.
                Select Case TreeView1.SelectedNode.ImageIndex
                    Case 9, 10, 11, 12
                        extension = ".vbs"
                    Case Else
                        extension = ".ps1"

                End Select
                content = entry.Content.Trim
                Select Case extension
                    Case ".ps1", ""
                        ' The search is case-insensitive, and everything from the signature block
                        ' on is dropped, along with the one character before it. For "Get-Date" &
                        ' vbCrLf & the marker, the marker is at 10 and Substring(0, 9) keeps
                        ' "Get-Date" and the CR.
                        Dim intPosS As Integer = content.ToLower.IndexOf("# SIG # Begin signature block".ToLower)
                        If intPosS > 0 Then
                            content = content.Substring(0, intPosS - 1)
                        End If
                End Select
                If Not GlobalVars.SMTPProvider.SendScript(content) Then
                    RaiseEvent eEmailSetting()
                    Exit Sub
                End If
            Else
                Select Case TreeView1.SelectedNode.ImageIndex
                    Case 9, 10, 11, 12
                        extension = ".vbs"
                    Case Else
                        extension = ".ps1"
                End Select

                Dim item As String = entry.Content.Trim
                If entry.Type = TreeEntry.EntryType.Script Then

                    Dim FileContent As String = ""
                    Dim intPosS As Integer = -1
                    Try
                        ' A missing file leaves FileContent empty, so an empty body is sent. A
                        ' read error is logged and the same empty or partial text is sent.
                        If System.IO.File.Exists(item) Then
                            Dim objReader As StreamReader = Microsoft.VisualBasic.FileIO.FileSystem.OpenTextFileReader(item, System.Text.Encoding.UTF8)
                            FileContent = objReader.ReadToEnd
                            objReader.Close()
                        End If
                        intPosS = FileContent.ToLower.IndexOf("# SIG # Begin signature block".ToLower)
                        If intPosS > 0 Then
                            FileContent = FileContent.Substring(0, intPosS - 1)
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try

                    ' For script entries the stored path is replaced by the file's text. Other
                    ' entries send their Content as is.
                    item = FileContent

                End If
                If Not GlobalVars.SMTPProvider.SendScript(item) Then
                    RaiseEvent eEmailSetting()
                    Exit Sub
                End If

            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

#Region " Remote Execution "

    ''' <summary>
    ''' Builds an argument string from sInvokeCommandOption plus a -ScriptBlock or -FilePath part
    ''' and raises ExecuteStatement to run it. execMode is always ConsoleExecute.
    ''' </summary>
    Public Sub ExecuteRemoteCurrentNodeAPI(ByVal sInvokeCommandOption As String, ByVal bRunSilent As Boolean)
        Try
            Dim execMode As InsertMode = InsertMode.ConsoleExecute

            ' Check if debugger is running. If so, cancel it.
            If Not PSP.Components.PlusHost.main.debugControl Is Nothing Then
                ' Any running debug session is cancelled, then the method waits up to two seconds
                ' for the engine to leave Busy. DoEvents keeps the UI pumping during the wait.
                If PSP.Components.PlusHost.main.debugControl.isRunning Then PSP.Components.PlusHost.main.debugControl.cancelExecution()

                Dim dtCancel As DateTime = DateTime.Now.AddSeconds(2)
                While main.EngineState = main.EngineStateMode.Busy
                    Dim ts As TimeSpan = dtCancel.Subtract(DateTime.Now) : If ts.TotalSeconds < 0 Then Exit While
                    Application.DoEvents()
                End While
            End If

            If TreeView1.SelectedNode Is Nothing Then Exit Sub
            If TreeView1.SelectedNode.ImageIndex = 0 Then Exit Sub

            Dim nodePath As String = TreeView1.SelectedNode.FullPath
            Dim entry As TreeEntry = CType(TreeView1.SelectedNode.Tag, TreeEntry)
            Dim nodeIndex As Integer = TreeView1.SelectedNode.Index

            If entry.Type = TreeEntry.EntryType.EmbeddedScript AndAlso _
                                                                 entry.Language <> "" AndAlso _
                                                                 entry.Language <> ".ps1" AndAlso _
                                                                 entry.Language <> ".vbs" _
                Then
                ' Prompt to save embedded script as a file.

                If entry.Origin = "" OrElse Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(entry.Origin)) Then
                    ' Languages other than empty, .ps1 or .vbs can only run from a file. The user
                    ' is asked first when the entry has no Origin or its folder no longer exists.
                    Dim result As System.Windows.Forms.DialogResult = DevComponents.DotNetBar.MessageBoxEx.Show("In order to execute this type of script, it needs to be stored as external file." & vbCrLf & _
                                    "Would you like to save this script as external file now?", "Check out embedded script file?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = Windows.Forms.DialogResult.No Then Exit Sub
                End If
                If Not ExbedEntry() Then
                    DevComponents.DotNetBar.MessageBoxEx.Show("You cannot execute an embedded script file of type """ & entry.Language & """.", "Unable to execute embedded script", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Exit Sub
                End If

                ' Re-read from the selected node's Tag after ExbedEntry, so the branch below uses
                ' whatever entry the node holds now.
                entry = CType(TreeView1.SelectedNode.Tag, TreeEntry)
            End If
            If entry.Type = TreeEntry.EntryType.EmbeddedScript Then
                ' Unlike EmailCurrentNode, this writes the language chosen by image index back
                ' onto the stored entry.
                Select Case TreeView1.SelectedNode.ImageIndex
                    Case 9, 10, 11, 12
                        entry.Language = ".vbs"
                    Case Else
                        entry.Language = ".ps1"
                End Select

                Dim item As String = entry.Content.Trim

                Dim extension As String = entry.Language.ToLower
                Select Case extension
                    Case ".ps1", ""
                        ' Only PowerShell text is wrapped as a script block. VBScript text goes
                        ' through unwrapped.
                        item = "-ScriptBlock {" & item & "} "
                End Select


                ' The option string is joined with no separator, so it must end in a space.
                ' "-ComputerName srv1 " plus "Get-Process" gives "-ComputerName srv1 -ScriptBlock
                ' {Get-Process} ".
                item = sInvokeCommandOption & item

                ' Output goes to a grid view only when the setting is on and the runspace is not
                ' pushed. Quotes in the title are doubled, so Disk's becomes 'Disk''s'.
                If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseOutGridView) And Not GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed Then
                    item &= " | select * | out-gridview -title '" & entry.Name.Replace("'", "''") & "'"
                End If
                ' The tree's own TreeEntry Content is passed along. If TreeView1.Tag is not a
                ' TreeEntry, the property access throws and the catch logs it.
                RaiseEvent ExecuteStatement(item, bRunSilent, entry.Type, execMode, entry.Language, nodeIndex, TryCast(TreeView1.Tag, TreeEntry).Content, nodePath)
            Else
                Select Case TreeView1.SelectedNode.ImageIndex
                    Case 9, 10, 11, 12
                        entry.Language = ".vbs"
                    Case Else
                        entry.Language = ".ps1"
                End Select

                Dim item As String = entry.Content.Trim


                If entry.Type = TreeEntry.EntryType.Script Then
                    ' An unquoted path is single-quoted, with embedded quotes doubled. A path
                    ' that is already quoted only gets the prefix.
                    If Not item.StartsWith("'") AndAlso Not item.StartsWith("""") Then
                        ' An unquoted path is passed after -FilePath, followed by two spaces.
                        ' C:\Dev's\x.ps1 becomes -FilePath  'C:\Dev''s\x.ps1'.
                        item = "-FilePath  '" & item.Replace("'", "''") & "'"
                    ElseIf item.StartsWith("""") OrElse item.StartsWith("'") Then
                        item = "-FilePath  " & item
                    End If
                Else


                    ' Any non-script entry is run as an inline script block.
                    item = "-ScriptBlock {" & item & "} "

                End If

                item = sInvokeCommandOption & item

                If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseOutGridView) And Not GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed Then
                    item &= " | select * | out-gridview -title '" & entry.Name.Replace("'", "''") & "'"
                End If

                RaiseEvent ExecuteStatement(item, bRunSilent, entry.Type, execMode, entry.Language, nodeIndex, TryCast(TreeView1.Tag, TreeEntry).Content, nodePath)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub


#End Region

#End Region

End Class
