' Handles three interactions of the system explorer tree. It fills a folder node with child nodes
' built from PowerShell output just before the node expands, loads the tasks for a node when it is
' selected, and places a floating tooltip beside the active node when a timer fires. Expansion
' talks to the PowerShell session through _mainapp.ExecuteSilentWait: it sets bExecuteSilentWait
' before each call, then pumps messages until the flag clears. Shared state ties the handlers
' together. _runscriptfirsttime forces the startup script to run again after a failure or after
' the configuration dialog reloads the tree, child nodes carry a "Dynamic" type so later
' expansions skip them, and selection stores the node's path and key that the task lookup filters
' on.
Imports System.Management.Automation.Runspaces
Imports System.Management.Automation
Imports System.Threading
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports System.Collections.ObjectModel
Imports TracerX

Partial Public Class UserControlSystemExplorer
    Inherits System.Windows.Forms.UserControl

#Region "Show SystemExplorer"
    ''' <summary>
    ''' Expansion runs in phases. It skips folders that are already filled and makes sure the
    ''' startup script has succeeded, which applies to root nodes only. It then runs the folder
    ''' script with any parameters the user supplies, turns each returned object into a checked
    ''' child node, and sorts the new nodes. The tree, the run button, the task grid and the
    ''' configuration button stay disabled for the whole run and are re-enabled at the end.
    ''' </summary>
    Private Sub AdvTreeObject_BeforeExpand(sender As Object, e As DevComponents.AdvTree.AdvTreeNodeCancelEventArgs) Handles AdvTreeObject.BeforeExpand
        If GlobalVars.bExecuteWait = True Then Return
        GlobalVars.bExecuteSilentWait = False
        ' A child tagged with a "Dynamic" type means an earlier expansion already filled this
        ' folder. The handler then returns before disabling any controls, so the folder script is
        ' not run again.
        For i As Integer = e.Node.Nodes.Count - 1 To 0 Step -1
            Dim subnode As Node = e.Node.Nodes(i)

            Dim subnprop As SystemNodeProperties = TryCast(subnode.Tag, SystemNodeProperties)
            If subnprop._Type.ToLower.Contains("dynamic") = True Then
                Return
            End If
        Next
        'Check for empty nodes and populate before node is expanded.
        Me.Cursor = Cursors.AppStarting
        Me.AdvTreeObject.Enabled = False
        ButtonItemStopBatchRun.Enabled = True
        ButtonItemRun.Enabled = False
        DataGridViewXTask.Enabled = False
        ButtonItemConfiguration.Enabled = False
        Try
            RaiseEvent eUpdateStatus("Initializing...")

            If e.Node Is Nothing Then
                Me.Cursor = Cursors.Default
            Else
                Dim startupscript As String = TryCast(Me.AdvTreeObject.Tag, SystemExplorerProperties).StartupScript

                Dim okToContinue As Boolean = False

                ' The startup-script check guards only root nodes. A node that has a parent, or an
                ' empty startup script, goes straight to the folder script.
                If startupscript.Trim = "" Or e.Node.Parent Is Nothing = False Then okToContinue = True

                If okToContinue = False Then
                    Dim collat As Collection(Of PSObject) = Nothing

                    bExecuteSilentWait = True
                    ' The startup script is expected to leave $PSPSystemExplorerError holding
                    ' $true when it succeeds. A null result, a null first element or False is
                    ' treated as an error, and the script is run.
                    collat = _mainapp.ExecuteSilentWait("(Get-Variable -Name PSPSystemExplorerError).value")
                    Do While bExecuteSilentWait = True
                        Application.DoEvents()
                    Loop

                    Dim bError As Boolean = False
                    If collat Is Nothing = True Then
                        bError = True
                    ElseIf collat(0) Is Nothing = True Then
                        bError = True
                    Else
                        ' BaseObject is converted to Boolean implicitly. A value that cannot
                        ' convert raises an exception that the outer Catch logs, and the node is
                        ' not filled.
                        Dim bObjectBaseError As Boolean = collat(0).BaseObject
                        If bObjectBaseError = False Then bError = True
                    End If

                    ' The variable is reset to $false before the startup script runs, so a stale
                    ' True from an earlier run cannot pass the check that follows.
                    If bError = True Or _runscriptfirsttime = True Then
                        bExecuteSilentWait = True
                        isScriptExecuting = True
                        _runscriptfirsttime = True
                        ' currentRunningScript names the script now running and includes the
                        ' explorer name taken from the tree's tag.
                        currentRunningScript = "Startup Script Error [" & TryCast(Me.AdvTreeObject.Tag, SystemExplorerProperties).Name & "]"
                        _mainapp.ExecuteSilentWait("$PSPSystemExplorerError = $false")

                        Do While bExecuteSilentWait = True
                            Application.DoEvents()
                        Loop
                        isScriptExecuting = True
                        _mainapp.ExecuteSilentWait(startupscript)

                        Do While bExecuteSilentWait = True
                            Application.DoEvents()
                        Loop
                        ' After the script's wait loop, two more rounds of message pumping, each
                        ' with a 100 ms sleep, add about 200 ms before the flag is read again.
                        For i As Integer = 1 To 2
                            Application.DoEvents()
                            System.Threading.Thread.Sleep(100)
                        Next
                    End If

                    ' The flag is read again after the possible rerun, and its value becomes
                    ' okToContinue. A null result shows a warning and sets _runscriptfirsttime, so
                    ' the next root expansion runs the startup script again.
                    bExecuteSilentWait = True
                    collat = _mainapp.ExecuteSilentWait("(Get-Variable -Name PSPSystemExplorerError).value")
                    Do While bExecuteSilentWait = True
                        Application.DoEvents()
                    Loop
                    If collat Is Nothing = True Then
                        MessageBoxEx.Show(Me, "Startup script did not execute correctly", "Startup Script", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        _runscriptfirsttime = True
                    ElseIf collat(0) Is Nothing = True Then
                        MessageBoxEx.Show(Me, "Startup script did not execute correctly", "Startup Script", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        _runscriptfirsttime = True
                    Else
                        okToContinue = collat(0).BaseObject
                    End If

                End If

                If okToContinue = True Then
                    ' Success clears the rerun request. Later root expansions then only check the
                    ' flag and do not run the startup script again.
                    _runscriptfirsttime = False

                    Dim snp As SystemNodeProperties = TryCast(e.Node.Tag, SystemNodeProperties)
                    If snp IsNot Nothing Then

                        RaiseEvent eUpdateStatus("Getting " & e.Node.FullPath & " objects...")

                        ' The child count is taken before new nodes are added. New nodes are
                        ' inserted at index 0, so the growth in count later gives the length of
                        ' the new range at the front.
                        Dim oldnodecount As Object = e.Node.Nodes.Count
                        Dim pg = New PropertyGrid()

                        Try
                            snp._currentscript = ""
                            ' An empty folder script leaves the node with only its existing
                            ' children. _currentscript records the exact command sent: the plain
                            ' script, or the wrapped call with its arguments.
                            If snp.Script.Trim <> "" Then
                                currentRunningScript = "Folder Script Error [" & e.Node.FullPath & "]"
                                ' GetParam reads the parameters from the script text. When it
                                ' returns none, the script is sent as it is, without showing the
                                ' input dialog.
                                Dim varg As SystemParameterItemCollection = GetParam(snp.Script)
                                If varg.Count = 0 Then
                                    bExecuteSilentWait = True
                                    isScriptExecuting = True
                                    ' A Property containing "useapi" runs the script without
                                    ' capturing its output. Otherwise the output is assigned to
                                    ' $pstempobject so it can be read back after the run finishes.
                                    If snp.Property.ToLower.Contains("useapi") = True Then
                                        _mainapp.ExecuteSilentWait(snp.Script)
                                    Else
                                        _mainapp.ExecuteSilentWait("$pstempobject = " & snp.Script)
                                    End If

                                    snp._currentscript = snp.Script
                                Else
                                    Dim sparams As String = ""
                                    Dim sp As String = ""
                                    Dim puf As New FormSystemExplorerUserInput
                                    puf.setupProperty(varg)
                                    ' Cancelling the parameter dialog cancels the expansion. The
                                    ' controls are restored here because this Return skips the
                                    ' restore block at the end of the handler.
                                    If puf.ShowDialog = Windows.Forms.DialogResult.OK Then
                                        sparams = puf.Parameter
                                        puf.Dispose()
                                    Else
                                        puf.Dispose()
                                        e.Cancel = True
                                        ButtonItemStopBatchRun.Enabled = False
                                        Me.AdvTreeObject.Enabled = True
                                        ButtonItemRun.Enabled = True
                                        DataGridViewXTask.Enabled = True
                                        ButtonItemConfiguration.Enabled = True
                                        Me.Cursor = Cursors.Default
                                        Return
                                    End If

                                    ' In the parameter string, entries are separated by "|Z|" and
                                    ' fields by "|X|": the name is field 0, the type is field 1
                                    ' and the value is field 3. Entries with an empty value are
                                    ' left out. For example,
                                    ' "Count|X|int|X||X|5|Z|Name|X|string|X||X|srv1" becomes "
                                    ' -Count 5 -Name "srv1"".
                                    For Each spitem As String In sparams.Split(New String() {"|Z|"}, StringSplitOptions.RemoveEmptyEntries)
                                        Dim param() As String = spitem.Split(New String() {"|X|"}, StringSplitOptions.None)
                                        If param(3) <> "" Then
                                            Dim p2 As String = ""
                                            Select Case param(1).ToLower
                                                ' Numeric values pass unquoted. A boolean becomes
                                                ' $true only when its text is "true" in any case,
                                                ' and otherwise $false. Strings get double quotes
                                                ' and chars single quotes. Any other type passes raw
                                                ' with a trailing space.
                                                Case "integer", "int", "long", "decimal", "single", "double"
                                                    p2 = "-" & param(0).Trim & " " & param(3).ToString
                                                Case "boolean", "bool"
                                                    If param(3).ToString.ToLower = "true" Then
                                                        p2 = "-" & param(0).Trim & " $true"
                                                    Else
                                                        p2 = "-" & param(0).Trim & " $false"
                                                    End If
                                                Case "string"
                                                    p2 = "-" & param(0).Trim & " """ & param(3).ToString & """"
                                                Case "char"
                                                    p2 = "-" & param(0).Trim & " '" & param(3).ToString & "'"
                                                Case Else
                                                    p2 = "-" & param(0).Trim & " " & param(3).ToString & " "
                                            End Select

                                            If p2 <> "" Then
                                                sp &= " " & p2
                                            End If
                                        End If
                                    Next
                                    bExecuteSilentWait = True
                                    isScriptExecuting = True
                                    Dim ss As String = ""
                                    If snp.Property.ToLower.Contains("useapi") = True Then
                                        ' The script is wrapped in a script block and dot-sourced,
                                        ' so the built arguments bind to that block's parameters,
                                        ' for example ". {param($Count) ...}  -Count 5".
                                        ss = ". {" & snp.Script & "} " & sp
                                    Else
                                        ss = "$pstempobject = . {" & snp.Script & "} " & sp
                                    End If

                                    _mainapp.ExecuteSilentWait(ss)


                                    snp._currentscript = ss
                                End If

                                Do While bExecuteSilentWait = True
                                    Application.DoEvents()
                                Loop
                                For i As Integer = 1 To 2
                                    Application.DoEvents()
                                    System.Threading.Thread.Sleep(100)
                                Next

                                Dim coll As Collection(Of PSObject)
                                ' In "useapi" mode coll stays Nothing. That skips both node
                                ' creation and the missing-collection warning below.
                                If snp.Property.ToLower.Contains("useapi") = True Then
                                    coll = Nothing
                                Else
                                    bExecuteSilentWait = True
                                    coll = _mainapp.ExecuteSilentWait("(Get-Variable -Name pstempobject).value")
                                    Do While bExecuteSilentWait = True
                                        Application.DoEvents()
                                    Loop
                                End If

                                If coll Is Nothing Then
                                    If snp.Property.ToLower.Contains("useapi") = False Then
                                        MessageBoxEx.Show(Me, "A PowerShell object collection was not returned by the folder script. Please modify the folder script using the Plugin Configuration. See examples in My Computer plugin to help guide you." & vbCrLf & "Script :" & vbCrLf & snp.Script, "Script", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    End If
                                Else
                                    ' Each object is loaded into the hidden PropertyGrid created
                                    ' above, so its properties can be read as grid entries by
                                    ' label. An object for which GetAllGridEntries returns Nothing
                                    ' gets no node.
                                    For Each psobj As PSObject In coll
                                        Application.DoEvents()
                                        pg.SelectedObject = psobj
                                        Dim gc As GridItemCollection = GetAllGridEntries(pg)
                                        If gc IsNot Nothing Then
                                            ' With no Property, the node text is the object's
                                            ' ToString. Otherwise the text is the value of the
                                            ' grid entry whose label equals Property with brackets
                                            ' stripped, compared case-insensitively; for example,
                                            ' "[Name]" matches an entry labelled "name".
                                            If snp.Property = "" Then
                                                Dim newnode As New Node
                                                newnode.CheckBoxVisible = True
                                                newnode.CheckBoxThreeState = False
                                                ' ImageIndex 1 is the fallback icon when the folder
                                                ' defines no image of its own.
                                                If snp.Image Is Nothing Then
                                                    newnode.ImageIndex = 1
                                                Else
                                                    newnode.Image = snp.Image
                                                End If
                                                newnode.Text = psobj.ToString
                                                ' The "Dynamic" type is what the check at the top of
                                                ' this handler looks for. The tag also keeps the
                                                ' PowerShell object for the property grid and
                                                ' tooltip, plus the folder's key. Each new node
                                                ' copies the parent's check state and is inserted
                                                ' before the existing children.
                                                newnode.Tag = New SystemNodeProperties("Dynamic", psobj.ToString, psobj, snp.Key)
                                                newnode.Checked = e.Node.Checked
                                                e.Node.Nodes.Insert(0, newnode)
                                            Else
                                                Dim propnode As New Node
                                                propnode.CheckBoxVisible = True
                                                propnode.CheckBoxThreeState = False
                                                If snp.Image Is Nothing Then
                                                    propnode.ImageIndex = 1
                                                Else
                                                    propnode.Image = snp.Image
                                                End If
                                                Dim nodetext As String = ""
                                                Try
                                                    ' A lookup that fails ends in the Catch, which
                                                    ' reports the property as missing. The Exit For
                                                    ' there leaves the For Each over the objects, so the
                                                    ' remaining objects get no nodes.
                                                    For j As Integer = 0 To gc.Count
                                                        If snp.Property.Replace("[", "").Replace("]", "").ToLower.Trim = gc(j).Label.ToLower Then
                                                            nodetext = CStr(gc(j).Value)
                                                            Exit For
                                                        End If
                                                    Next
                                                Catch exProp As Exception
                                                    MessageBoxEx.Show(Me, "Property " & snp.Property & " is missing from results when '" & e.Node.Text & "' script was run.", "Plugin Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                    Exit For
                                                End Try
                                                propnode.Text = nodetext
                                                propnode.Tag = New SystemNodeProperties("Dynamic", nodetext, psobj, snp.Key)
                                                propnode.Checked = e.Node.Checked
                                                e.Node.Nodes.Insert(0, propnode)
                                            End If
                                        End If
                                    Next

                                    ' The collection is cleared and $pstempobject is removed, so
                                    ' the session no longer holds the objects once the nodes are
                                    ' built.
                                    If snp.Property.ToLower.Contains("useapi") = False Then
                                        coll.Clear()
                                        bExecuteSilentWait = True
                                        _mainapp.ExecuteSilentWait("Remove-Variable -Name pstempobject")
                                        Do While bExecuteSilentWait = True
                                            Application.DoEvents()
                                        Loop
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' Folder-script errors are only logged. The sort and the control
                            ' restore below still run, and any nodes added before the error are
                            ' kept.
                            CLog.WriteLog("Error connecting to management target: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try


                        ' For example, 3 existing children and 5 new ones give a Count of 8.
                        ' Sort(0, 5, ...) then orders only the five new nodes at the front and
                        ' leaves the existing children where they are.
                        If e.Node.Nodes.Count - oldnodecount > 0 Then
                            e.Node.Nodes.Sort(0, e.Node.Nodes.Count - oldnodecount, New SystemNodeSorter)
                        End If
                    End If
                End If
            End If
            RaiseEvent eUpdateStatus("") 'this first one is needed to clear the intial uninitialized text that appeared when a new user control is loaded
        Catch ex As Exception
            CLog.WriteLog("Error connecting to management target: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            RaiseEvent eUpdateStatus("")
        End Try
        ' This restore runs after both success and logged errors. Only the early "Dynamic" return
        ' and the dialog-cancel return bypass it.
        ButtonItemStopBatchRun.Enabled = False
        Me.AdvTreeObject.Enabled = True
        ButtonItemRun.Enabled = True
        DataGridViewXTask.Enabled = True
        ButtonItemConfiguration.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The selected node's path is passed to the configuration form only when its type contains
    ''' "static". A dynamic node, or no selection, passes an empty path.
    ''' </summary>
    Private Sub ConfigurationToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles ConfigurationToolStripMenuItem.Click
        'show configuration form
        Try
            Dim f As New FormSystemExplorerConfiguration
            f.xmlfilename = _curPath
            If Me.AdvTreeObject.SelectedIndex >= 0 Then
                If TryCast(Me.AdvTreeObject.SelectedNode.Tag, SystemNodeProperties)._Type.ToLower.Contains("static") Then
                    f.setup(Me._readOnly, "", Me.AdvTreeObject.SelectedNode.FullPath, _TasksDatabase)
                Else
                    f.setup(Me._readOnly, "", "", _TasksDatabase)
                End If
            Else
                f.setup(Me._readOnly, "", "", _TasksDatabase)
            End If

            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Setting _runscriptfirsttime makes the next root expansion run the startup script
                ' again even if $PSPSystemExplorerError is still True. The tree is then rebuilt
                ' from _curPath, which drops any nodes filled earlier, and the task grid is
                ' emptied.
                Me._runscriptfirsttime = True
                GlobalTreeView.DeserializeTreeViewRunSystem(Me.AdvTreeObject, Me._curPath)

                'clear tasklist
                DataGridViewXTask.Rows.Clear()
                RaiseEvent eUpdatePane(CType(Me.AdvTreeObject.Tag, SystemExplorerProperties), _curPath)

            End If
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Help is handled by whatever listens to ExecuteAction; this control only passes the code 1.
    ''' </summary>
    Private Sub ToolStripButtonHelp_Click(sender As Object, e As EventArgs) Handles ToolStripButtonHelp.Click
        'show help
        RaiseEvent ExecuteAction(1)
    End Sub


