' Runs the task selected in the task grid as PowerShell script, either once or once per checked
' object under the selected tree node. It also edits a task's stored properties, inserts cmdlet
' text into the editor, stops a batch run, and exports or imports the task database as XML.
' executeTask locks the run controls, optionally asks for confirmation and writes a log header,
' then runs the task. Every RunScript call is bracketed by setting GlobalVars.bExecuteWait and
' spinning Application.DoEvents until the flag is cleared, so each step finishes before the next
' starts while the UI keeps responding. The property editor replaces the task's DataTable row,
' saves the database and rebuilds the grid, whose row Tags are what executeTask copies.
#Region "Imports"

Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports System.Windows.Forms
Imports System.IO
Imports System.Data
Imports System.Management.Automation
Imports System.Xml

#End Region


Partial Public Class UserControlSystemExplorer
    Inherits System.Windows.Forms.UserControl

    
#Region "Script Execution"

    ''' <summary>
    ''' Works on a copy of the selected row's SystemTaskItem, so parameter values typed into the
    ''' input dialog replace curTask.Parameter without altering the object stored in the grid row's
    ''' Tag.
    ''' </summary>
    Private Sub executeTask()
        ' The tree, the grid and the run and configuration buttons stay locked for the whole run
        ' so the selection cannot change between steps. Every early Exit Sub below restores these
        ' five states, and the code after the Try restores them after normal completion or a
        ' logged exception.
        ButtonItemStopBatchRun.Enabled = True
        ButtonItemRun.Enabled = False
        AdvTreeObject.Enabled = False
        DataGridViewXTask.Enabled = False
        ButtonItemConfiguration.Enabled = False

        Try
            ' With no selected row nothing runs, and control falls through to the code that
            ' re-enables the controls.
            If DataGridViewXTask.SelectedRows.Count > 0 Then
                Dim currentstate As String = ""
                Dim row As DataGridViewRow = DataGridViewXTask.SelectedRows(0)
                Dim curTask As New SystemTaskItem()
                curTask.Confirm = TryCast(row.Tag, SystemTaskItem).Confirm
                curTask.Description = TryCast(row.Tag, SystemTaskItem).Description
                curTask.Display = TryCast(row.Tag, SystemTaskItem).Display
                curTask.FolderGUID = TryCast(row.Tag, SystemTaskItem).FolderGUID
                curTask.Fullpath = TryCast(row.Tag, SystemTaskItem).Fullpath
                curTask.GUID = TryCast(row.Tag, SystemTaskItem).GUID
                curTask.Parameter = TryCast(row.Tag, SystemTaskItem).Parameter
                curTask.Script = TryCast(row.Tag, SystemTaskItem).Script
                curTask.Log = TryCast(row.Tag, SystemTaskItem).Log


                ' Confirm is a string flag, and only the text "false" in any letter case skips the
                ' question.
                If curTask.Confirm.ToLower <> "false" Then

                    ' MessageBoxEx renders <br/> as a line break. Answering No restores the
                    ' controls and leaves before any script runs.
                    If MessageBoxEx.Show(Me, "Are you sure you want to perform this action?<br/>Executing task " & curTask.Display & " on the selected objects in " & curTask.Fullpath & ".<br/><br/>Disable this message by unchecking 'Confirm before executing' in this task's configuration.", "Confirm before execution", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        ButtonItemStopBatchRun.Enabled = False
                        ButtonItemRun.Enabled = True
                        AdvTreeObject.Enabled = True
                        DataGridViewXTask.Enabled = True
                        ButtonItemConfiguration.Enabled = True
                        Exit Sub
                    End If
                End If
                Dim logFile As String = ""
                ' Log uses the same string rule as Confirm: anything but "false" turns logging on.
                If curTask.Log.ToLower <> "false" Then
                    ' When the runspace is not pushed, the log goes into the SystemExplorerLog
                    ' folder. When it is pushed, logFile is a bare file name with no folder, and
                    ' the log is then not opened afterwards.
                    If GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed = False Then

                        ' Spaces in the task name become underscores and the date and time parts
                        ' are not zero-padded. For example, a task "Get Disk" run in month 3, day
                        ' 5, at 9:07:03 gives a name ending Get_Disk_..._3_5_9_7_3.log.
                        logFile = Path.Combine(CType(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.SystemExplorerLog), String), curTask.Display.Replace(" ", "_") & "_" & Date.Now.Year & "_" & Date.Now.Month & "_" & Date.Now.Day & "_" & Date.Now.Hour & "_" & Date.Now.Minute & "_" & Date.Now.Second & ".log")
                    Else
                        logFile = curTask.Display.Replace(" ", "_") & "_" & Date.Now.Year & "_" & Date.Now.Month & "_" & Date.Now.Day & "_" & Date.Now.Hour & "_" & Date.Now.Minute & "_" & System.DateTime.Now.Second & ".log"

                    End If

                    ' The flag must be set before RunScript, because the loop below pumps messages
                    ' until it is cleared. This turns the script run into a blocking step without
                    ' freezing the form.
                    GlobalVars.bExecuteWait = True
                    Dim printStart As New SystemTaskItem()
                    ' Builds a PowerShell double-quoted string holding the header lines and
                    ' redirects it with > to the log, which creates or overwrites the file. Double
                    ' quotes in the name and description are doubled for that string, and single
                    ' quotes in the path are doubled for its single-quoted literal.
                    printStart.Script = """Task Name : " & curTask.Display.Replace("""", """""") & _
                    vbCrLf & "Task Start Time : " & Now.ToString & vbCrLf & "Task Description : " & curTask.Description.Replace("""", """""") & vbCrLf & """ > '" & logFile.Replace("'", "''") & "';"
                    printStart.Parameter = ""
                    RunScript(printStart, Nothing, "")
                    While (GlobalVars.bExecuteWait)
                        Application.DoEvents()
                    End While
                End If

                ' A node whose type contains "static" holds the objects as its children. Otherwise
                ' the selected node is treated as one of the objects, and its parent supplies the
                ' siblings to process.
                Dim curAdvTreeNode As Node
                If TryCast(AdvTreeObject.SelectedNode.Tag, SystemNodeProperties)._Type.ToLower.Contains("static") Then
                    curAdvTreeNode = AdvTreeObject.SelectedNode
                Else
                    curAdvTreeNode = AdvTreeObject.SelectedNode.Parent
                End If

                ' When hasbindparam reports binding in the trimmed parameter text, the task runs
                ' once per checked child node using that node's properties. Otherwise it runs once
                ' with no bound object.
                If hasbindparam(curTask.Parameter.Trim) Then
                    ' Resetting the stop flag keeps a stop from an earlier run from ending this
                    ' loop at once. The flag is checked before each checked object.
                    GlobalVars.bExecuteStop = False
                    Dim hasObjecttobind = False
                    ' Unbound parameters are asked for once, before the loop, so every object uses
                    ' the same entered values.
                    If hasunbindparam(curTask.Parameter.Trim) Then
                        Dim plist = ParseProperty(curTask.Parameter.Trim)
                        Dim InputWin As New FormSystemExplorerUserInput
                        InputWin.setupProperty(plist)
                        ' Cancelling the input dialog also resets the host's progress display
                        ' before restoring the controls.
                        If InputWin.ShowDialog <> DialogResult.OK Then
                            GlobalVars._mainapp.PlusHost1.PSPlusHost.ResetProgress()
                            ButtonItemStopBatchRun.Enabled = False
                            ButtonItemRun.Enabled = True
                            AdvTreeObject.Enabled = True
                            DataGridViewXTask.Enabled = True
                            ButtonItemConfiguration.Enabled = True
                            Exit Sub
                        End If
                        curTask.Parameter = InputWin.Parameter
                    End If


                    'Wildcard and binded parameter
                    If curAdvTreeNode IsNot Nothing Then
                        ' The first pass only counts checked children so a percentage can be
                        ' shown. For example, the 2nd of 4 checked nodes gives 2 / 4 * 100 = 50.
                        Dim checkedcount = 0
                        Dim executecount = 0

                        For Each onenode As Node In curAdvTreeNode.Nodes
                            If onenode.Checked Then
                                checkedcount += 1
                            End If
                        Next

                        For Each checknode As Node In curAdvTreeNode.Nodes
                            If checknode.Checked Then
                                hasObjecttobind = True
                                ' The stop flag is tested before each object starts. A script
                                ' already running is not interrupted by this check.
                                If GlobalVars.bExecuteStop Then Exit For
                                ' A throwaway PropertyGrid loaded with the node's object lets
                                ' GetAllGridEntries collect its grid items. RunScript receives
                                ' these items and reports failure when the bound properties cannot
                                ' be applied.
                                Dim tmpgrid As New System.Windows.Forms.PropertyGrid()
                                Dim tmpnodeproperty As SystemNodeProperties = TryCast(checknode.Tag, SystemNodeProperties)
                                If tmpnodeproperty IsNot Nothing Then
                                    tmpgrid.SelectedObject = tmpnodeproperty._object
                                    Dim getallitem As System.Windows.Forms.GridItemCollection = Nothing
                                    getallitem = GetAllGridEntries(tmpgrid)
                                    executecount += 1

                                    GlobalVars.bExecuteWait = True
                                    Dim ProgressScriptTask As New SystemTaskItem
                                    ' CType to Integer rounds rather than truncates. With 3
                                    ' checked nodes, the first gives 33.33 → 33 and the second
                                    ' 66.67 → 67.
                                    Dim perc As Integer = CType(executecount / checkedcount * 100, Integer)
                                    If logFile = "" Then
                                        ' The progress script writes the same Write-Progress
                                        ' record 100 times with a fixed percentage. With a log
                                        ' file, it also clears the host and names the file where
                                        ' output goes. Single quotes are doubled to suit
                                        ' PowerShell single-quoted strings.
                                        ProgressScriptTask.Script = "for ($i = 1; $i -lt 101; $i++ ) { write-progress -Activity 'Execution Task " & curTask.Display.Replace("'", "''") & "' -status '" & perc.ToString & "% Complete: " & checknode.Text.Replace("'", "''") & "' -percentcomplete " & perc.ToString & ";}"
                                    Else
                                        ProgressScriptTask.Script = "CLS;for ($i = 1; $i -lt 101; $i++ ) { write-progress  -Activity 'Execution Task " & curTask.Display.Replace("'", "''") & "' -CurrentOperation 'Task output sent to file: " & logFile.Replace("'", "''") & "' -status '" & perc.ToString & "% Complete: " & checknode.Text.Replace("'", "''") & "' -percentcomplete " & perc.ToString & ";}"

                                    End If
                                    ProgressScriptTask.Parameter = ""
                                    ' The current $ProgressPreference is saved and forced to
                                    ' Continue so the progress record is shown. It is restored
                                    ' right after RunScript is called, before the wait loop.
                                    PSP.Components.PlusHost.main._progresspreference = GlobalVars._mainapp.ExecuteSilentReturnString("$ProgressPreference")
                                    GlobalVars._mainapp.ExecuteSilent("$ProgressPreference=""Continue""")
                                    For i As Integer = 1 To 1
                                        Application.DoEvents()
                                        System.Threading.Thread.Sleep(100)
                                    Next
                                    RunScript(ProgressScriptTask, Nothing, "")
                                    GlobalVars._mainapp.ExecuteSilent("$ProgressPreference=""" & PSP.Components.PlusHost.main._progresspreference & """")
                                    While (GlobalVars.bExecuteWait)
                                        Application.DoEvents()

                                    End While
                                    ' About 300 ms of pauses, with messages pumped between sleeps,
                                    ' follow the progress script. Then the progress display is
                                    ' reset before the task itself runs.
                                    For i As Integer = 1 To 3
                                        Application.DoEvents()
                                        System.Threading.Thread.Sleep(100)
                                    Next

                                    GlobalVars._mainapp.PlusHost1.PSPlusHost.ResetProgress()
                                    GlobalVars.bExecuteWait = True

                                    ' False from RunScript means the bound properties could not be
                                    ' applied. The wait flag is cleared here because no wait loop
                                    ' follows, and the whole batch ends, leaving later checked
                                    ' objects unprocessed.
                                    If RunScript(curTask, getallitem, logFile) Then
                                        While (GlobalVars.bExecuteWait)
                                            Application.DoEvents()
                                        End While
                                        ' About 600 ms of pumped pauses follow each object before
                                        ' the next one starts.
                                        For i As Integer = 1 To 6
                                            Application.DoEvents()
                                            System.Threading.Thread.Sleep(100)
                                        Next
                                    Else
                                        MessageBoxEx.Show(Me, "Execution has been cancelled because property binding is invalid." & vbCrLf & "Please edit task configuration to correct the problem.", "Task Execution", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        GlobalVars.bExecuteWait = False
                                        ButtonItemStopBatchRun.Enabled = False
                                        ButtonItemRun.Enabled = True
                                        AdvTreeObject.Enabled = True
                                        DataGridViewXTask.Enabled = True
                                        ButtonItemConfiguration.Enabled = True
                                        Exit Sub
                                    End If
                                End If
                            End If

                        Next
                    End If

                Else
                    ' The no-binding path still collects any unbound parameters through the same
                    ' dialog, then runs the task once with no grid items.
                    If hasunbindparam(curTask.Parameter.Trim) Then
                        Dim plist = ParseProperty(curTask.Parameter.Trim)
                        Dim InputWin As New FormSystemExplorerUserInput
                        InputWin.setupProperty(plist)

                        If InputWin.ShowDialog <> DialogResult.OK Then
                            GlobalVars._mainapp.PlusHost1.PSPlusHost.ResetProgress()
                            ButtonItemStopBatchRun.Enabled = False
                            ButtonItemRun.Enabled = True
                            AdvTreeObject.Enabled = True
                            DataGridViewXTask.Enabled = True
                            ButtonItemConfiguration.Enabled = True
                            Exit Sub
                        End If
                        curTask.Parameter = InputWin.Parameter
                    End If
                    GlobalVars.bExecuteWait = True
                    RunScript(curTask, Nothing, logFile)
                    While (GlobalVars.bExecuteWait)
                        Application.DoEvents()

                    End While
                    For i As Integer = 1 To 6
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(100)
                    Next

                End If



                ' When a log was written, the code pauses about 500 ms, then a Write-Host reports
                ' where output went. The file is opened only when the runspace is not pushed,
                ' since only then does logFile hold a full local path.
                If logFile <> "" Then

                    For i As Integer = 1 To 5
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(100)
                    Next
                    GlobalVars.bExecuteWait = True
                    Dim printEnd As New SystemTaskItem()

                    printEnd.Script = "Write-Host ""Task output sent to file: '" & logFile & "'"""
                    If GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed = False Then
                        GlobalVars._mainapp.OpenFile(logFile)

                    End If

                    printEnd.Parameter = ""
                    RunScript(printEnd, Nothing, "")
                    While (GlobalVars.bExecuteWait)
                        Application.DoEvents()

                    End While
                End If
            End If
        Catch ex As Exception
            ' Exceptions are only logged. Execution continues to the restore code below, so the
            ' controls come back even after a failure.
            CLog.WriteLog("Error executing task: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try


        ButtonItemStopBatchRun.Enabled = False
        ButtonItemRun.Enabled = True
        AdvTreeObject.Enabled = True
        DataGridViewXTask.Enabled = True
        ButtonItemConfiguration.Enabled = True
        ' During application exit, the host's progress reset is skipped.
        If GlobalVars._isExiting Then Exit Sub
        GlobalVars._mainapp.PlusHost1.PSPlusHost.ResetProgress()

    End Sub

    Private Sub ExecuteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteToolStripMenuItem.Click
        executeTask()

    End Sub


    ''' <summary>
    ''' Looks the task up by GUID in the Tasks table rather than using the row's Tag, so the dialog
    ''' shows the stored values.
    ''' </summary>
    Private Sub PropertyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertyToolStripMenuItem.Click
        Try
            If DataGridViewXTask.SelectedRows.Count > 0 Then
                Dim selectedRow As DataGridViewRow = DataGridViewXTask.SelectedRows(0)
                Dim curTask As SystemTaskItem = TryCast(selectedRow.Tag, SystemTaskItem)
                Dim curGUID As Object = curTask.GUID
                Dim selectstring As String = "GUID = '" & curGUID & "'"
                Dim dt As DataTable = _TasksDatabase.Tables("Tasks")
                Dim currow = dt.Select(selectstring)

                If currow.Length > 0 Then
                    Dim plist = GetParam(currow(0)("Script"))
                    Dim Param = ParseProperty(currow(0)("Parameter"))
                    Dim NewTaskWin As New FormNewTask
                    ' The dialog receives the parsed parameter list along with currentgc and
                    ' _readOnly.
                    NewTaskWin.setupProperty(Param, currentgc, _readOnly)
                    NewTaskWin.Taskname = CType(currow(0)("Display"), String)
                    NewTaskWin.fullpath = CType(currow(0)("Fullpath"), String)
                    NewTaskWin.Description = CType(currow(0)("Description"), String)
                    NewTaskWin.Script = currow(0)("Script").ToString
                    NewTaskWin.Confirm = currow(0)("Confirm").ToString
                    NewTaskWin.Log = currow(0)("Log").ToString
                    NewTaskWin.Key = CType(currow(0)("FolderGUID"), String)


                    If NewTaskWin.ShowDialog = DialogResult.OK Then
                        ' The edit is stored as a new row with the same GUID and the original
                        ' Script, since the dialog's Script is not copied back. The old row is
                        ' then removed, and AcceptChanges commits both changes before the table is
                        ' saved to _curtaskfile.
                        Dim r As DataRow = _TasksDatabase.Tables("Tasks").NewRow()
                        r("Fullpath") = NewTaskWin.fullpath
                        r("GUID") = currow(0)("GUID")
                        r("Display") = NewTaskWin.Taskname
                        r("Description") = NewTaskWin.Description
                        r("Script") = currow(0)("Script")
                        r("Parameter") = NewTaskWin.Parameter
                        r("FolderGUID") = NewTaskWin.Key
                        r("Confirm") = NewTaskWin.Confirm
                        r("Log") = NewTaskWin.Log
                        _TasksDatabase.Tables("Tasks").Rows.Add(r)
                        _TasksDatabase.Tables("Tasks").Rows.Remove(currow(0))
                        _TasksDatabase.AcceptChanges()
                        SaveTasksDatabase(_curtaskfile)
                        ' The grid is rebuilt from rows in the current folder, matched by full
                        ' path or folder GUID. Single quotes are doubled to suit DataTable filter
                        ' syntax.
                        Dim selectstring2 As String = "Fullpath = '" & Replace(currentfullpath, "'", "''") & "' OR FolderGUID = '" & Replace(currentguid, "'", "''") & "'"
                        Dim retrow2() As DataRow = dt.Select(selectstring2)
                        DataGridViewXTask.Rows.Clear()
                        For Each row2 As DataRow In retrow2
                            Dim st2 As New SystemTaskItem()
                            st2.Fullpath = row2("Fullpath").ToString
                            st2.GUID = row2("GUID").ToString
                            st2.Display = row2("Display").ToString
                            st2.Description = row2("Description").ToString
                            st2.Script = row2("Script").ToString
                            st2.Parameter = row2("Parameter").ToString
                            st2.FolderGUID = row2("FolderGUID").ToString
                            st2.Confirm = row2("Confirm").ToString
                            st2.Log = row2("Log").ToString


                            ' Columns are 0 icon, 1 name, 2 description, 3 GUID, 4 script and 5
                            ' folder GUID. The Tag holds the SystemTaskItem that executeTask
                            ' copies.
                            Dim i As Integer = DataGridViewXTask.Rows.Add()
                            TryCast(DataGridViewXTask.Rows(i).Cells(0), DataGridViewImageCell).Value = imageList1.Images(0)
                            DataGridViewXTask.Rows(i).Cells(1).Value = st2.Display
                            DataGridViewXTask.Rows(i).Cells(2).Value = st2.Description
                            DataGridViewXTask.Rows(i).Cells(3).Value = st2.GUID
                            DataGridViewXTask.Rows(i).Cells(4).Value = st2.Script
                            DataGridViewXTask.Rows(i).Cells(5).Value = st2.FolderGUID
                            DataGridViewXTask.Rows(i).Tag = st2
                            DataGridViewXTask.Rows(i).Cells(1).ToolTipText = st2.Script
                            DataGridViewXTask.Update()
                        Next
                        DataGridViewXTask.Update()

                        ' After sorting by name, the first row is selected and then the row
                        ' matching the edited task's GUID, so the edited task ends up selected
                        ' when it is present.
                        DataGridViewXTask.Sort(DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                        If DataGridViewXTask.Rows.Count > 0 Then
                            DataGridViewXTask.Rows(0).Selected = True

                            For Each onerow As DataGridViewRow In DataGridViewXTask.Rows
                                If onerow.Cells(3).Value = curGUID Then
                                    onerow.Selected = True
                                End If
                            Next
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            CLog.WriteLog("Error displaying properties: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub



#End Region

#Region "Insert Cmdlet statement"

    ''' <summary>
    ''' For a node with no object, inserts "$Name = script" from the node itself. For an object
    ''' node, it uses the parent's name and script and appends a Where-Object filter on the property
    ''' selected in PropertyGridMain. The variable name drops spaces, so "Local Disks" becomes
    ''' $LocalDisks.
    ''' </summary>
    Private Sub InsertSelectScripttToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertSelectScripttToolStripMenuItem.Click
        Try
            Dim curNode As Node = AdvTreeObject.SelectedNode
            If curNode Is Nothing Then Exit Sub
            If TryCast(curNode.Tag, SystemNodeProperties)._object Is Nothing Then
                Dim pnode As SystemNodeProperties = TryCast(curNode.Tag, SystemNodeProperties)
                Dim targetname As String = "$" & pnode.Name.Replace(" ", "")
                GlobalVars._mainapp.LoadTextInEditor(targetname & " = " & pnode.Script & vbCrLf)
            Else
                Dim pnode As SystemNodeProperties = TryCast(curNode.Parent.Tag, SystemNodeProperties)
                Dim targetname As String = "$" & pnode.Name.Replace(" ", "")
                Dim selectfilter As String = ""
                If PropertyGridMain.SelectedGridItem IsNot Nothing Then
                    ' VarType picks the literal form: Short, Integer, Single and Long go unquoted,
                    ' Booleans become $true or $false, Char goes in single quotes, and everything
                    ' else, including Double and strings, goes in double quotes. For example, an
                    ' Integer property Size with value 42 gives "| Where-Object {$_.Size -eq 42}".
                    Select Case VarType(PropertyGridMain.SelectedGridItem.Value)
                        Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Long
                            selectfilter = "| Where-Object {$_." & PropertyGridMain.SelectedGridItem.PropertyDescriptor.DisplayName.ToString.Trim & " -eq " & PropertyGridMain.SelectedGridItem.Value.ToString.Trim & "}"
                        Case VariantType.Boolean
                            If PropertyGridMain.SelectedGridItem.Value.ToString.ToLower = "true" Then
                                selectfilter = "| Where-Object {$_." & PropertyGridMain.SelectedGridItem.PropertyDescriptor.DisplayName.ToString.Trim & " -eq $true }"
                            Else
                                selectfilter = "| Where-Object {$_." & PropertyGridMain.SelectedGridItem.PropertyDescriptor.DisplayName.ToString.Trim & " -eq  $false }"
                            End If
                        Case VariantType.Char
                            selectfilter = "| Where-Object {$_." & PropertyGridMain.SelectedGridItem.PropertyDescriptor.DisplayName.ToString.Trim & " -eq '" & PropertyGridMain.SelectedGridItem.Value.ToString.Trim & "'}"
                        Case Else
                            selectfilter = "| Where-Object {$_." & PropertyGridMain.SelectedGridItem.PropertyDescriptor.DisplayName.ToString.Trim & " -eq """ & PropertyGridMain.SelectedGridItem.Value.ToString.Trim & """}"
                    End Select
                End If

                GlobalVars._mainapp.LoadTextInEditor(targetname & " = " & pnode.Script & selectfilter + vbCrLf)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error inserting cmdlet statement: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the selected node's own script, followed by a line break, only when that script is
    ''' not empty.
    ''' </summary>
    Private Sub InsertCmdletFragmentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertCmdletFragmentToolStripMenuItem.Click
        Try
            Dim curNode As Node = AdvTreeObject.SelectedNode
            If curNode Is Nothing Then Exit Sub
            Dim pnode As SystemNodeProperties = TryCast(curNode.Tag, SystemNodeProperties)
            If pnode.Script <> "" Then
                GlobalVars._mainapp.LoadTextInEditor(pnode.Script + vbCrLf)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error inserting cmdlet statement: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Restores the controls that executeTask locked and asks the main app to stop execution. The
    ''' per-object loop in executeTask itself ends only when GlobalVars.bExecuteStop is set.
    ''' </summary>
    Public Sub StopBatchRun()
        ButtonItemStopBatchRun.Enabled = False
        ButtonItemRun.Enabled = True
        DataGridViewXTask.Enabled = True
        ButtonItemConfiguration.Enabled = True
        AdvTreeObject.Enabled = True
        GlobalVars._mainapp.StopExecution()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ButtonItemStopBatchRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemStopBatchRun.Click
        StopBatchRun()
    End Sub

#Region "Write XML"

    ''' <summary>
    ''' Writes the whole task DataSet with its schema so the import handler can rebuild typed
    ''' tables. The default file name is the current task file name with .xml appended.
    ''' </summary>
    Private Sub WriteToXMLToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles WriteToXMLToolStripMenuItem.Click
        Dim sSave As New SaveFileDialog
        sSave.Filter = "XML Document|*.xml"
        sSave.FilterIndex = 0
        sSave.DefaultExt = ".xml"
        sSave.FileName = _curtaskfile & ".xml"

        If sSave.ShowDialog = DialogResult.OK Then
            ' Serialize to file 
            Dim Writer As New StreamWriter(sSave.FileName)
            _TasksDatabase.WriteXml(Writer, XmlWriteMode.WriteSchema)
            Writer.Close()
        End If

    End Sub
 
    ''' <summary>
    ''' The import replaces everything: the task database is cleared, the read DataSet is merged in
    ''' and the result is saved to the current task file. The grid is emptied, not refilled.
    ''' </summary>
    Private Sub ReadFromXMLToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles ReadFromXMLToolStripMenuItem.Click

        Dim sOpen As New OpenFileDialog
        sOpen.Filter = "XML Document|*.xml"
        sOpen.FilterIndex = 0
        sOpen.DefaultExt = ".xml"

        If sOpen.ShowDialog = DialogResult.OK Then

            Dim importSet As New DataSet
            importSet.ReadXml(sOpen.FileName, XmlReadMode.ReadSchema)
            _TasksDatabase.Clear()
            _TasksDatabase.Merge(importSet)
            DataGridViewXTask.Rows.Clear()
            SaveTasksDatabase(_curtaskfile)

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Returns _curPath, which is a different field from the _curtaskfile used for saving tasks.
    ''' </summary>
    Friend ReadOnly Property FileName As String
        Get
            Return _curPath
        End Get
    End Property
End Class
