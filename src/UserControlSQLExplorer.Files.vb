' Loads, saves and drives the SQL explorer's document, which is a tree stored in an XML file plus
' a task table stored in a ".bin" file with the same base name. Open deserializes the tree and
' loads the task table, and SaveAs copies both files to a new path after checking that no explorer
' in the navigation pane already has that path loaded. setupsqlrs starts the runspace on a
' background worker when none exists, opens the internal explorer file, and refills the task grid
' from the "Tasks" table. The task grid rows carry SQLTaskItem tags that the keyboard handler
' reads to delete or run tasks. A one-shot timer places a tooltip window next to the hovered or
' selected server node, on whichever side of the screen has more room. Several methods re-post
' themselves to the UI thread when called from another thread.
Imports DevComponents.AdvTree
Imports System.Data.SqlClient
Imports DevComponents.DotNetBar
Imports System.IO
Imports System.Xml
Imports TracerX
Imports System.Collections.ObjectModel
Imports System.Management.Automation.Language
Imports System.Management.Automation
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary

Imports DevComponents.DotNetBar.Controls

Partial Public Class UserControlSQLExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the UI to its idle state after a batch run and stops any work still running; every
    ''' error is only logged.
    ''' </summary>
    Sub StopBatchRun()
        Try
            If Me.InvokeRequired Then
                ' BeginInvoke queues the call and returns at once, so a worker thread calling this
                ' does not wait; the re-entered call runs on the UI thread, where InvokeRequired
                ' is False.
                Me.BeginInvoke(New _InvokeCall(AddressOf StopBatchRun))
                Return
            End If

            ButtonItemStopBatchRun.Enabled = False
            ButtonItemRefresh.Enabled = True

            DataGridViewXTask.Enabled = True
            ButtonItemConfiguration.Enabled = True
            AdvTreeObject.Enabled = True
            ' A pending silent SQL execute is cancelled only while it is flagged as waiting.
            If sqlrs.bExecuteSilentWaitSQL = True Then
                sqlrs.cancelExecute()
            End If
            ' Stopping is requested only while the global stop flag is still False, so
            ' StopExecution is not called when a stop is already flagged.
            If GlobalVars.bExecuteStop = False Then
                GlobalVars._mainapp.StopExecution()
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.Source & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Holds the XML path set by Open or by a successful SaveAs, and CheckDuplicateFile compares
    ''' against it.
    ''' </summary>
    Friend ReadOnly Property FileName() As String
        Get
            Return _curPath
        End Get
    End Property
    ''' <summary>
    ''' Setting True disables both add-task menu items and setting False enables them;
    ''' ProcessDialogKey also reads this flag to block the Delete key.
    ''' </summary>
    Friend Property isReadOnly() As Boolean
        Get
            Return _readOnly
        End Get
        Set(ByVal value As Boolean)
            _readOnly = value
            If _readOnly = True Then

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
            ' The task file is the XML path with everything from the last "." replaced by ".bin",
            ' so "C:\x\Explorer.xml" gives "C:\x\Explorer.bin"; a path with no "." makes Substring
            ' throw, which is logged after _curPath has already changed.
            _curtaskfile = path.Substring(0, path.LastIndexOf(".")) & ".bin"
            AdvTreeObject.PathSeparator = "\"
            _runscriptfirsttime = True
            ' Both connection buttons start disabled, and Connect is re-enabled only if the
            ' deserialized tree has at least one root node.
            ButtonItemConnect.Enabled = False
            ButtonItemDisconnect.Enabled = False
            GlobalTreeViewSQL.DeserializeTreeViewSQL(Me.AdvTreeObject, _curPath, True)
            If Me.AdvTreeObject.Nodes.Count > 0 Then ButtonItemConnect.Enabled = True
            LoadTasksDatabase(_curtaskfile)
            ' The grid is emptied here, and setupsqlrs rebuilds its rows from _TasksDatabase.
            DataGridViewXTask.Rows.Clear()

        Catch ex As Exception
            CLog.WriteLog("Error :" & path & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.Message & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.Source & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Unlike StopBatchRun, this uses Invoke, so a calling thread blocks until the tree is
    ''' collapsed and the controls are re-enabled.
    ''' </summary>
    Friend Sub Reset()
        If Me.InvokeRequired = True Then
            Me.Invoke(New _Reset(AddressOf Reset))
            Return
        End If
        For i As Integer = AdvTreeObject.Nodes.Count - 1 To 0 Step -1
            AdvTreeObject.Nodes(i).CollapseAll()
        Next
        AdvTreeObject.RecalcLayout()
        ButtonItemStopBatchRun.Enabled = False
        AdvTreeObject.Enabled = True
        DataGridViewXTask.Enabled = True
        ButtonItemConfiguration.Enabled = True
        Me.Cursor = Cursors.Default


    End Sub

    ''' <summary>
    ''' Returns 0 when any explorer hosted in the navigation pane, this one included, has the path
    ''' loaded, comparing lowercased strings, and returns 1 otherwise. A pane whose first child is
    ''' not this control type fails the assignment, and that error is logged while the scan moves on
    ''' to the next pane.
    ''' </summary>
    Public Function CheckDuplicateFile(ByVal path As String, ByVal showwarning As Boolean) As Integer
        ' Check to make sure file isn't already in use
        For Each mycontrol As Control In GlobalVars._mainapp.SystemExplorer.NavigationPane1.Controls

            Try
                If mycontrol.Controls.Count > 0 Then
                    Dim sqlnpc As UserControlSQLExplorer = mycontrol.Controls.Item(0)
                    Dim sqlobj As SQLExplorerProperties = sqlnpc.AdvTreeObject.Tag
                    If sqlnpc.FileName.ToLower = path.ToLower Then
                        If showwarning = True Then
                            MessageBoxEx.Show(Me, "The System Explorer '" & sqlobj.Name & "' is already loaded.", "File Exists", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                        Return 0
                    End If
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.Source & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.StackTrace)
            End Try
        Next
        Return 1

    End Function
    ''' <summary>
    ''' Keeps reshowing the save dialog until the user picks a path that no explorer has loaded,
    ''' returning False on Cancel. It then copies the task file and the XML to the new names and
    ''' switches both paths to them. An exception is logged and the function returns its default of
    ''' False.
    ''' </summary>
    Friend Function SaveAs() As Boolean
        Try
            Dim savefilename As String = ""
            Dim curfilename As String = ""
            savefilename = _curPath
            curfilename = Path.GetFileName(savefilename)


            Dim savetry As Object = False

            Do
                With SaveFileDialog1
                    Try
                        ' When there is no current path, or GetFileName throws, the suggested name
                        ' is the explorer's Name plus ".xml".
                        If savefilename = "" Then
                            .FileName = TryCast(AdvTreeObject.Tag, SQLExplorerProperties).Name & ".xml"
                        Else
                            .FileName = Path.GetFileName(savefilename)
                        End If
                    Catch ex As Exception
                        .FileName = TryCast(AdvTreeObject.Tag, SQLExplorerProperties).Name & ".xml"
                    End Try

                    Try
                        ' If GetDirectoryName throws on the current path, the dialog starts in the
                        ' application's SystemExplorer folder.
                        .InitialDirectory = Path.GetDirectoryName(savefilename)
                    Catch ex As Exception
                        .InitialDirectory = PSP.cGetFolder.GetAppFolder(PSP.PermissionCheck.PermissionChecker.FolderType.SystemExplorer)
                    End Try

                    .AddExtension = True
                    .Filter = "XML Document|*.xml"
                    .FilterIndex = 0
                    .DefaultExt = ".xml"
                    .OverwritePrompt = True

                    Dim myret As DialogResult = .ShowDialog

                    If myret = DialogResult.OK Then
                        savefilename = .FileName
                    ElseIf myret = DialogResult.Cancel Then
                        Return False
                    End If
                    '' Now check to see if file is opened by OTHER System Explorers.
                End With
                ' An empty name or a path that is already loaded keeps savetry False and loops
                ' back to the dialog; because this explorer is included in the check, choosing its
                ' own current file also shows the "in use" message.
                If savefilename = "" Then
                    savetry = False
                ElseIf CheckDuplicateFile(savefilename, False) = 0 Then
                    MessageBoxEx.Show(Me, """" & Path.GetFileName(SaveFileDialog1.FileName) & """" & " is in use by the System Explorer.", "Save Error", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    savetry = False

                Else
                    savetry = True
                End If

            Loop While savetry = False
            ' The same base-name rule as Open applies, so choosing "D:\new\Prod.xml" gives
            ' "D:\new\Prod.bin".
            Dim curbinfilename As String = savefilename.Substring(0, savefilename.LastIndexOf(".")) & ".bin"
            ' The copies run before the fields are reassigned, so an exception thrown by either
            ' copy is caught before _curtaskfile or _curPath changes.
            FileIO.FileSystem.CopyFile(_curtaskfile, curbinfilename, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)
            FileIO.FileSystem.CopyFile(_curPath, savefilename, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)

            _curtaskfile = curbinfilename
            _curPath = savefilename
            Return True
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.Source & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.StackTrace)
        End Try

    End Function

    ''' <summary>
    ''' Turns itself off on entry, so each enable from refreshTooltip produces one tooltip update. A
    ''' node passed to refreshTooltip takes priority over the tree selection. With neither present,
    ''' the existing window is hidden, and only nodes tagged SQLServerNodeProperties get a tooltip.
    ''' </summary>
    Private Sub TimerTooltip_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerTooltip.Tick
        Dim windowonleft As Boolean = False
        Dim leftposition As Integer = -1
        Dim rightposition As Integer = -1

        TimerTooltip.Enabled = False

        If AdvTreeObject.SelectedNode Is Nothing AndAlso _actualNode Is Nothing Then
            If Not f2 Is Nothing Then
                ShowWindow(CInt(f2.Handle), 0)
                _qtvisible = False
            End If
            Return
        End If
        If f2 Is Nothing Then
            ' The tooltip window is created on first use and then reused for every later node.
            f2 = New treeTooltip
        End If

        Dim selnode As Node
        If _actualNode Is Nothing Then
            selnode = AdvTreeObject.SelectedNode
        Else
            selnode = _actualNode
        End If
        Try


            If TypeOf selnode.Tag Is SQLServerNodeProperties Then
                ' Free screen space to the left and right of the tree decides the side. For
                ' example, a screen 1920 wide with panelpos 300 and a tree 400 wide gives left 300
                ' and right 1220, so the window goes on the right.
                Dim screenwidth As Integer = SystemInformation.VirtualScreen.Width
                Dim panelpos As Integer = AdvTreeObject.PointToScreen(New Point(AdvTreeObject.Left, AdvTreeObject.Top)).X
                leftposition = panelpos
                rightposition = screenwidth - (panelpos + AdvTreeObject.Width)
                windowonleft = leftposition > rightposition
                Dim pt As Point = New Point(0, selnode.Bounds.Top)
                Dim tempstring As String = ""
                Dim tsp As SQLServerNodeProperties = selnode.Tag
                ' Each line is joined with "<br/>" markup, and an object type of "System.String"
                ' is shown as "Container".
                tempstring = tsp.Name & "<br/>" & tsp.Key & "<br/>" & tsp.PSPath & "<br/>" & tsp._objecttype.Replace("System.String", "Container") & "<br/>"
                If Not tsp._object Is Nothing Then

                    ' When the node holds an object, its description and text are added in green
                    ' monospace, with every ";" in the object's text turned into a line break.
                    tempstring = tempstring & "<br/><span style=""font-family:Courier New;color:Green"">" & tsp.Description() & "<br/>" & tsp._object.ToString.Replace(";", "<br/>") & "</span>"
                End If

                ' The label is limited to the wider free side, but any value over 2000 drops to
                ' 600, so right 1220 allows 1220 while right 2500 allows 600.
                Dim maxwidth As Integer = Math.Max(rightposition, leftposition)
                If maxwidth > 2000 Then maxwidth = 600
                f2.MarkupLabel1.MaxWidth = maxwidth
                f2.MarkupLabel1.Text = tempstring
                Dim tsize As Size = f2.MarkupLabel1.GetPreferredSize
                ' The window goes to the left only when the text is wider than the right-hand
                ' space and the left side is larger. It is then placed at the node's left edge
                ' minus 30 and minus the text width plus 10. Otherwise it starts 15 pixels past
                ' the node's right edge.
                If tsize.Width > (rightposition) AndAlso leftposition > rightposition Then
                    pt.X += selnode.Bounds.Left - 30
                    pt = AdvTreeObject.PointToScreen(pt)
                    SetWindowPos(f2.Handle, New IntPtr(0), pt.X - f2.MarkupLabel1.GetPreferredSize.Width - 10, pt.Y, f2.MarkupLabel1.GetPreferredSize.Width + 2, f2.MarkupLabel1.GetPreferredSize.Height, 16)


                Else
                    pt.X += selnode.Bounds.Right + 15

                    pt = AdvTreeObject.PointToScreen(pt)
                    SetWindowPos(f2.Handle, New IntPtr(0), pt.X, pt.Y, f2.MarkupLabel1.GetPreferredSize.Width + 2, f2.MarkupLabel1.GetPreferredSize.Height, 16)

                End If

                ShowWindow(CInt(f2.Handle), 8)
                _qtvisible = True


            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.Source & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.StackTrace)

        End Try

    End Sub


    ''' <summary>
    ''' Strips trailing CRLF pairs first, then any lone CR or LF one character at a time. For
    ''' "a\r\n\r\n\n" the first loop does nothing, because the string ends "\n\n", and the second
    ''' loop strips down to "a".
    ''' </summary>
    Private Function RemoveBlankLines(ByVal text As String) As String
        Do While text.EndsWith(vbCrLf)

            Try
                text = text.Substring(0, text.Length - 2)
            Catch ex As Exception
                Exit Do
            End Try

        Loop
        Do While text.EndsWith(vbCr) OrElse text.EndsWith(vbLf)
            Try
                text = text.Substring(0, text.Length - 1)
            Catch ex As Exception
                Exit Do
            End Try

        Loop
        Return text
    End Function
    ''' <summary>
    ''' Hides the current tooltip, records the node that TimerTooltip_Tick will prefer over the tree
    ''' selection, and arms the timer to fire after 300 ms.
    ''' </summary>
    Public Sub refreshTooltip(ByVal node As Node)
        HideTooltip()
        _actualNode = node
        TimerTooltip.Interval = 300
        TimerTooltip.Enabled = True
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Select Case keyData
            ' In read-only mode the Delete key is not consumed and falls through to the base
            ' handler.
            Case Keys.Delete

                If Not isReadOnly() Then
                    deleteTask()

                    Return True
                End If
            ' Ctrl+Alt+E runs the selected task. If any of its parameters is bracketed, such as "
            ' [Server] ", it runs only when a checked node whose Key equals the task's FolderGUID
            ' holds a non-null object. Otherwise the key goes to the base handler and no task
            ' runs.
            Case Keys.Control Or Keys.Alt Or Keys.E

                If DataGridViewXTask.SelectedRows.Count > 0 Then
                    Dim taskitem As SQLTaskItem
                    taskitem = TryCast(DataGridViewXTask.SelectedRows(0).Tag, SQLTaskItem)


                    Dim params As SQLParameterItemCollection = ParseProperty(taskitem.Parameter)
                    Dim hasvariable As Boolean = False
                    For Each _param As SQLParameterItem In params
                        If _param.sProperty.Trim.StartsWith("[") And _param.sProperty.Trim.EndsWith("]") Then
                            hasvariable = True
                        End If
                    Next
                    If hasvariable Then
                        _CheckedNodes.Clear()
                        getcheckedNodes(AdvTreeObject.Nodes)

                        For Each n As Node In _CheckedNodes
                            If TypeOf n.Tag Is SQLServerNodeProperties Then
                                Dim tp As SQLServerNodeProperties = TryCast(n.Tag, SQLServerNodeProperties)
                                If tp.Key = taskitem.FolderGUID AndAlso Not tp._object Is Nothing Then
                                    executeTask()
                                    Return True
                                End If
                            End If
                        Next
                    Else
                        executeTask()
                        Return True
                    End If
                End If
            Case Else

        End Select
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' Searches depth first, checking children before the node itself, and returns the first node
    ''' whose FullPath equals the given path, or Nothing. FullPath is built with the "\" separator
    ''' that Open sets.
    ''' </summary>
    Shared Function findnode(ByVal nodes As NodeCollection, ByVal nodeFullPath As String) As Node
        For Each _node As Node In nodes
            If _node.Nodes.Count > 0 Then
                Dim tempnode As Node = Nothing
                tempnode = findnode(_node.Nodes, nodeFullPath)
                If Not tempnode Is Nothing Then Return tempnode
            End If
            If _node.FullPath = nodeFullPath Then Return _node


        Next
        Return Nothing
    End Function

    Friend Sub ExpandNode()
        If Me.InvokeRequired = True Then
            Me.BeginInvoke(New _InvokeCall(AddressOf ExpandNode))
            Return
        End If

        ' Acts on whatever node is selected when the queued call finally runs on the UI thread.
        AdvTreeObject.SelectedNode.Expand()

    End Sub
    Friend Sub CollapseNode()
        If Me.InvokeRequired = True Then
            Me.BeginInvoke(New _InvokeCall(AddressOf CollapseNode))
            Return
        End If


        AdvTreeObject.SelectedNode.Collapse()

    End Sub

    ''' <summary>
    ''' Selects every row whose display column matches the name, ignoring case, without clearing
    ''' earlier selections; it throws when no row matches.
    ''' </summary>
    Public Sub selectSQLTaskItem(ByVal name As String)

        Dim taskadded As Boolean = False

        For Each r As DataGridViewRow In DataGridViewXTask.Rows
            If r.Cells.Item(1).Value.ToString.ToLower = name.ToLower Then
                r.Selected = True
                taskadded = True
            End If
        Next
        If Not taskadded Then
            Throw New Exception("Plugin tree entry task not found")
        End If

    End Sub
    Public Function ListTask(ByVal _Folderguid As String) As SQLTaskItem()
        Dim ti() As SQLTaskItem = Nothing
        Try
            ' Called from another thread (a script's pipeline), the lookup runs on the UI thread
            ' and its result is returned.
            If Me.InvokeRequired Then
                Return CType(Me.Invoke(New _ListTask(AddressOf ListTask), _Folderguid), SQLTaskItem())
            End If
            Dim sdr() As System.Data.DataRow = Nothing
            ' An empty GUID returns every task, while any other value is quoted with its single
            ' quotes doubled, so "ab'c" becomes "FolderGUID = 'ab''c'".
            If _Folderguid = "" Then
                sdr = _TasksDatabase.Tables("Tasks").Select()
            Else
                Dim expr As String
                expr = "FolderGUID = '" + _Folderguid.Replace("'", "''") + "'"

                sdr = _TasksDatabase.Tables("Tasks").Select(expr)
            End If
            ' When nothing matches or an error occurs, the result stays Nothing rather than an
            ' empty array.
            If sdr.Length > 0 Then


                ' ReDim Preserve on a Nothing array simply allocates one slot per matching row.
                ReDim Preserve ti(sdr.Length - 1)
                For x As Integer = 0 To sdr.Length - 1
                    ti(x) = New SQLTaskItem
                    ti(x).Confirm = sdr(x).Item("Confirm").ToString
                    ti(x).Description = sdr(x).Item("Description").ToString
                    ti(x).Display = sdr(x).Item("Display").ToString
                    ti(x).FolderGUID = sdr(x).Item("FolderGUID").ToString
                    ti(x).GUID = sdr(x).Item("GUID").ToString
                    ti(x).Script = sdr(x).Item("Script").ToString
                    ti(x).Log = sdr(x).Item("Log").ToString
                    ti(x).FullPath = sdr(x).Item("Fullpath").ToString
                    ti(x).Parameter = sdr(x).Item("Parameter").ToString
                Next
            End If

        Catch ex As Exception
            CLog.WriteLog("Error deleting task: " & ex.Message & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.Source & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.StackTrace)

        End Try
        Return ti
    End Function

    ''' <summary>
    ''' Prepares the control as the current SQL plugin: it starts the runspace, opens the internal
    ''' explorer file, sets the connect buttons, and rebuilds the task grid sorted by display name.
    ''' Errors while filling the grid are logged separately, so the earlier setup steps still stand.
    ''' </summary>
    Sub setupsqlrs()

        Try

            If sqlrs.runspaceSQL Is Nothing Then
                ' RunWorkerAsync runs setupRunspace on a worker thread, so this method carries on
                ' without waiting for the runspace.
                BackgroundWorker1.RunWorkerAsync()
            End If

            GlobalVars._CurrentSQLPlugin = Me

            Open(System.IO.Path.Combine(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.SystemExplorer), "Internal\SQLExplorer.XML"))

            PropertyGridMain.SelectedObject = Nothing

            ' Connect is enabled only when the tree yields a non-empty server list, while Refresh
            ' stays disabled in both branches.
            If Not GlobalTreeViewSQL.getserverlist(Me.AdvTreeObject.Nodes) = "" Then
                ButtonItemConnect.Enabled = True
                ButtonItemRefresh.Enabled = False
                RefreshToolStripMenuItem.Enabled = False

            Else
                ButtonItemConnect.Enabled = False
                ButtonItemRefresh.Enabled = False
                RefreshToolStripMenuItem.Enabled = False
            End If
            Try

                Dim taskstable As DataTable = _TasksDatabase.Tables("Tasks")

                Dim newrow As System.Data.DataRow

                Dim ti As SQLTaskItem
                Dim insertindex As Integer

                ' Grid columns 0 to 5 hold the icon, Display, Description, GUID, Script and
                ' FolderGUID. The row Tag keeps the SQLTaskItem that ProcessDialogKey reads, and
                ' the display cell's tooltip shows the script.
                DataGridViewXTask.Rows.Clear()
                For Each newrow In taskstable.Rows
                    ti = New SQLTaskItem
                    ti.FullPath = newrow.Item("Fullpath").ToString
                    ti.GUID = newrow.Item("GUID").ToString
                    ti.Display = newrow.Item("Display").ToString
                    ti.Description = newrow.Item("Description").ToString
                    ti.Script = newrow.Item("Script").ToString
                    ti.Parameter = newrow.Item("Parameter").ToString
                    ti.FolderGUID = newrow.Item("FolderGUID").ToString
                    ti.Confirm = newrow.Item("Confirm").ToString
                    ti.Log = newrow.Item("Log").ToString

                    insertindex = DataGridViewXTask.Rows.Add()

                    TryCast(DataGridViewXTask.Rows.Item(insertindex).Cells.Item(0), DataGridViewImageCell).Value = imageList1.Images(0)
                    DataGridViewXTask.Rows.Item(insertindex).Cells.Item(1).Value = ti.Display
                    DataGridViewXTask.Rows.Item(insertindex).Cells.Item(2).Value = ti.Description
                    DataGridViewXTask.Rows.Item(insertindex).Cells.Item(3).Value = ti.GUID
                    DataGridViewXTask.Rows.Item(insertindex).Cells.Item(4).Value = ti.Script
                    DataGridViewXTask.Rows.Item(insertindex).Cells.Item(5).Value = ti.FolderGUID
                    DataGridViewXTask.Rows.Item(insertindex).Tag = ti
                    DataGridViewXTask.Rows.Item(insertindex).Cells.Item(1).ToolTipText = ti.Script

                    DataGridViewXTask.Update()
                Next
                DataGridViewXTask.Update()
                ' After the ascending sort on the display column, row 0 is the first task
                ' alphabetically, and that row is selected.
                DataGridViewXTask.Sort(DataGridViewXTask.Columns.Item(1), System.ComponentModel.ListSortDirection.Ascending)
                If DataGridViewXTask.Rows.Count > 0 Then

                    DataGridViewXTask.Rows.Item(0).Selected = True
                End If
            Catch ex As Exception

                CLog.WriteLog("Error saving task: " & ex.Message & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.Source & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.StackTrace)

            End Try

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.Source & Global.Microsoft.VisualBasic.ControlChars.NewLine & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Runs on the worker's background thread, off the UI thread.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork


        sqlrs.setupRunspace()
    End Sub
End Class
