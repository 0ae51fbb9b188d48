' Handles the file side of a system explorer control: it opens a tree file together with a
' companion ".bin" task database, resets the tree back to its static nodes, and saves both files
' under a new name. It also sets which context-menu items are enabled for the task grid and the
' tree. Open and SaveAs share _curPath and _curtaskfile, and the task file path is always built
' from the tree path by swapping its extension for ".bin". The _readOnly flag set through
' isReadOnly is read again when the task grid is clicked.
Imports PSP.FileOperations, PSP.PSPFindReplace, Datagram1.Datagram1
Imports System.IO
Imports PSP.Windows.Controls
Imports PSP.ISESteroids.RegionControl

Imports PSP.SqlScriptFormater
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.AdvTree

Partial Public Class UserControlSystemExplorer
    Inherits UserControl



#Region " Handles Designer "
#End Region

    ''' <summary>
    ''' Besides storing the flag, the setter switches the two add menu items at once; the edit and
    ''' delete items are set later, on each task-grid click, from the same _readOnly value.
    ''' </summary>
    Friend Property isReadOnly() As Boolean
        Get
            Return _readOnly
        End Get
        Set(ByVal value As Boolean)
            _readOnly = value
            If _readOnly Then
                AddNewToolStripMenuItem.Enabled = False
                AddCurrentScriptToolStripMenuItemToolStripMenuItem.Enabled = False
            Else
                AddNewToolStripMenuItem.Enabled = True
                AddCurrentScriptToolStripMenuItemToolStripMenuItem.Enabled = True
            End If
        End Set
    End Property

    Friend Sub Open(ByVal path As String)
        Try
            _curPath = path
            ' The task database sits next to the tree file, so "C:\x\sys.xml" gives
            ' "C:\x\sys.bin"; a path with no dot makes LastIndexOf return -1 and Substring throw,
            ' which the Catch logs after _curPath has already been replaced.
            _curtaskfile = path.Substring(0, path.LastIndexOf(".")) & ".bin"
            AdvTreeObject.PathSeparator = "\"

            ' Marks the freshly opened file so the next script run is treated as the first one.
            _runscriptfirsttime = True

            GlobalTreeView.DeserializeTreeViewRunSystem(AdvTreeObject, _curPath)
            LoadTasksDatabase(_curtaskfile)
            ' Task rows shown for the previous file are dropped, so the grid starts empty after a
            ' load.
            DataGridViewXTask.Rows.Clear()

        Catch ex As System.Exception
            CLog.WriteLog("Error :" & path & vbCrLf & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Prunes a subtree down to its static nodes: every child whose SystemNodeProperties._Type does
    ''' not contain "static" (case-insensitive) is removed, and the survivors are then pruned
    ''' recursively; the node passed in is never removed itself.
    ''' </summary>
    Private Sub cleanTreeNodes(ByVal snode As Node)
        Dim rows As Integer
        Try

            ' Walks backwards so a removal does not shift the indexes still to be visited, e.g.
            ' with children [A static, B dynamic, C static], index 2 keeps C, index 1 removes B,
            ' index 0 keeps A.
            For rows = snode.Nodes.Count - 1 To 0 Step -1
                Dim item = snode.Nodes(rows)
                ' A child whose Tag is not a SystemNodeProperties makes TryCast return Nothing and
                ' throw here; the Catch logs it and the rest of that subtree is left as it is.
                If TryCast(item.Tag, SystemNodeProperties)._Type.ToLower.Contains("static") = False Then
                    item.Remove()
                End If
            Next

            ' Runs only after the removal pass, so recursion visits surviving static nodes alone.
            For rows = 0 To snode.Nodes.Count - 1
                Dim itemNode = snode.Nodes(rows)
                If itemNode.Nodes.Count > 0 Then
                    cleanTreeNodes(snode.Nodes(rows))
                End If
            Next



        Catch ex As Exception
            CLog.WriteLog("Error inserting cmdlet statement: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Puts the explorer back into its idle state: it collapses and prunes every root tree, then
    ''' re-enables the run and edit controls and disables stop.
    ''' </summary>
    Friend Sub Reset()
        ' When called from a worker thread, the call is marshalled to the UI thread, because the
        ' tree and buttons may only be touched there.
        If Me.InvokeRequired Then
            Dim d As New _Reset(AddressOf Reset)
            Me.Invoke(d)
            Exit Sub
        End If
        For rows As Int32 = AdvTreeObject.Nodes.Count - 1 To 0 Step -1
            AdvTreeObject.Nodes.Item(rows).CollapseAll()
            cleanTreeNodes(AdvTreeObject.Nodes.Item(rows))
        Next
        ' Removing many nodes can leave the layout stale, so it is recalculated once after all
        ' roots are pruned.
        AdvTreeObject.RecalcLayout()

        ButtonItemStopBatchRun.Enabled = False
        ButtonItemRun.Enabled = True
        AdvTreeObject.Enabled = True
        DataGridViewXTask.Enabled = True
        ButtonItemConfiguration.Enabled = True
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns 0 when any explorer loaded in the main app's navigation pane has a FileName equal to
    ''' path (case-insensitive), otherwise 1; the scan also covers this control itself.
    ''' </summary>
    Public Function CheckDuplicateFile(ByVal path As String, ByVal showwarning As Boolean) As Integer
        For Each ctl As Control In GlobalVars._mainapp.SystemExplorer.NavigationPane1.Controls
            Try
                If ctl.Controls.Count > 0 Then
                    ' Only the first child of each pane control is checked; a child that is not a
                    ' UserControlSystemExplorer throws, is logged, and the scan moves on to the
                    ' next control.
                    Dim itemctrl = DirectCast(ctl.Controls.Item(0), UserControlSystemExplorer)
                    Dim explorerProps As SystemExplorerProperties = CType(itemctrl.AdvTreeObject.Tag, SystemExplorerProperties)
                    If itemctrl.FileName.ToLower = path.ToLower Then
                        If showwarning = True Then
                            DevComponents.DotNetBar.MessageBoxEx.Show(Me, "The System Explorer '" & explorerProps.Name & "' is already loaded.", "File Exists", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        Return 0
                    End If
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        Next

        Return 1

    End Function

    ''' <summary>
    ''' Asks for a new file name until the user picks one not held by a loaded explorer, then copies
    ''' both the tree file and its ".bin" task file there and points this control at the copies; it
    ''' returns True on success and False on cancel or any exception.
    ''' </summary>
    Friend Function SaveAs() As Boolean
        Dim path As String = ""
        Dim file As String = ""
        Try


            path = _curPath
            file = System.IO.Path.GetFileName(path)

            Dim saveflg As Object = False
            Do


                With SaveFileDialog1

                    Try
                        ' Without a current path the suggested name is the explorer's Name plus
                        ' ".xml".
                        If path = "" Then
                            .FileName = TryCast(AdvTreeObject.Tag, SystemExplorerProperties).Name & ".xml"
                        Else
                            .FileName = System.IO.Path.GetFileName(path)
                        End If
                    Catch ex As System.Exception
                        .FileName = TryCast(AdvTreeObject.Tag, SystemExplorerProperties).Name & ".xml"
                    End Try
                    Try
                        ' If the directory of the current path cannot be taken, the app's system
                        ' explorer folder is offered instead.
                        .InitialDirectory = System.IO.Path.GetDirectoryName(path)
                    Catch ex As System.Exception
                        .InitialDirectory = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.SystemExplorer)
                    End Try

                    .AddExtension = True
                    .Filter = "XML Document|*.xml"
                    .FilterIndex = 0
                    .DefaultExt = ".xml"
                    .OverwritePrompt = True


                End With

                Dim result As DialogResult = SaveFileDialog1.ShowDialog()
                If result = System.Windows.Forms.DialogResult.OK Then
                    path = SaveFileDialog1.FileName
                Else
                    ' Only Cancel ends the method; any other non-OK result keeps the previous path
                    ' and goes on to the duplicate check.
                    If result = System.Windows.Forms.DialogResult.Cancel Then
                        Return False
                    End If


                End If
                If path = "" Then
                    saveflg = False
                Else
                    ' The check runs silently so that this message, naming the chosen file, is
                    ' shown instead, and the loop asks again.
                    If CheckDuplicateFile(path, False) = 0 Then
                        DevComponents.DotNetBar.MessageBoxEx.Show(Me, """" & IO.Path.GetFileName(SaveFileDialog1.FileName) & """ is in use by the System Explorer.", "Save Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        saveflg = False
                    Else
                        saveflg = True
                    End If
                End If
            Loop While saveflg = False

            ' The file on disk at the old path is copied, not the tree in memory; overwrite
            ' confirmation was already handled by the dialog's OverwritePrompt.
            FileIO.FileSystem.CopyFile(_curPath, path, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)
            _curPath = path
            ' Same ".bin" derivation as in Open, so the two files stay paired under the new name.
            Dim tmppath = path.Substring(0, path.LastIndexOf(".")) & ".bin"
            FileIO.FileSystem.CopyFile(_curtaskfile, tmppath, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)
            _curtaskfile = tmppath

            Return True
        Catch ex As System.Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Prepares the task context menu before it is shown on MouseUp: it selects the clicked row,
    ''' then enables items from _readOnly, the selected tree node and the check boxes around it.
    ''' </summary>
    Private Sub DataGridViewXTask_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridViewXTask.MouseDown

        Dim ht As DataGridView.HitTestInfo
        Dim propparam As SystemParameterItemCollection


        ht = Me.DataGridViewXTask.HitTest(e.X, e.Y)

        If ht.RowIndex > -1 Then
            DataGridViewXTask.Rows(ht.RowIndex).Selected = True
            Dim de As SystemTaskItem = TryCast(DataGridViewXTask.Rows(ht.RowIndex).Tag, SystemTaskItem)
            If _readOnly = True Then
                EditInEditorToolStripMenuItem.Enabled = False
                DeleteToolStripMenuItem.Enabled = False
            Else
                EditInEditorToolStripMenuItem.Enabled = True
                DeleteToolStripMenuItem.Enabled = True
            End If
            PropertyToolStripMenuItem.Enabled = True
            ' A task cannot run while no node or a root node is selected.
            If AdvTreeObject.SelectedNode Is Nothing OrElse AdvTreeObject.SelectedNode.Parent Is Nothing Then
                ExecuteToolStripMenuItem.Enabled = False
            Else

                ' A parameter whose property is wrapped in brackets, such as "[Server]", marks a
                ' task that runs across several nodes.
                propparam = ParseProperty(de.Parameter)
                Dim multiplerflg As Boolean = False
                For Each item As SystemParameterItem In propparam
                    If item.sProperty.Trim.StartsWith("[") And item.sProperty.Trim.EndsWith("]") Then
                        multiplerflg = True
                    End If
                Next
                Dim parentnode As Node = AdvTreeObject.SelectedNode.Parent
                ' Execute starts disabled and is enabled only once a qualifying checked node is
                ' found.
                ExecuteToolStripMenuItem.Enabled = False
                ' A multi-node task needs at least one checked sibling of the selected node,
                ' meaning a checked child of its parent.
                If multiplerflg = True Then
                    If Not (parentnode Is Nothing) Then
                        For Each item As Node In parentnode.Nodes
                            If item.Checked = True Then
                                ExecuteToolStripMenuItem.Enabled = True
                                Exit Sub
                            End If
                        Next

                    End If
                Else

                    ' A single-node task is enabled when the parent itself is checked or, failing
                    ' that, when any of its children is checked.
                    If parentnode.Checked = True Then
                        ExecuteToolStripMenuItem.Enabled = True
                    Else
                        If Not (parentnode Is Nothing) Then
                            For Each item As Node In parentnode.Nodes
                                If item.Checked = True Then
                                    ExecuteToolStripMenuItem.Enabled = True
                                    Exit For
                                End If
                            Next

                        End If

                    End If


                End If

            End If
        Else
            EditInEditorToolStripMenuItem.Enabled = False
            PropertyToolStripMenuItem.Enabled = False
            DeleteToolStripMenuItem.Enabled = False
            ExecuteToolStripMenuItem.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' MouseDown runs before this, so the menu opens with the enabled state set for the clicked
    ''' row; the screen position is converted to this control's coordinates.
    ''' </summary>
    Private Sub DataGridViewXTask_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridViewXTask.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim p As Point = Control.MousePosition
            p = Me.PointToClient(p)
            ContextMenuStripTask.Show(Me, p)
        End If
    End Sub

    ''' <summary>
    ''' Copies the parent node's checked state to each of its non-static children, while static
    ''' children keep their own state.
    ''' </summary>
    Private Sub AdvTreeObject_AfterCheck(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeCellEventArgs) Handles AdvTreeObject.AfterCheck
        AdvTreeObject.SuspendLayout()
        If e.Cell.Parent.Nodes.Count > 0 Then


            For Each item As Node In e.Cell.Parent.Nodes

                If TryCast(item.Tag, SystemNodeProperties)._Type.ToLower.Contains("static") = False Then
                    ' Only children whose state differs are assigned, so no check change is made
                    ' that does nothing.
                    If item.Checked <> e.Cell.Parent.Checked Then
                        item.Checked = e.Cell.Parent.Checked
                    End If
                End If
            Next

        End If
        AdvTreeObject.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Selects the pressed node and sets the tree menu to fit it. On a static node, both insert
    ''' items depend on the node having a script, and Refresh is enabled. On other nodes, the cmdlet
    ''' fragment item is enabled only when the script is empty, the select item always is, and
    ''' Refresh is disabled. With no node, the node-related items are disabled.
    ''' </summary>
    Private Sub AdvTreeObject_NodeMouseDown(ByVal sender As Object, ByVal e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles AdvTreeObject.NodeMouseDown
        Try
            HideTooltip()

            If Not (e.Node Is Nothing) Then
                CheckAllNodeToolStripMenuItem.Enabled = True
                ClearAllNodeToolStripMenuItem.Enabled = True
                ConfigurationToolStripMenuItem.Enabled = True
                AdvTreeObject.SelectedNode = e.Node
                If TryCast(AdvTreeObject.SelectedNode.Tag, SystemNodeProperties)._Type.ToLower.Contains("static") Then
                    If TryCast(e.Node.Tag, SystemNodeProperties).Script.Trim = "" Then
                        InsertCmdletFragmentToolStripMenuItem.Enabled = False
                        InsertSelectScripttToolStripMenuItem.Enabled = False

                    Else
                        InsertCmdletFragmentToolStripMenuItem.Enabled = True
                        InsertSelectScripttToolStripMenuItem.Enabled = True

                    End If
                    RefreshToolStripMenuItem.Enabled = True
                Else
                    If TryCast(e.Node.Tag, SystemNodeProperties).Script.Trim = "" Then
                        InsertCmdletFragmentToolStripMenuItem.Enabled = True
                        InsertSelectScripttToolStripMenuItem.Enabled = True
                    Else
                        InsertCmdletFragmentToolStripMenuItem.Enabled = False
                        InsertSelectScripttToolStripMenuItem.Enabled = True

                    End If
                    RefreshToolStripMenuItem.Enabled = False
                End If

            Else
                RefreshToolStripMenuItem.Enabled = False
                ConfigurationToolStripMenuItem.Enabled = False
                InsertSelectScripttToolStripMenuItem.Enabled = False
                InsertCmdletFragmentToolStripMenuItem.Enabled = False
                CheckAllNodeToolStripMenuItem.Enabled = False
                ClearAllNodeToolStripMenuItem.Enabled = False

            End If

        Catch ex As System.Exception
            CLog.WriteLog("Error saving task: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub
End Class
