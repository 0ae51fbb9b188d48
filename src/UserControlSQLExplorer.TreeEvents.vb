' Handles the events of the SQL object tree and its toolbar. Expanding a server node loads its
' children on demand: two PowerShell Get-ChildItem commands run through sqlrs, the handler pumps
' messages until sqlrs clears bExecuteSilentWaitSQL, and then it reads sqlrs._results. Selecting a
' node shows its object in the main property grid and refills the task grid from the "Tasks" table
' of _TasksDatabase. Several handlers hide the hover tooltip window f2. The connect handlers must
' import the sqlps module successfully, first through sqlrs and then through _mainapp, before
' connectServer or connectServers is called.
Imports TracerX
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports DevComponents.AdvTree

Partial Public Class UserControlSQLExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Loads a node's children the first time it is expanded. While the load runs, the tree, the
    ''' task grid and the configuration button are disabled and the stop button is enabled. Each
    ''' exit path restores these controls, and the shared block after End Try also restores them
    ''' when an exception has been caught.
    ''' </summary>
    Private Sub AdvTreeObject_BeforeExpand(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeCancelEventArgs) Handles AdvTreeObject.BeforeExpand
        ' While inprocessnode is True the expand goes ahead without loading anything and without
        ' disabling any controls.
        If inprocessnode = True Then Exit Sub

        Dim cmd As String
        Dim sState As String
        Dim typecollection As Collection(Of PSObject)
        Dim collectionn As Collection(Of PSObject)
        Dim sqls As String
        Dim pos, i As Integer
        Dim newnode As Node
        Dim sqlNodeProperties As SQLServerNodeProperties
        Dim psitem As PSObject
        Dim agentnewnodeproperty As SQLServerNodeProperties
        Dim sqlagentnode As Node
        Dim gridItems As GridItemCollection
        Dim pg As PropertyGrid

        Me.Cursor = Cursors.AppStarting
        AdvTreeObject.Enabled = False
        Me.ButtonItemStopBatchRun.Enabled = True

        DataGridViewXTask.Enabled = False
        ButtonItemConfiguration.Enabled = False

        Try

            RaiseEvent eUpdateStatus("Initializing...")

            ' Exit Try jumps to the shared block after End Try, which re-enables the controls.
            If e.Node Is Nothing Then
                Me.Cursor = Cursors.Default
                Exit Try
            End If
            ' Folder nodes load nothing here. Only nodes tagged with SQLServerNodeProperties are
            ' queried.
            If TypeOf (e.Node.Tag) Is SQLFolderNodeProperties Then
            Else
                sqlNodeProperties = TryCast(e.Node.Tag, SQLServerNodeProperties)
                ' A node that is neither connected nor holding an object cannot be listed, so the
                ' expand is cancelled. The controls are restored here because Exit Sub skips the
                ' shared block at the end.
                If sqlNodeProperties._connected = False AndAlso sqlNodeProperties._object Is Nothing Then
                    AdvTreeObject.ResumeLayout()
                    Me.ButtonItemStopBatchRun.Enabled = False
                    AdvTreeObject.Enabled = True
                    DataGridViewXTask.Enabled = True
                    ButtonItemConfiguration.Enabled = True
                    Me.Cursor = Cursors.Default
                    e.Cancel = True
                    Exit Sub
                Else
                    ' Children created by this method are tagged "Dynamic". If any existing child
                    ' has a type containing "dynamic", the node has already been loaded, so it is
                    ' not queried again. This means each node is loaded only once.
                    For pos = e.Node.Nodes.Count - 1 To 0 Step -1
                        newnode = e.Node.Nodes(pos)
                        If TryCast(newnode.Tag, SQLServerNodeProperties)._type.ToLower.Contains("dynamic") Then
                            AdvTreeObject.ResumeLayout()
                            Me.ButtonItemStopBatchRun.Enabled = False
                            AdvTreeObject.Enabled = True
                            DataGridViewXTask.Enabled = True
                            ButtonItemConfiguration.Enabled = True
                            Me.Cursor = Cursors.Default
                            Exit Sub
                        End If
                    Next

                    RaiseEvent eUpdateStatus("Getting " + e.Node.FullPath + " objects...")
                    sqls = ""

                    ' The -Force switch makes Get-ChildItem also return hidden items.
                    If Me.ForceToolStripMenuItem.Checked Then
                        sqls = " -Force "
                    Else
                        sqls = ""
                    End If
                    ' The path is escaped for a double-quoted PowerShell string. Backticks are
                    ' doubled first, so the backticks added by the later replacements are not
                    ' doubled again. For example, x$y"z becomes x`$y`"z. This first command
                    ' returns only the .NET type name of each child.
                    cmd = "Get-ChildItem """ + sqlNodeProperties.PSPath.Replace("`", "``").Replace("$", "`$").Replace("""", "`""") + """ " + sqls + " | % { $_.GetType().FullName }"
                    ' The flag is set before ExecuteCmd so that the wait loop below blocks until
                    ' sqlrs clears it when the command finishes.
                    isScriptExecuting = True
                    sqlrs.bExecuteSilentWaitSQL = True
                    sqlrs.ExecuteCmd(cmd, e.Node.Text, "", False)
                    sqlNodeProperties._currentscript = cmd
                    ' The loop pumps messages until the command signals completion. Two further
                    ' 100 ms pauses with DoEvents, about 200 ms in all, come before _results is
                    ' read.
                    While sqlrs.bExecuteSilentWaitSQL = True
                        Application.DoEvents()
                    End While
                    For i = 1 To 2
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)
                    Next

                    ' Only the first child's type name is kept in sState, and it is applied to
                    ' every child created below. An empty listing adds no children.
                    typecollection = sqlrs._results
                    If typecollection.Count > 0 Then
                        sState = typecollection(0).ToString
                        ' The second command lists the same path with the same escaping and -Force
                        ' setting, but returns the full objects with all their properties.
                        cmd = "Get-ChildItem """ + sqlNodeProperties.PSPath.Replace("`", "``").Replace("$", "`$").Replace("""", "`""") + """ " + sqls + " |Select *"
                        isScriptExecuting = True
                        sqlrs.bExecuteSilentWaitSQL = True
                        sqlrs.ExecuteCmd(cmd, e.Node.Text, "", False)
                        sqlNodeProperties._currentscript = cmd
                        While sqlrs.bExecuteSilentWaitSQL = True
                            Application.DoEvents()
                        End While
                        For i = 1 To 2
                            Application.DoEvents()
                            Threading.Thread.Sleep(100)
                        Next

                        ' A PropertyGrid that is never shown is given each PSObject, so that
                        ' GetAllGridEntries can expose its properties by name, such as
                        ' PSChildName.
                        pg = New PropertyGrid
                        collectionn = sqlrs._results
                        If Not collectionn Is Nothing Then
                            For Each psitem In collectionn
                                System.Windows.Forms.Application.DoEvents()

                                pg.SelectedObject = psitem
                                gridItems = GetAllGridEntries(pg)
                                If gridItems IsNot Nothing Then

                                    ' Each new child is tagged "Dynamic", which is what the
                                    ' already-loaded check above looks for. The child also
                                    ' inherits the parent's _root.
                                    agentnewnodeproperty = New SQLServerNodeProperties("Dynamic")
                                    sqlagentnode = New Node

                                    sqlagentnode.CheckBoxVisible = True
                                    sqlagentnode.CheckBoxThreeState = False

                                    agentnewnodeproperty._root = sqlNodeProperties._root
                                    Dim agentname As String
                                    agentname = ""
                                    agentname = gridItems.Item("PSChildName").Value
                                    agentnewnodeproperty.Name = agentname
                                    agentnewnodeproperty._objecttype = sState
                                    agentnewnodeproperty._object = psitem

                                    ' String children get their own key and image 0. For example,
                                    ' parent key SRV1 and child Databases give the key
                                    ' SRV1-Databases. Other objects keep the parent's key, use
                                    ' image 1 and copy the parent's check state. nodepath relies
                                    ' on image 0 to decide which node names to include.
                                    If sState = "System.String" Then
                                        agentnewnodeproperty.Key = sqlNodeProperties.Key + "-" + agentname
                                        sqlagentnode.ImageIndex = 0
                                    Else
                                        agentnewnodeproperty.Key = sqlNodeProperties.Key
                                        sqlagentnode.ImageIndex = 1
                                        sqlagentnode.Checked = e.Node.Checked
                                    End If

                                    ' The two parts are joined with exactly one backslash. For
                                    ' example, SQLSERVER:\SQL\ plus host and SQLSERVER:\SQL plus
                                    ' \host both give SQLSERVER:\SQL\host.
                                    If sqlNodeProperties.PSPath.EndsWith("\") = True Then
                                        agentnewnodeproperty.PSPath = sqlNodeProperties.PSPath & agentname
                                    Else
                                        agentnewnodeproperty.PSPath = sqlNodeProperties.PSPath & "\" & agentname
                                    End If
                                    sqlagentnode.Text = agentname

                                    sqlagentnode.Tag = agentnewnodeproperty
                                    ' The expand button is shown even though the child has no
                                    ' nodes yet, so the user can expand it and trigger this same
                                    ' loader for it.
                                    sqlagentnode.ExpandVisibility = eNodeExpandVisibility.Visible

                                    sqlagentnode.Expanded = False

                                    e.Node.Nodes.Add(sqlagentnode)

                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' The failure is logged and the status text is cleared. Execution then falls through
            ' to re-enable the controls.
            CLog.WriteLog("Error connecting to management target: " + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
            RaiseEvent eUpdateStatus("")
        End Try

        Me.ButtonItemStopBatchRun.Enabled = False
        AdvTreeObject.Enabled = True
        DataGridViewXTask.Enabled = True
        ButtonItemConfiguration.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds a path by recursion up to the root. The root contributes "Server". Each lower node
    ''' adds its Text only if its ImageIndex is 0, and no separators are inserted. For example,
    ''' root, then Databases (image 0), then master (image 1) gives ServerDatabases.
    ''' </summary>
    Public Function nodepath(node As Node) As String
        Dim result As String = ""
        Dim name As String = ""
        If node.Parent Is Nothing Then
            name = "Server"
        Else
            result = nodepath(node.Parent)
            If node.ImageIndex = 0 Then
                name = node.Text
            Else
                name = ""
            End If
        End If
        Return result & name
    End Function

    ''' <summary>
    ''' Shows the selected node's object in PropertyGridMain and rebuilds the task grid. For server
    ''' nodes it first sets currentobjectType, currentfullpath, currentguid and currentgc, which
    ''' other code reads. If no node is selected, the path-setting and refresh commands are
    ''' disabled.
    ''' </summary>
    Private Sub AdvTreeObject_AfterNodeSelect(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles AdvTreeObject.AfterNodeSelect

        Try
            Dim sqlNodeProperties As SQLServerNodeProperties
            Dim pg As PropertyGrid
            Dim filter As String
            Dim view As System.Data.DataTable
            Dim foundRows() As DataRow
            Dim tasknum As Integer
            Dim thisrowincollection As DataRow
            Dim newtask As SQLTaskItem
            Dim ex As Exception
            Dim table As System.Data.DataTable
            Dim rowincollection As DataRow
            Dim task As SQLTaskItem

            HideTooltip()

            If e.Node Is Nothing = False Then

                If TypeOf (e.Node.Tag) Is SQLServerNodeProperties Then
                    Me.SetPSPathToolStripMenuItem.Enabled = True
                    _CurrentSQLPluginNode = e.Node
                    sqlNodeProperties = TryCast(e.Node.Tag, SQLServerNodeProperties)
                    AdvTreeObject.SelectedNode = e.Node
                    currentobjectType = sqlNodeProperties._objecttype
                    currentfullpath = sqlNodeProperties.Key
                    ' Both currentfullpath and currentguid take the node's Key, so the task filter
                    ' below compares Fullpath and FolderGUID against the same value.
                    currentguid = sqlNodeProperties.Key

                    ' currentgc holds the grid entries of the node's object, or Nothing when the
                    ' node has no object.
                    If sqlNodeProperties._object Is Nothing Then
                        PropertyGridMain.SelectedObject = Nothing
                        currentgc = Nothing
                    Else
                        PropertyGridMain.SelectedObject = sqlNodeProperties._object
                        pg = New PropertyGrid
                        pg.SelectedObject = sqlNodeProperties._object
                        currentgc = GetAllGridEntries(pg)
                    End If
                    Try
                        view = _TasksDatabase.Tables("Tasks")

                        ' The filter keeps tasks bound to this key by Fullpath or FolderGUID, plus
                        ' tasks with an empty FolderGUID. Single quotes are doubled for the
                        ' DataTable.Select expression, so O'Neil becomes 'O''Neil'.
                        filter = "Fullpath = '" + Replace(currentfullpath, "'", "''") + "' OR FolderGUID = '" + Replace(currentguid, "'", "''") + "' OR FolderGUID = ''"
                        foundRows = view.Select(filter)
                        ' The grid is cleared first so that rows from the previous selection do
                        ' not remain.
                        Me.DataGridViewXTask.Rows.Clear()
                        For Each thisrowincollection In foundRows
                            newtask = New SQLTaskItem
                            newtask.FullPath = thisrowincollection.Item("Fullpath").ToString
                            newtask.GUID = thisrowincollection.Item("GUID").ToString
                            newtask.Display = thisrowincollection.Item("Display").ToString
                            newtask.Description = thisrowincollection.Item("Description").ToString
                            newtask.Script = thisrowincollection.Item("Script").ToString
                            newtask.Parameter = thisrowincollection.Item("Parameter").ToString
                            newtask.FolderGUID = thisrowincollection.Item("FolderGUID").ToString
                            newtask.Confirm = thisrowincollection.Item("Confirm").ToString
                            newtask.Log = thisrowincollection.Item("Log").ToString

                            ' The cells are filled as follows: 0 is the icon, 1 the display name
                            ' (its tooltip shows the script), 2 the description, 3 the GUID, 4 the
                            ' script and 5 the FolderGUID. Parameter, Confirm and Log have no
                            ' cells; they are reachable only through the SQLTaskItem stored in the
                            ' row's Tag.
                            tasknum = Me.DataGridViewXTask.Rows.Add
                            TryCast(Me.DataGridViewXTask.Rows(tasknum).Cells(0), DataGridViewImageCell).Value = ImageList1.Images(0)
                            Me.DataGridViewXTask.Rows(tasknum).Cells(1).Value = newtask.Display
                            Me.DataGridViewXTask.Rows(tasknum).Cells(2).Value = newtask.Description
                            Me.DataGridViewXTask.Rows(tasknum).Cells(3).Value = newtask.GUID
                            Me.DataGridViewXTask.Rows(tasknum).Cells(4).Value = newtask.Script
                            Me.DataGridViewXTask.Rows(tasknum).Cells(5).Value = newtask.FolderGUID
                            Me.DataGridViewXTask.Rows(tasknum).Tag = newtask
                            Me.DataGridViewXTask.Rows(tasknum).Cells(1).ToolTipText = newtask.Script
                            Me.DataGridViewXTask.Update()
                        Next
                        DataGridViewXTask.Update()

                        ' Rows are sorted by display name, and the first row is selected if there
                        ' is one.
                        DataGridViewXTask.Sort(DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                        If DataGridViewXTask.Rows.Count > 0 Then DataGridViewXTask.Rows(0).Selected = True


                    Catch ex
                        CLog.WriteLog("Error saving task: " + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
                    End Try

                Else
                    ' Nodes that are not server nodes show their Tag directly and list every task
                    ' in the table, unfiltered.
                    PropertyGridMain.SelectedObject = e.Node.Tag

                    Try
                        table = _TasksDatabase.Tables("Tasks")

                        DataGridViewXTask.Rows.Clear()
                        For Each rowincollection In table.Rows
                            task = New SQLTaskItem
                            task.FullPath = rowincollection.Item("Fullpath").ToString
                            task.GUID = rowincollection.Item("GUID").ToString
                            task.Display = rowincollection.Item("Display").ToString
                            task.Description = rowincollection.Item("Description").ToString
                            task.Script = rowincollection.Item("Script").ToString
                            task.Parameter = rowincollection.Item("Parameter").ToString
                            task.FolderGUID = rowincollection.Item("FolderGUID").ToString
                            task.Confirm = rowincollection.Item("Confirm").ToString
                            task.Log = rowincollection.Item("Log").ToString


                            tasknum = DataGridViewXTask.Rows.Add
                            TryCast(Me.DataGridViewXTask.Rows(tasknum).Cells(0), DataGridViewImageCell).Value = ImageList1.Images(0)
                            Me.DataGridViewXTask.Rows(tasknum).Cells(1).Value = task.Display
                            Me.DataGridViewXTask.Rows(tasknum).Cells(2).Value = task.Description
                            Me.DataGridViewXTask.Rows(tasknum).Cells(3).Value = task.GUID
                            Me.DataGridViewXTask.Rows(tasknum).Cells(4).Value = task.Script
                            Me.DataGridViewXTask.Rows(tasknum).Cells(5).Value = task.FolderGUID
                            Me.DataGridViewXTask.Rows(tasknum).Tag = task
                            Me.DataGridViewXTask.Rows(tasknum).Cells(1).ToolTipText = task.Script

                            DataGridViewXTask.Update()
                        Next
                        DataGridViewXTask.Update()

                        DataGridViewXTask.Sort(DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                        If DataGridViewXTask.Rows.Count > 0 Then DataGridViewXTask.Rows(0).Selected = True

                    Catch ex
                        CLog.WriteLog("Error saving task: " + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
                    End Try
                End If
            Else
                SetPSPathToolStripMenuItem.Enabled = False
                ButtonItemRefresh.Enabled = False
                RefreshToolStripMenuItem.Enabled = False

            End If
        Catch ex As Exception
            CLog.WriteLog("Error saving task: " + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)

        End Try

    End Sub

    Private Sub AdvTreeObject_NodeMouseHover(ByVal sender As Object, _
    ByVal e As DevComponents.AdvTree.TreeNodeMouseEventArgs) _
    Handles AdvTreeObject.NodeMouseHover
        refreshTooltip(e.Node)

    End Sub

    Private Sub AdvTreeObject_AfterCollapse(ByVal sender As Object, _
ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) _
Handles AdvTreeObject.AfterCollapse
        HideTooltip()

    End Sub

    ''' <summary>
    ''' DoEvents runs first so that the form receiving focus has become active before it is checked.
    ''' If focus moved to the form named TreeTooltip, the tooltip stays visible; otherwise it is
    ''' hidden.
    ''' </summary>
    Private Sub AdvTreeObject_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdvTreeObject.LostFocus
        Application.DoEvents()
        Dim actvfrm As String
        actvfrm = ""
        Try
            If Not Form.ActiveForm Is Nothing Then actvfrm = Form.ActiveForm.Name
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
        End Try
        If actvfrm = "TreeTooltip" Then
        Else
            HideTooltip()
        End If
    End Sub


    ''' <summary>
    ''' The tooltip stays while the pointer is over _actualNode. Moving onto any other node or onto
    ''' empty space hides it.
    ''' </summary>
    Private Sub AdvTreeObject_MouseMove(ByVal sender As Object, _
ByVal e As System.Windows.Forms.MouseEventArgs) _
Handles AdvTreeObject.MouseMove
        Dim hoverNode As Node
        hoverNode = AdvTreeObject.GetNodeAt(e.X, e.Y)
        If Not hoverNode Is Nothing And Not _actualNode Is Nothing Then
            If _actualNode.Equals(hoverNode) Then Exit Sub
        End If
        HideTooltip()
    End Sub

    Private Sub AdvTreeObject_AfterExpand(ByVal sender As Object, _
    ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles AdvTreeObject.AfterExpand
        HideTooltip()
    End Sub
    Private Sub AdvTreeObject_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdvTreeObject.Leave
        HideTooltip()
    End Sub

    ''' <summary>
    ''' If the pointer left the tree into the tooltip window's bounds, the tooltip is kept. The
    ''' edges count as inside, and both values are in screen coordinates. For example, with f2 at
    ''' (500,300) and size 200x100, a pointer at (650,350) keeps it.
    ''' </summary>
    Private Sub AdvTreeObject_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdvTreeObject.MouseLeave
        Dim messhape As Point
        Dim pos As Point
        pos = Control.MousePosition
        If f2 Is Nothing Then Exit Sub
        messhape = f2.Location

        If (pos.Y >= messhape.Y And pos.Y <= messhape.Y + f2.Height) AndAlso (pos.X >= messhape.X And pos.X <= messhape.X + f2.Width) Then
            Exit Sub
        End If
        HideTooltip()
    End Sub


    ''' <summary>
    ''' Clears the link-clicked flag and stops TimerTooltip. If f2 exists, it is hidden with
    ''' ShowWindow and SW_HIDE rather than closed, so the form instance remains, and _qtvisible is
    ''' set to False.
    ''' </summary>
    Public Sub HideTooltip()
        If Tooltipglobals.linkclicked = True Then
            Tooltipglobals.linkclicked = False
        End If
        TimerTooltip.Enabled = False
        If Not f2 Is Nothing Then
            ShowWindow(f2.Handle, SW_HIDE)
            _qtvisible = False
        End If
    End Sub


    ''' <summary>
    ''' The selection decides what is disconnected: with no selection, every top-level node; with a
    ''' folder selected, its children; otherwise, the selected node alone. Afterwards Connect is
    ''' enabled, Disconnect stays disabled, and the refresh commands are left disabled.
    ''' </summary>
    Private Sub ButtonItemDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemDisconnect.Click
        Dim sNode As Node
        Me.Cursor = Cursors.AppStarting
        ButtonItemConnect.Enabled = False
        ButtonItemDisconnect.Enabled = False
        ButtonItemConfiguration.Enabled = False
        AdvTreeObject.Enabled = False

        ButtonItemRefresh.Enabled = False
        RefreshToolStripMenuItem.Enabled = False
        Try

            If AdvTreeObject.Nodes.Count > 0 Then
                sNode = AdvTreeObject.SelectedNode
                If sNode Is Nothing Then
                    disconnectServers(AdvTreeObject.Nodes)
                ElseIf TypeOf (sNode.Tag) Is SQLFolderNodeProperties Then
                    disconnectServers(AdvTreeObject.SelectedNode.Nodes)
                Else
                    disconnectServer(sNode)
                End If
            End If

            ' The console is cleared after disconnecting, and also after an exception in the
            ' disconnect calls is caught.
            _mainapp.ExecuteStatement("CLS", True, TreeEntry.EntryType.EmbeddedScript, TreeViewSelector.InsertMode.ConsoleExecute, "ps1", 0, "", "")
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)

        End Try
        ButtonItemConfiguration.Enabled = True

        ButtonItemConnect.Enabled = True
        ButtonItemDisconnect.Enabled = False
        AdvTreeObject.Enabled = True

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The context-menu version disconnects only the selected node and does not change the toolbar
    ''' buttons.
    ''' </summary>
    Private Sub DisconnectServerToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisconnectServerToolStripMenuItem.Click
        Dim psl As Node
        Me.Cursor = Cursors.AppStarting
        AdvTreeObject.Enabled = False

        Try

            psl = AdvTreeObject.SelectedNode
            If psl Is Nothing Then
            Else
                disconnectServer(psl)
            End If
            _mainapp.ExecuteStatement("CLS", True, TreeEntry.EntryType.EmbeddedScript, TreeViewSelector.InsertMode.ConsoleExecute, "ps1", 0, "", "")

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)

        End Try

        AdvTreeObject.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Imports sqlps through sqlrs and stops if that import reports an error. It then imports sqlps
    ''' again through _mainapp and connects only the selected node.
    ''' </summary>
    Private Sub ConnectServerToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConnectServerToolStripMenuItem.Click
        Dim psl As Node
        Dim i As Integer
        Dim msg As String
        Me.Cursor = Cursors.AppStarting
        AdvTreeObject.Enabled = False
        Try
            sqlrs.bExecuteSilentWaitSQL = True
            ' _haserror is reset before the import so that an earlier failure does not abort this
            ' attempt. It is checked after the wait loop.
            sqlrs._haserror = False

            msg = "An error occurred that is preventing connection to SQL Server instance. " + vbNewLine + "{Error}" + vbNewLine + "SQL Explorer requires SQL Server Client tools including SQLPS PowerShell component to function properly. " + vbNewLine + "We recommend installing the latest SQL Server client tools including SQLPS before connecting to SQL Server instances."
            sqlrs.ExecuteCmd("Import-Module sqlps -DisableNameChecking ", "SQL Server Connection Failure", msg, True)
            While sqlrs.bExecuteSilentWaitSQL = True
                Application.DoEvents()
            End While
            For i = 1 To 2
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            Next
            If sqlrs._haserror = True Then
                AdvTreeObject.Enabled = True
                Me.Cursor = Cursors.Default

                Exit Sub
            End If

            ' The same import is then run through _mainapp.ExecuteSilentWait, waiting on
            ' bExecuteSilentWait in the same way, so the module is loaded there as well before
            ' connectServer runs.
            bExecuteSilentWait = True
            isScriptExecuting = True
            currentRunningScript = "Error Import-Modurle SQLPS"
            _mainapp.ExecuteSilentWait("Import-Module sqlps -DisableNameChecking ")
            While bExecuteSilentWait = True
                Application.DoEvents()
            End While
            For i = 1 To 2
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            Next


            psl = AdvTreeObject.SelectedNode
            If psl Is Nothing Then
            Else
                connectServer(psl)
            End If
            _mainapp.ExecuteStatement("CLS", True, TreeEntry.EntryType.EmbeddedScript, TreeViewSelector.InsertMode.ConsoleExecute, "ps1", 0, "", "")

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)

        End Try

        AdvTreeObject.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Follows the same two-step sqlps import as the context-menu connect, but with five 100 ms
    ''' pauses, about 500 ms, after each wait. The selection decides the scope in the same way as
    ''' the disconnect button. Connect stays disabled after both success and failure, and the
    ''' refresh commands stay disabled.
    ''' </summary>
    Private Sub ButtonItemConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemConnect.Click
        Dim psl As Node
        Dim i As Integer
        Dim msg As String

        Me.Cursor = Cursors.AppStarting
        ButtonItemConnect.Enabled = False

        ButtonItemConfiguration.Enabled = False
        AdvTreeObject.Enabled = False

        ButtonItemRefresh.Enabled = False
        RefreshToolStripMenuItem.Enabled = False


        Try
            sqlrs.bExecuteSilentWaitSQL = True
            sqlrs._haserror = False
            msg = "An error occurred that is preventing connection to SQL Server instance. " + vbNewLine + "{Error}" + vbNewLine + "SQL Explorer requires SQL Server Client tools including SQLPS PowerShell component to function properly. " + vbNewLine + "We recommend installing the latest SQL Server client tools including SQLPS before connecting to SQL Server instances."
            sqlrs.ExecuteCmd("Import-Module sqlps -DisableNameChecking ", "SQL Server Connection Failure", msg, True)
            While sqlrs.bExecuteSilentWaitSQL = True
                Application.DoEvents()
            End While

            For i = 1 To 5
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            Next

            ' On an import failure the handler exits before the second import and before any
            ' connection. The configuration button and the tree are re-enabled.
            If sqlrs._haserror = True Then
                ButtonItemConfiguration.Enabled = True

                ButtonItemConnect.Enabled = False
                AdvTreeObject.Enabled = True
                Me.Cursor = Cursors.Default

                Exit Sub
            End If

            bExecuteSilentWait = True
            isScriptExecuting = True
            currentRunningScript = "Error Import-Modurle SQLPS"
            _mainapp.ExecuteSilentWait("Import-Module sqlps -DisableNameChecking ")
            While bExecuteSilentWait = True
                Application.DoEvents()
            End While


            For i = 1 To 5
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            Next


            If AdvTreeObject.Nodes.Count > 0 Then
                psl = AdvTreeObject.SelectedNode
                If psl Is Nothing Then
                    connectServers(AdvTreeObject.Nodes)
                ElseIf TypeOf (psl.Tag) Is SQLFolderNodeProperties Then
                    connectServers(AdvTreeObject.SelectedNode.Nodes)
                Else
                    connectServer(psl)
                End If

            End If

            _mainapp.ExecuteStatement("CLS", True, TreeEntry.EntryType.EmbeddedScript, TreeViewSelector.InsertMode.ConsoleExecute, "ps1", 0, "", "")

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)

        End Try
        ButtonItemConfiguration.Enabled = True

        ButtonItemConnect.Enabled = False
        AdvTreeObject.Enabled = True


        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sends the command sl "path" to the host console, followed by a newline, using the same
    ''' escaping as the tree loader. If the node has no object, or its Tag is not
    ''' SQLServerNodeProperties so the resulting exception is logged, only a newline is sent. With
    ''' no selected node, the Exit Sub inside the Try means nothing is sent.
    ''' </summary>
    Private Sub SetPSPathToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetPSPathToolStripMenuItem.Click

        Dim cmdtoinsert As String

        cmdtoinsert = ""
        Try
            Dim node As Node
            node = Me.AdvTreeObject.SelectedNode
            If node Is Nothing Then Exit Sub

            If TryCast(node.Tag, SQLServerNodeProperties)._object Is Nothing = False Then
                Dim sqlNodeProperties As SQLServerNodeProperties

                sqlNodeProperties = TryCast(node.Tag, SQLServerNodeProperties)

                cmdtoinsert = "sl """ + sqlNodeProperties.PSPath.Replace("`", "``").Replace("$", "`$").Replace("""", "`""") + """"
            End If
        Catch ex As Exception
            CLog.WriteLog("Error inserting cmdlet statement: " + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)

        End Try
        PSP.Components.PlusHost.main._hostControl.SendText(cmdtoinsert & vbCrLf)

    End Sub

    Private Sub ToolStripButtonHelp_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonHelp.Click
        RaiseEvent ExecuteAction(1)
    End Sub

    ''' <summary>
    ''' The stop button is enabled only while BeforeExpand is loading children.
    ''' </summary>
    Private Sub ButtonItemStopBatchRun_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemStopBatchRun.Click
        StopBatchRun()
    End Sub

End Class