#End Region

#Region "Select Node"
    ''' <summary>
    ''' Selection publishes the node to GlobalVars._CurrentPluginNode and stores its full path and
    ''' key. The task filter below uses both values.
    ''' </summary>
    Private Sub AdvTreeObject_AfterNodeSelect(sender As Object, e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles AdvTreeObject.AfterNodeSelect
        Try
            HideTooltip()
            If e.Node Is Nothing Then Return
            GlobalVars._CurrentPluginNode = e.Node

            Dim snp As SystemNodeProperties = TryCast(e.Node.Tag, SystemNodeProperties)
            AdvTreeObject.SelectedNode = e.Node
            Me.currentfullpath = e.Node.FullPath
            Me.currentguid = snp.Key

            ' currentgc holds the grid entries of the node's object, read through a separate
            ' PropertyGrid. A node without an object clears both the main grid and currentgc.
            If snp._object Is Nothing Then
                PropertyGridMain.SelectedObject = Nothing
                currentgc = Nothing
            Else
                PropertyGridMain.SelectedObject = snp._object
                Dim pg = New PropertyGrid()
                pg.SelectedObject = snp._object
                currentgc = GetAllGridEntries(pg)
            End If

            'find tasks for this node
            Try
                Const TABLENAME1 = "Tasks"

                Dim tableTask As DataTable = _TasksDatabase.Tables(TABLENAME1)

                Dim foundRows() As DataRow
                ' Single quotes are doubled to form valid DataTable.Select literals; for example,
                ' a path O'Brien becomes 'O''Brien'. A task matches when either its Fullpath or
                ' its FolderGUID equals the node's value.
                Dim filter As String = "Fullpath = '" & Replace(currentfullpath, "'", "''") & "' OR FolderGUID = '" & Replace(currentguid, "'", "''") & "'"

                foundRows = tableTask.Select(filter)
                Dim r As Integer
                DataGridViewXTask.Rows.Clear()
                For Each drow As DataRow In foundRows
                    Dim t As New SystemTaskItem
                    t.Fullpath = drow("Fullpath").ToString
                    t.GUID = drow("GUID").ToString
                    t.Display = drow("Display").ToString
                    t.Description = drow("Description").ToString
                    t.Script = drow("Script").ToString
                    t.Parameter = drow("Parameter").ToString
                    t.FolderGUID = drow("FolderGUID").ToString
                    t.Confirm = drow("Confirm").ToString
                    t.Log = drow("Log").ToString


                    ' Grid columns are: 0 icon, 1 display name, 2 description, 3 GUID, 4 script, 5
                    ' folder GUID. The row Tag keeps the full SystemTaskItem, and the display
                    ' cell's tooltip shows the script.
                    r = DataGridViewXTask.Rows.Add()

                    TryCast(DataGridViewXTask.Rows(r).Cells(0), DataGridViewImageCell).Value = imageList1.Images(0)
                    DataGridViewXTask.Rows(r).Cells(1).Value = t.Display
                    DataGridViewXTask.Rows(r).Cells(2).Value = t.Description
                    DataGridViewXTask.Rows(r).Cells(3).Value = t.GUID
                    DataGridViewXTask.Rows(r).Cells(4).Value = t.Script
                    DataGridViewXTask.Rows(r).Cells(5).Value = t.FolderGUID
                    DataGridViewXTask.Rows(r).Tag = t
                    DataGridViewXTask.Rows(r).Cells(1).ToolTipText = t.Script
                    DataGridViewXTask.Update()
                Next
                DataGridViewXTask.Update()
                ' Rows are sorted by display name in ascending order, and the first row is
                ' selected whenever any task matched.
                DataGridViewXTask.Sort(Me.DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                If DataGridViewXTask.Rows.Count > 0 Then
                    DataGridViewXTask.Rows(0).Selected = True
                End If


            Catch ex As Exception
                CLog.WriteLog("Error saving task: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

        Catch ex As Exception
            CLog.WriteLog("Error saving task: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

    End Sub
#End Region

#Region "Tooltip"


    ''' <summary>
    ''' The tick acts once per timer start because the timer disables itself first. The node in
    ''' _actualNode takes precedence over the selected node, and the tooltip form f2 is created on
    ''' first use and then reused.
    ''' </summary>
    Private Sub TimerTooltip_Tick(sender As Object, e As EventArgs) Handles TimerTooltip.Tick

        Dim LeftOfScreen As Boolean = False
        Dim spaceRight As Integer = -1
        Dim spaceLeft As Integer = -1

        TimerTooltip.Enabled = False
        ' With no node to describe, the ShowWindow call paired with clearing _qtvisible dismisses
        ' the existing tooltip.
        If AdvTreeObject.SelectedNode Is Nothing AndAlso _actualNode Is Nothing Then
            If Not f2 Is Nothing Then
                ShowWindow(f2.Handle, 0)
                _qtvisible = False
            End If
            Return
        End If
        If f2 Is Nothing Then
            f2 = New treeTooltip()
        End If

        Dim activeNode As Node
        If _actualNode Is Nothing Then
            activeNode = AdvTreeObject.SelectedNode
        Else
            activeNode = _actualNode
        End If
        Try

            If activeNode.Text = "" Then
                ShowWindow(f2.Handle, 0)
                _qtvisible = False
                Return
            End If

            ' The tooltip side is chosen by comparing the screen space left of the tree with the
            ' space right of it. For example, a virtual width of 3840 with the tree at X 1000 and
            ' width 300 gives 1000 on the left and 2540 on the right.
            Dim screenWidth = System.Windows.Forms.SystemInformation.VirtualScreen.Width
            Dim treeLocation = AdvTreeObject.PointToScreen(New Drawing.Point(AdvTreeObject.Left, AdvTreeObject.Top))
            spaceLeft = treeLocation.X
            spaceRight = screenWidth - (treeLocation.X + AdvTreeObject.Width)
            LeftOfScreen = (spaceLeft > spaceRight)

            Dim sc As New Drawing.Point(0, activeNode.Bounds.Top)
            Dim txt As String = ""
            Dim snp As SystemNodeProperties = CType(activeNode.Tag, SystemNodeProperties)

            ' The tooltip markup shows name, key and description on separate lines. The script,
            ' escaped for markup, follows, then the object's ToString with each ";" turned into a
            ' line break, both in green monospaced spans.
            txt = snp.Name & "<br/>" & snp.Key & "<br/>" & snp.Description & "<br/>"
            If snp.Script Is Nothing = False Then
                txt &= "<br/><span style=""font-family:Courier New;color:Green"">" & ActiproSoftware.SyntaxEditor.IntelliPrompt.EscapeMarkupText(snp.Script) & "</span>"
            End If
            If snp._object Is Nothing = False Then
                txt &= "<br/><span style=""font-family:Courier New;color:Green"">" & snp._object.ToString().Replace(";", "<br/>") & "</span>"
            End If
            ' The label's maximum width is the larger free side, and anything above 2000 pixels is
            ' reset to 600. In the example above, 2540 becomes 600.
            Dim maxw As Integer = Math.Max(spaceRight, spaceLeft)
            If maxw > 2000 Then maxw = 600
            f2.MarkupLabel1.MaxWidth = maxw
            f2.MarkupLabel1.Text = txt
            Dim ss As Size = f2.MarkupLabel1.GetPreferredSize
            ' The tooltip goes left only when its preferred width exceeds the right-hand space and
            ' the left side is larger; otherwise it goes right even if it overflows. On the left
            ' it ends 10 pixels before a point 30 pixels left of the node's left edge. On the
            ' right it starts 15 pixels past the node's right edge.
            If ss.Width > spaceRight AndAlso spaceLeft > spaceRight Then
                'place to left
                sc.X += (activeNode.Bounds.Left - 30)
                sc = AdvTreeObject.PointToScreen(sc)

                SetWindowPos(f2.Handle, 0, sc.X - (f2.MarkupLabel1.GetPreferredSize.Width) - 10, sc.Y, f2.MarkupLabel1.GetPreferredSize.Width + 2, f2.MarkupLabel1.GetPreferredSize.Height, 16)
            Else
                'place to right
                sc.X += (activeNode.Bounds.Right + 15)
                sc = AdvTreeObject.PointToScreen(sc)
                SetWindowPos(f2.Handle, 0, sc.X, sc.Y, f2.MarkupLabel1.GetPreferredSize.Width + 2, f2.MarkupLabel1.GetPreferredSize.Height, 16)
            End If
            ' _qtvisible records that the tooltip is showing. An exception is only logged and
            ' leaves the earlier visibility state unchanged.
            ShowWindow(f2.Handle, 8)
            _qtvisible = True

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

    End Sub

#End Region


End Class
