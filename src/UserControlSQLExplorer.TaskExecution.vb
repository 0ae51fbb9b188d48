Imports PSP.Components
Imports DevComponents.DotNetBar
Imports DevComponents.AdvTree
Imports System.Collections.ObjectModel
Imports System.Management.Automation.Runspaces


Partial Public Class UserControlSQLExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Removes the selected task from the "Tasks" table, saves the store to _curtaskfile, and then
    ''' removes the grid row. Any exception is logged, and the grid is left as it was.
    ''' </summary>
    Private Sub deleteTask()
        Try
            Dim row() As DataRow
            Dim tbl As DataTable
            Dim strid As String
            Dim id As Object
            If DataGridViewXTask.SelectedRows.Count > 0 Then
                ' Only a Yes answer continues. The prompt quotes the edited text of the row's
                ' second cell.
                If MessageBoxEx.Show(Me, "You are about to permanently delete '" + DataGridViewXTask.SelectedRows(0).Cells(1).EditedFormattedValue + "' from the configured Tasks. Continue?", "Delete Task Configuration", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim cti As SQLTaskItem
                    cti = TryCast(DataGridViewXTask.SelectedRows(0).Tag, SQLTaskItem)

                    id = cti.GUID
                    tbl = _TasksDatabase.Tables("Tasks")
                    ' Builds a DataTable filter on the task's GUID, e.g. GUID abc gives "GUID =
                    ' 'abc'". Select returns every matching row.
                    strid = "GUID = '" & id & "'"
                    row = tbl.Select(strid)
                    ' Only the first match is removed. If no row matches, row(0) throws, the catch
                    ' logs the error, and the grid row stays.
                    tbl.Rows().Remove(row(0))
                    ' AcceptChanges runs before saving, so the store is written with the row
                    ' already gone rather than marked as deleted.
                    _TasksDatabase.AcceptChanges()
                    SaveTasksDatabase(_curtaskfile)

                    Me.DataGridViewXTask.Rows.Remove(DataGridViewXTask.SelectedRows(0))

                    ' Re-sorts by the second column ascending and selects the first row, so a row
                    ' stays selected whenever any remain.
                    DataGridViewXTask.Sort(DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                    If DataGridViewXTask.Rows.Count > 0 Then
                        DataGridViewXTask.Rows(0).Selected = True
                    End If
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error deleting task: " + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one dot-sourced PowerShell command from the task script and its parameter string, and
    ''' hands it to the main application. Returns True once the command is handed off, not when it
    ''' finishes. Callers wait on GlobalVars.bExecuteWait for that.
    ''' </summary>
    Private Function RunScript(ByVal ti As SQLTaskItem, ByVal gc As GridItemCollection, ByVal logfilepath As String) As Boolean
        Dim result As Boolean
        Dim result1 As String = ""
        Dim p As String
        Dim y As String()
        Dim s As String
        Dim s1 As String
        Dim l As String
        Dim gi1 As GridItem
        Try
            ' The parameter string holds entries separated by "|Z|". Each entry has fields
            ' separated by "|X|": field 0 is the parameter name, field 1 its type, and field 3 its
            ' value or a bracketed binding. An entry with fewer than four fields throws and is
            ' logged.
            For Each a1 In ti.Parameter.Split(New String() {"|Z|"}, StringSplitOptions.RemoveEmptyEntries)
                y = a1.Split(New String() {"|X|"}, StringSplitOptions.None)
                ' Entries with an empty value add nothing here. executeTask fills them in through
                ' the input form before this runs.
                If y(3) <> "" Then
                    s1 = ""
                    ' A value such as "[Name]" is a binding. It is resolved from the grid item
                    ' whose label matches case-insensitively, so "[name]" matches label "Name". If
                    ' several items match, the last one wins.
                    If (y(3).StartsWith("[") And y(3).EndsWith("]")) Then
                        ' is Binding object
                        If Not gc Is Nothing Then
                            For Each gi1 In gc
                                If "[" + gi1.Label.ToLower() + "]" = y(3).ToLower() Then
                                    l = y(1).ToLower()
                                    Select Case l
                                        Case "integer", "int", "long", "decimal", "single", "double"
                                            s1 = "-" + y(0).Trim + " " + gi1.Value.ToString
                                        Case "boolean", "bool"
                                            If gi1.Value.ToString.ToLower.Contains("true") Then
                                                s1 = "-" + y(0).Trim + " $true"
                                            Else
                                                s1 = "-" + y(0).Trim + " $false"
                                            End If
                                        Case "string", "char"
                                            ' Bound strings go inside single quotes with embedded
                                            ' quote characters doubled. Literal strings, handled
                                            ' below, are wrapped in double quotes and are not
                                            ' escaped.
                                            s1 = "-" + y(0).Trim + " '" + EscapeSingleQuoted(gi1.Value.ToString) + "'"
                                        Case Else
                                            s1 = "-" + y(0).Trim + " " + gi1.Value.ToString + " "
                                    End Select
                                End If
                            Next
                        Else
                            ' With no object data, the message is shown and Exit Try skips the
                            ' command. result keeps its default False.
                            MessageBoxEx.Show(Me, "Object data has not been retrieved yet. Click 'Load management tree' button in the toolbar or right-click current folder and select Refresh.", "Execute Task", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Try
                        End If
                    Else
                        l = y(1).ToLower()
                        Select Case l
                            Case "integer", "int", "long", "decimal", "single", "double"
                                ' A literal value is written as it stands, e.g. name "Port", type
                                ' "int" and value "1433" give "-Port 1433".
                                s1 = "-" + y(0).Trim + " " + y(3).ToString
                            Case "boolean", "bool"
                                ' Any value containing "true" in any case becomes $true.
                                ' Everything else becomes $false.
                                If (y(3).ToString.ToLower.Contains("true")) Then
                                    s1 = "-" + y(0).Trim + " $true"
                                Else
                                    s1 = "-" + y(0).Trim + " $false"
                                End If
                            Case "string"
                                s1 = "-" + y(0).Trim + " """ + y(3).ToString + """"
                            Case "char"
                                s1 = "-" + y(0).Trim + " '" + y(3).ToString + "'"
                            Case Else
                                s1 = "-" + y(0).Trim + " " + y(3).ToString + " "
                        End Select
                    End If
                    ' An empty s1 means a binding found no matching grid item. The whole run is
                    ' abandoned with False and nothing is executed.
                    If s1 = "" Then
                        result = False
                        Exit Function
                    Else
                        result1 = result1 + " " + s1
                    End If

                End If

            Next

            p = ""
            If logfilepath = "" Then
                p = ""
            Else
                ' When a log path is given, the command's output is appended to that file with >>.
                p = " >> '" + logfilepath + "';"
            End If

            ' Wrapping the script in ". { }" dot-sources it, so it runs in the current scope with
            ' the built arguments, e.g. ". {Get-X} -Port 1433 >> 'a.log';".
            s = ". {" + ti.Script + "} " + result1 + p
            GlobalVars._mainapp.ExecuteStatement(s, True, TreeEntry.EntryType.EmbeddedScript, TreeViewSelector.InsertMode.ConsoleExecute, "ps1", 0, "", "")
            result = True
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Doubles each apostrophe and each of the four other listed quote characters, e.g. "O'Neil"
    ''' becomes "O''Neil". That keeps the text intact inside a single-quoted PowerShell string.
    ''' Nothing returns an empty string.
    ''' </summary>
    Private Shared Function EscapeSingleQuoted(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            If c = "'"c OrElse c = ChrW(&H2018) OrElse c = ChrW(&H2019) OrElse c = ChrW(&H201A) OrElse c = ChrW(&H201B) Then
                sb.Append(c)
            End If
            sb.Append(c)
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' True when any parameter entry has an empty value field, meaning the user must supply it. A
    ''' malformed entry is logged and gives False.
    ''' </summary>
    Private Function hasunbindparam(ByVal paramstr As String) As Boolean

        Dim s() As String
        Dim a1 As String
        Try
            For Each a1 In paramstr.Split(New String() {"|Z|"}, StringSplitOptions.RemoveEmptyEntries)
                s = a1.Split(New String() {"|X|"}, StringSplitOptions.None)
                If s(3) = "" Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when any parameter entry has a value or binding. An empty parameter string gives False,
    ''' and a malformed entry is logged and gives False.
    ''' </summary>
    Private Function hasbindparam(ByVal paramstr As String) As Boolean
        Dim s() As String
        Dim a1 As String
        Try
            For Each a1 In paramstr.Split(New String() {"|Z|"}, StringSplitOptions.RemoveEmptyEntries)
                s = a1.Split(New String() {"|X|"}, StringSplitOptions.None)
                If s(3) <> "" Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs the selected task once, or once per checked tree object when it has values or bindings.
    ''' The UI is locked until the end, and each step waits on GlobalVars.bExecuteWait while pumping
    ''' messages.
    ''' </summary>
    Private Sub executeTask()
        ButtonItemStopBatchRun.Enabled = True
        ButtonItemRefresh.Enabled = False
        RefreshToolStripMenuItem.Enabled = False
        AdvTreeObject.Enabled = False
        DataGridViewXTask.Enabled = False
        ButtonItemConfiguration.Enabled = False
        Try
            If DataGridViewXTask.SelectedRows.Count > 0 Then
                Dim logfilepath As String = ""
                Dim dgr As DataGridViewRow
                dgr = DataGridViewXTask.SelectedRows(0)
                ' Copies the row's task into a new item, so replacing Parameter with user input
                ' below leaves the grid row's stored task unchanged. A Tag that is not a
                ' SQLTaskItem throws and is logged.
                Dim cti As New SQLTaskItem
                Dim cnt As Integer = 0

                cti.Confirm = CType(dgr.Tag, SQLTaskItem).Confirm
                cti.Description = CType(dgr.Tag, SQLTaskItem).Description
                cti.Display = CType(dgr.Tag, SQLTaskItem).Display
                cti.FolderGUID = CType(dgr.Tag, SQLTaskItem).FolderGUID
                cti.FullPath = CType(dgr.Tag, SQLTaskItem).FullPath
                cti.GUID = CType(dgr.Tag, SQLTaskItem).GUID
                cti.Parameter = CType(dgr.Tag, SQLTaskItem).Parameter
                cti.Script = CType(dgr.Tag, SQLTaskItem).Script
                cti.Log = CType(dgr.Tag, SQLTaskItem).Log

                Dim isbind As Boolean = False
                Dim fce As New _
                    FormConfirmExecution
                fce.ListBoxObject.Items.Clear()
                ' Collects checked nodes under the task's folder that hold a non-string object.
                ' cnt counts them for the progress percentage, and each one is listed in the
                ' confirmation dialog.
                If hasbindparam(cti.Parameter.Trim) Then
                    _CheckedNodes.Clear()
                    getcheckedNodes(AdvTreeObject.Nodes)
                    For Each an1 As Node In _CheckedNodes
                        If TypeOf (an1.Tag) Is SQLServerNodeProperties Then
                            Dim s As SQLServerNodeProperties
                            s = CType(an1.Tag, SQLServerNodeProperties)
                            If s.Key = cti.FolderGUID Then
                                If Not s._object Is Nothing Then
                                    If s._objecttype <> "System.String" Then
                                        fce.ListBoxObject.Items.Add(an1.FullPath)
                                        cnt = cnt + 1
                                        isbind = True
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' Any Confirm value other than "false" (any case), including an empty one, asks
                ' before running.
                If cti.Confirm.ToLower <> "false" Then
                    If hasbindparam(cti.Parameter.Trim) Then
                        fce.TaskMessage = "Are you sure you want to execute this task on the selected objects in the list?<br/><br/>Disable this message by unchecking 'Confirm before executing' in this task's configuration."
                        ' Only No cancels. Any other dialog result lets execution continue.
                        If fce.ShowDialog() = DialogResult.No Then
                            ButtonItemStopBatchRun.Enabled = False
                            AdvTreeObject.Enabled = True
                            DataGridViewXTask.Enabled = True
                            ButtonItemConfiguration.Enabled = True
                            Exit Sub
                        End If
                    Else
                        If MessageBoxEx.Show(Me, "Are you sure you want to perform this action?<br/>Executing task " + cti.Display + ".<br/><br/>Disable this message by unchecking 'Confirm before executing' in this task's configuration.", "Confirm before execution", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            ButtonItemStopBatchRun.Enabled = False
                            AdvTreeObject.Enabled = True
                            DataGridViewXTask.Enabled = True
                            ButtonItemConfiguration.Enabled = True
                            Exit Sub
                        End If
                    End If

                End If
                If cti.Log.ToLower <> "false" Then


                    ' When the runspace is not pushed, the log goes to the application's log
                    ' folder. Otherwise only a bare file name is used. "Backup DB" gives
                    ' "Backup_DB_" followed by year, month, day, hour, minute and second joined by
                    ' underscores, and ".log". The parts are not zero-padded.
                    If Not GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed Then
                        logfilepath = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.SystemExplorerLog)
                        logfilepath = System.IO.Path.Combine(logfilepath, cti.Display.Replace(" ", "_") & "_" & Date.Now.Year & "_" & Date.Now.Month & "_" & Date.Now.Day & "_" & Date.Now.Hour & "_" & Date.Now.Minute & "_" & Date.Now.Second & ".log")
                    Else
                        logfilepath = cti.Display.Replace(" ", "_") & "_" & Date.Now.Year & "_" & Date.Now.Month & "_" & Date.Now.Day & "_" & Date.Now.Hour & "_" & Date.Now.Minute & "_" & Date.Now.Second & ".log"
                    End If
                    GlobalVars.bExecuteWait = True
                    Dim ct0 As New SQLTaskItem
                    ' Writes a header with ">", which creates or replaces the log. Each later task
                    ' run appends to it with ">>".
                    ct0.Script = """Task Name : " + cti.Display + vbCrLf + "Task Start Time : " + Now.ToString + vbCrLf + "Task Description : " + cti.Description + vbCrLf + """ > " + logfilepath + ";"
                    ct0.Parameter = ""
                    RunScript(ct0, Nothing, "")
                    While GlobalVars.bExecuteWait
                        Application.DoEvents()
                    End While
                End If


                If hasbindparam(cti.Parameter.Trim) Then
                    GlobalVars.bExecuteStop = False
                    Dim run As Boolean = False
                    ' With both bound and unbound parameters, the user fills in the unbound ones
                    ' once, and those values apply to every object.
                    If hasunbindparam(cti.Parameter.Trim) Then
                        Dim gc4 As SQLParameterItemCollection
                        gc4 = ParseProperty(cti.Parameter.Trim())
                        Dim fui4 As New FormSQLExplorerUserInput
                        fui4.setupProperty(gc4)
                        If fui4.ShowDialog() = DialogResult.OK Then
                            cti.Parameter = fui4.Parameter
                        Else
                            GlobalVars._mainapp.PlusHost1.PSPlusHost.ResetProgress()
                            ButtonItemStopBatchRun.Enabled = False
                            AdvTreeObject.Enabled = True
                            DataGridViewXTask.Enabled = True
                            ButtonItemConfiguration.Enabled = True
                            Exit Sub
                        End If
                    End If

                    ' isbind is True only when the first pass found at least one object, so cnt is
                    ' above zero before the division below.
                    If isbind Then
                        Dim cnt1 As Integer = 0
                        ' Uses the same filters as the first pass, so cnt1 runs from 1 to cnt,
                        ' e.g. cnt 4 gives 25, 50, 75 and 100 percent.
                        For Each an2 As Node In _CheckedNodes
                            If TypeOf (an2.Tag) Is SQLServerNodeProperties Then
                                Dim s As SQLServerNodeProperties
                                s = CType(an2.Tag, SQLServerNodeProperties)
                                If s.Key = cti.FolderGUID Then
                                    If Not s._object Is Nothing Then
                                        If s._objecttype <> "System.String" Then
                                            run = True
                                            ' Once bExecuteStop turns True, the remaining objects
                                            ' are skipped, but the loop still walks the rest of
                                            ' the nodes.
                                            If Not GlobalVars.bExecuteStop Then
                                                ' The object is placed in a PropertyGrid.
                                                ' GetAllGridEntries then reads its entries, whose
                                                ' labels and values drive the bindings in RunScript.
                                                Dim pgrid As New PropertyGrid
                                                If Not s Is Nothing Then
                                                    pgrid.SelectedObject = s._object
                                                    Dim gc As GridItemCollection = Nothing
                                                    gc = GetAllGridEntries(pgrid)

                                                    cnt1 = cnt1 + 1

                                                    GlobalVars.bExecuteWait = True
                                                    Dim ct1 As New SQLTaskItem
                                                    Dim pcnt As Integer = CInt((cnt1 / cnt) * 100)

                                                    If logfilepath = "" Then
                                                        ct1.Script = "for ($i = 1; $i -lt 101; $i++ ) { write-progress -Activity 'Execution Task " + cti.Display + "' -status '" + pcnt.ToString + "% Complete: " + EscapeSingleQuoted(an2.Text) + "' -percentcomplete " + pcnt.ToString + ";}"
                                                    Else
                                                        ct1.Script = "CLS;for ($i = 1; $i -lt 101; $i++ ) { write-progress  -Activity 'Execution Task " + cti.Display + "' -CurrentOperation 'Task output sent to file: " + logfilepath + "' -status '" + pcnt.ToString + "% Complete: " + EscapeSingleQuoted(an2.Text) + "' -percentcomplete " + pcnt.ToString + ";}"
                                                    End If
                                                    ct1.Parameter = ""
                                                    ' Saves $ProgressPreference and forces "Continue" so
                                                    ' the progress bar shows. The saved value is
                                                    ' restored right after the progress script is handed
                                                    ' off.
                                                    PlusHost.main._progresspreference = GlobalVars._mainapp.ExecuteSilentReturnString("$ProgressPreference")
                                                    GlobalVars._mainapp.ExecuteSilent("$ProgressPreference=""Continue""")
                                                    ' Pumps messages once and pauses 100 ms before the
                                                    ' progress script is sent.
                                                    For i As Integer = 1 To 1
                                                        Application.DoEvents()
                                                        System.Threading.Thread.Sleep(100)
                                                    Next
                                                    RunScript(ct1, Nothing, "")
                                                    GlobalVars._mainapp.ExecuteSilent("$ProgressPreference=""" + PlusHost.main._progresspreference + """")
                                                    While GlobalVars.bExecuteWait
                                                        Application.DoEvents()
                                                    End While
                                                    ' Pauses about 300 ms before clearing the progress
                                                    ' display and starting the task for this object.
                                                    For i As Integer = 1 To 3
                                                        Application.DoEvents()
                                                        System.Threading.Thread.Sleep(100)
                                                    Next
                                                    GlobalVars._mainapp.PlusHost1.PSPlusHost.ResetProgress()

                                                    GlobalVars.bExecuteWait = True

                                                    ' A False result means a binding matched no
                                                    ' property. The run stops with a message, and later
                                                    ' objects are not processed.
                                                    If RunScript(cti, gc, logfilepath) Then
                                                        While GlobalVars.bExecuteWait
                                                            Application.DoEvents()
                                                        End While
                                                        ' Pauses about 600 ms between objects after each run
                                                        ' reports completion.
                                                        For i As Integer = 1 To 6
                                                            Application.DoEvents()
                                                            System.Threading.Thread.Sleep(100)
                                                        Next
                                                    Else
                                                        MessageBoxEx.Show(Me, "Execution has been cancelled because property binding is invalid." + vbCrLf + "Please edit task configuration to correct the problem.", "Task Execution", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                        GlobalVars.bExecuteWait = False
                                                        ButtonItemStopBatchRun.Enabled = False
                                                        AdvTreeObject.Enabled = True
                                                        DataGridViewXTask.Enabled = True
                                                        ButtonItemConfiguration.Enabled = True
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If


                                        End If


                                    End If
                                End If

                            End If
                        Next

                    End If
                Else

                    ' Without bindings, any unbound parameters are asked for once and the task
                    ' runs a single time with no object data.
                    If hasunbindparam(cti.Parameter.Trim) Then
                        Dim gc3 As SQLParameterItemCollection
                        gc3 = ParseProperty(cti.Parameter.Trim())
                        Dim fui3 As New FormSQLExplorerUserInput
                        fui3.setupProperty(gc3)

                        If fui3.ShowDialog() = DialogResult.OK Then
                            cti.Parameter = fui3.Parameter
                        Else
                            GlobalVars._mainapp.PlusHost1.PSPlusHost.ResetProgress()
                            ButtonItemStopBatchRun.Enabled = False
                            AdvTreeObject.Enabled = True
                            DataGridViewXTask.Enabled = True
                            ButtonItemConfiguration.Enabled = True
                            Exit Sub
                        End If
                    End If
                    GlobalVars.bExecuteWait = True

                    ' The result is not checked here, because without bindings RunScript builds
                    ' its arguments from literal values and bracketed values alone.
                    RunScript(cti, Nothing, logfilepath)
                    While GlobalVars.bExecuteWait
                        Application.DoEvents()
                    End While
                    For i As Integer = 1 To 6
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(100)
                    Next
                End If

                ' After a short pause, the console reports where output went. The log is opened in
                ' the application only when the runspace is not pushed and the path is local.
                If logfilepath <> "" Then
                    For i As Integer = 1 To 5
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(100)
                    Next
                    GlobalVars.bExecuteWait = True
                    Dim ct2 As New SQLTaskItem
                    ct2.Script = "Write-Host ""Task output sent to file: '" + logfilepath + "'"""

                    If GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed = False Then
                        GlobalVars._mainapp.OpenFile(logfilepath)
                    End If
                    ct2.Parameter = ""
                    RunScript(ct2, Nothing, "")
                    While GlobalVars.bExecuteWait
                        Application.DoEvents()
                    End While
                End If

            End If
        Catch ex As Exception
            CLog.WriteLog("Error executing task: " + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
        ' Runs after both normal completion and a logged exception. Progress is not reset while
        ' the application is exiting.
        ButtonItemStopBatchRun.Enabled = False
        AdvTreeObject.Enabled = True
        DataGridViewXTask.Enabled = True
        ButtonItemConfiguration.Enabled = True
        If Not GlobalVars._isExiting Then
            GlobalVars._mainapp.PlusHost1.PSPlusHost.ResetProgress()
        End If
    End Sub
End Class
