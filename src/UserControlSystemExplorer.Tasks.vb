' Tasks are built from a PowerShell script file or the active editor, shown in the task grid,
' stored in the Tasks table of _TasksDatabase and saved to _curtaskfile; they can also be deleted,
' reopened in the editor, or run in the console. Each grid row carries its SystemTaskItem in Tag,
' and the GUID links that row to its dataset row, so adding and deleting must change both. A
' task's Parameter string holds entries separated by "|Z|" with fields separated by "|X|": field 0
' is the parameter name, field 1 its type and field 3 its bind value. RunScript, hasbindparam and
' hasunbindparam all read that layout.
Imports System.IO

Partial Public Class UserControlSystemExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Asks the main application for the active editor's script, lets the user fill in FormNewTask,
    ''' then adds the task to the grid and the dataset. GetScriptPath is expected to fill the three
    ''' variables. The text it leaves in scripttitle is what gets parsed for parameters and stored
    ''' as the task's Script, and editorguid only seeds the proposed task name.
    ''' </summary>
    Private Sub AddScriptEditor()
        Try
            Dim script As String = ""
            Dim scripttitle As String = ""
            Dim editorguid As String = ""
            GlobalVars._mainapp.GetScriptPath(script, scripttitle, True, editorguid)
            ' A blank or whitespace-only title means no editor is active, so the user is told and
            ' nothing is added.
            If scripttitle.Trim = "" Then
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, "No active editor selected.", "Add script", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            Dim bitems As SystemParameterItemCollection = GetParam(scripttitle)
            Dim nform As New FormNewTask
            nform.Taskname = editorguid
            nform.fullpath = currentfullpath
            ' The form gets the parsed parameters, the current grid items and the read-only flag,
            ' so it can offer bind choices for each parameter.
            nform.setupProperty(bitems, currentgc, _readOnly)
            nform.Script = scripttitle
            ' Confirm and Log are strings, not Booleans, and are written unchanged into the
            ' dataset columns.
            nform.Confirm = "true"
            nform.Log = "true"
            ' Key starts as the current folder GUID and comes back from the form as the task's
            ' FolderGUID.
            nform.Key = currentguid

            'When showdialog is OK, add a new item to the DataGridViewXTask
            If nform.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim r As New SystemTaskItem
                r.Fullpath = nform.fullpath
                ' Each task gets a fresh GUID, and deleteTask later finds the dataset row with
                ' this value.
                r.GUID = GlobalVars.getGUID()
                r.Display = nform.Taskname
                r.Description = nform.Description
                r.Script = scripttitle
                ' The parameter collection is stored in its string form, which RunScript later
                ' splits on "|Z|" and "|X|".
                r.Parameter = nform.Parameter.ToString()
                r.FolderGUID = nform.Key
                r.Confirm = nform.Confirm
                r.Log = nform.Log
                ' The cell order is 0 icon, 1 name, 2 description, 3 GUID, 4 script and 5 folder
                ' GUID. Tag holds the whole item, which delete, edit and run read back.
                Dim gridrow As Integer = DataGridViewXTask.Rows.Add()
                TryCast(DataGridViewXTask.Rows(gridrow).Cells(0), DataGridViewImageCell).Value = imageList1.Images(0) ' icon for itask
                DataGridViewXTask.Rows(gridrow).Cells(1).Value = r.Display
                DataGridViewXTask.Rows(gridrow).Cells(2).Value = r.Description
                DataGridViewXTask.Rows(gridrow).Cells(3).Value = r.GUID
                DataGridViewXTask.Rows(gridrow).Cells(4).Value = r.Script
                DataGridViewXTask.Rows(gridrow).Cells(5).Value = r.FolderGUID
                DataGridViewXTask.Rows(gridrow).Tag = r
                DataGridViewXTask.Rows(gridrow).Cells(1).ToolTipText = r.Script
                DataGridViewXTask.Update()
                ' After sorting by name the first row is selected, which is not necessarily the
                ' new task.
                DataGridViewXTask.Sort(DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                If DataGridViewXTask.Rows.Count > 0 Then DataGridViewXTask.Rows(0).Selected = True
                ' The row is added and accepted before saving, so the written file includes it. A
                ' failed save is only logged, and the grid row stays.
                Try
                    ' if new row add it to the dataset too then save it to the file
                    Dim newrow1 As DataRow = _TasksDatabase.Tables("Tasks").NewRow()
                    newrow1("Fullpath") = r.Fullpath
                    newrow1("GUID") = r.GUID
                    newrow1("Display") = r.Display
                    newrow1("Description") = r.Description
                    newrow1("Script") = r.Script
                    newrow1("Parameter") = r.Parameter
                    newrow1("FolderGUID") = r.FolderGUID
                    newrow1("Confirm") = r.Confirm
                    newrow1("Log") = r.Log
                    _TasksDatabase.Tables("Tasks").Rows.Add(newrow1)
                    _TasksDatabase.AcceptChanges()
                    SaveTasksDatabase(_curtaskfile)
                Catch ex As Exception
                    CLog.WriteLog("Error saving task :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
            End If
        Catch ex As Exception
            CLog.WriteLog("Error inserting script from editor: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Despite its name, this handler is wired to AddNewToolStripMenuItem.
    ''' </summary>
    Private Sub ScriptFromFileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewToolStripMenuItem.Click
        AddScriptFile()
    End Sub

    ''' <summary>
    ''' Same flow as AddScriptEditor, except the script text is read from a file chosen by the user.
    ''' </summary>
    Private Sub AddScriptFile()
        Try
            Dim script As String
            Dim scriptpath As String = AskForPath("Select Script File", "PowerShell-Script|*.ps1")
            If scriptpath = "" Then Return
            ' The test is a substring check on the lowercased extension, so ".ps1" and ".PS1"
            ' pass. The dialog filter alone would not stop other files being picked.
            If Path.GetExtension(scriptpath).ToLower().Contains("ps1") Then
            Else
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, "Explorer tasks only support PowerShell scripts.", "Unsupported Format", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' A path that no longer exists ends the method silently, without a message.
            If IO.File.Exists(scriptpath) = False Then Return
            Dim scriptfile As StreamReader = New System.IO.StreamReader(scriptpath)
            script = scriptfile.ReadToEnd()
            scriptfile.Close()
            ' An empty or whitespace-only file is rejected before any parameters are parsed.
            If script.Trim = "" Then
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, "No script selected.", "Add script", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            Dim bitems As SystemParameterItemCollection = GetParam(script)
            Dim nform As New FormNewTask
            ' The proposed task name is the file name with its extension, e.g. "Backup.ps1".
            nform.Taskname = Path.GetFileName(scriptpath)
            nform.fullpath = currentfullpath
            nform.setupProperty(bitems, currentgc, _readOnly)
            nform.Script = script
            nform.Confirm = "true"
            nform.Log = "true"
            nform.Key = currentguid

            'When showdialog is OK, add a new item to the DataGridViewXTask
            If nform.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim r As New SystemTaskItem
                r.Fullpath = nform.fullpath
                r.GUID = GlobalVars.getGUID()
                r.Display = nform.Taskname
                r.Description = nform.Description
                ' The whole script text is stored, not the path, so later changes to the file do
                ' not reach the saved task.
                r.Script = script
                r.Parameter = nform.Parameter.ToString()
                r.FolderGUID = nform.Key
                r.Confirm = nform.Confirm
                r.Log = nform.Log
                Dim gridrow As Integer = DataGridViewXTask.Rows.Add()
                TryCast(DataGridViewXTask.Rows(gridrow).Cells(0), DataGridViewImageCell).Value = imageList1.Images(0) ' icon for itask
                DataGridViewXTask.Rows(gridrow).Cells(1).Value = r.Display
                DataGridViewXTask.Rows(gridrow).Cells(2).Value = r.Description
                DataGridViewXTask.Rows(gridrow).Cells(3).Value = r.GUID
                DataGridViewXTask.Rows(gridrow).Cells(4).Value = r.Script
                DataGridViewXTask.Rows(gridrow).Cells(5).Value = r.FolderGUID
                DataGridViewXTask.Rows(gridrow).Tag = r
                DataGridViewXTask.Rows(gridrow).Cells(1).ToolTipText = r.Script
                DataGridViewXTask.Update()
                DataGridViewXTask.Sort(DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                If DataGridViewXTask.Rows.Count > 0 Then DataGridViewXTask.Rows(0).Selected = True
                Try
                    ' if new row add it to the dataset too then save it to the file
                    Dim newrow1 As DataRow = _TasksDatabase.Tables("Tasks").NewRow()
                    newrow1("Fullpath") = r.Fullpath
                    newrow1("GUID") = r.GUID
                    newrow1("Display") = r.Display
                    newrow1("Description") = r.Description
                    newrow1("Script") = r.Script
                    newrow1("Parameter") = r.Parameter
                    newrow1("FolderGUID") = r.FolderGUID
                    newrow1("Confirm") = r.Confirm
                    newrow1("Log") = r.Log
                    _TasksDatabase.Tables("Tasks").Rows.Add(newrow1)
                    _TasksDatabase.AcceptChanges()
                    SaveTasksDatabase(_curtaskfile)
                Catch ex As Exception
                    CLog.WriteLog("Error saving task: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
            End If
        Catch ex As Exception
            CLog.WriteLog("Error inserting script from file: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first selected task from the dataset, saves the file, and only then removes the
    ''' grid row, so the grid and the file stay in step.
    ''' </summary>
    Private Sub deleteTask()
        Try
            ' delete the selected task from the listview and database
            If DataGridViewXTask.SelectedRows.Count > 0 Then
                ' The prompt shows the edited formatted value of the name cell, and only a Yes
                ' answer continues.
                If DevComponents.DotNetBar.MessageBoxEx.Show(Me, "You are about to permanently delete '" + DataGridViewXTask.SelectedRows(0).Cells(1).EditedFormattedValue + "' from the configured Tasks. Continue?", "Delete Task Configuration", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    ' proceed
                    Dim taskitem As SystemTaskItem = TryCast(DataGridViewXTask.SelectedRows(0).Tag, SystemTaskItem)
                    ' The filter matches the task's GUID exactly. If no row matches, foundrows(0)
                    ' throws, the outer Catch logs it, and the grid is left unchanged.
                    Dim asearch As String = "GUID = '" & taskitem.GUID & "'"
                    Dim foundrows As DataRow() = _TasksDatabase.Tables("Tasks").Select(asearch)
                    _TasksDatabase.Tables("Tasks").Rows.Remove(foundrows(0))
                    _TasksDatabase.AcceptChanges()
                    ' If saving fails, the detached row is added back and accepted, then the
                    ' exception is rethrown to the outer handler, so the dataset again matches the
                    ' grid.
                    Try
                        SaveTasksDatabase(_curtaskfile)
                    Catch
                        _TasksDatabase.Tables("Tasks").Rows.Add(foundrows(0))
                        _TasksDatabase.AcceptChanges()
                        Throw
                    End Try
                    ' The grid row is removed only after a successful save, then the grid is
                    ' re-sorted and its first row selected.
                    DataGridViewXTask.Rows.Remove(DataGridViewXTask.SelectedRows(0))
                    DataGridViewXTask.Sort(DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                    If DataGridViewXTask.Rows.Count > 0 Then DataGridViewXTask.Rows(0).Selected = True
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error deleting task: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteToolStripMenuItem.Click
        deleteTask()
    End Sub

    Private Sub EditInEditorToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditInEditorToolStripMenuItem.Click
        ' open the current selected task in the script editor
        Try
            If DataGridViewXTask.SelectedRows.Count > 0 Then
                Dim l As DataGridViewRow = DataGridViewXTask.SelectedRows(0)
                Dim sti As SystemTaskItem = TryCast(l.Tag, SystemTaskItem)
                Dim script As String = ""
                script = sti.Script
                ' The stored script opens in editor-insert mode as a ".ps1" entry. Its identifier
                ' joins the task GUID and _curPath with "||", and the task's display name is
                ' passed as the title.
                GlobalVars._mainapp.ExecuteStatement(script, True, TreeEntry.EntryType.EmbeddedScript, TreeViewSelector.InsertMode.EditorInsert, ".ps1", 0, sti.GUID & "||" & _curPath, sti.Display)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error error editing task: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds PowerShell arguments from ti.Parameter, taking bracketed bind values from gc, and
    ''' sends the script to the console. It returns True once the command is handed off and False
    ''' when a bracketed bind finds no matching label. When gc is Nothing it shows a message and
    ''' returns Nothing, which becomes False for a Boolean.
    ''' </summary>
    Private Function RunScript(ByVal ti As SystemTaskItem, gc As GridItemCollection, logfilepath As String) As Boolean
        Dim paramstrings() As String
        Dim values() As String
        Dim evaluatedparam As String
        ' create the command line
        Dim bstring As String = ""
        ' create a summary of the final command to execute in the console. The execution section
        ' will modify this string to reflect the bind values from the datagridview, now in the
        ' gc item
        Dim cmdline As String = ti.Parameter

        ' run through each parameter in the sysparamitem collection and create
        ' a command text, it will have different result based on the type of customcontrol
        ' and textbox.lines values for each param
        paramstrings = cmdline.Split(New String() {"|Z|"}, StringSplitOptions.RemoveEmptyEntries)
        Dim s As String
        ' RemoveEmptyEntries drops empty pieces, so an empty Parameter string runs the script with
        ' no arguments.
        For Each s In paramstrings
            Dim t As String = s
            ' Split the string into its components
            values = t.Split(New String() {"|X|"}, StringSplitOptions.None)
            ' Entries with an empty field 3 add nothing to the command. Each entry needs at least
            ' four fields, otherwise values(3) throws and the exception leaves RunScript.
            If values(3) <> "" Then
                ' this parameter has a bind value as its value ie. [Primary]
                evaluatedparam = ""
                ' A bracketed value such as "[Primary]" names a grid item. Any other non-empty
                ' value is used as a literal.
                If values(3).StartsWith("[") And values(3).EndsWith("]") Then
                    If Not gc Is Nothing Then
                        For Each ip3 As GridItem In gc
                            ' Labels match case-insensitively, and if several labels match, the
                            ' last one wins. For example, entry "Name|X|string|X||X|[Primary]"
                            ' with label "primary" holding O'Neil gives -Name 'O''Neil'.
                            If "[" & ip3.Label.ToLower() & "]" = values(3).ToLower() Then
                                'Bindparam is an object, try to get data from ip3
                                Select Case values(1).ToLower()
                                    Case "integer", "int", "long", "decimal", "single", "double"
                                        'No quote for plain numbers
                                        evaluatedparam = "-" & values(0).Trim & " " & ToPSNumberArgument(ip3.Value.ToString())
                                    Case "boolean", "bool"
                                        ' Any value containing "true", in any case, becomes $true.
                                        ' Everything else, including an empty value, becomes
                                        ' $false.
                                        If ip3.Value.ToString().ToLower().Contains("true") Then
                                            evaluatedparam = "-" & values(0).Trim & " " & "$true"
                                        Else
                                            evaluatedparam = "-" & values(0).Trim & " " & "$false"
                                        End If
                                    Case "string", "char"
                                        evaluatedparam = "-" & values(0).Trim & " " & ToPSQuotedLiteral(ip3.Value.ToString())
                                    Case Else
                                        ' Types not listed are quoted and followed by an extra
                                        ' space.
                                        evaluatedparam = "-" & values(0).Trim & " " & ToPSQuotedLiteral(ip3.Value.ToString()) & " "
                                End Select
                            End If
                        Next
                    Else
                        DevComponents.DotNetBar.MessageBoxEx.Show(Me, "Object data has not been retrieved yet. " & _
                           "Click 'Load management tree' button in the toolbar or " & _
                           "right-click current folder and select Refresh.", _
                           "Execute Task", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return Nothing
                    End If
                Else
                    ' bind value is hard-coded
                    'Convert the hard-coded input value to powershell
                    Select Case values(1).ToLower()
                        ' In this hard-coded branch, numbers are inserted as typed, without the
                        ' parse check that the bound branch applies.
                        Case "integer", "int", "long", "decimal", "single", "double"
                            'No quote
                            evaluatedparam = "-" & values(0).Trim & " " & values(3).ToString()
                        Case "boolean", "bool"
                            If values(3).ToString().ToLower().Contains("true") Then
                                evaluatedparam = "-" & values(0).Trim & " " & "$true"
                            Else
                                evaluatedparam = "-" & values(0).Trim & " " & "$false"
                            End If
                        Case "string"
                            evaluatedparam = "-" & values(0).Trim & " " & ToPSQuotedLiteral(values(3).ToString())
                        Case "char"
                            ' A char value is wrapped in single quotes as it stands.
                            evaluatedparam = "-" & values(0).Trim & " " & "'" & values(3).ToString() & "'"
                        Case Else
                            ' Other hard-coded types are inserted unquoted, with a trailing space.
                            evaluatedparam = "-" & values(0).Trim & " " & values(3).ToString() & " "
                    End Select
                End If

                ' Every hard-coded case sets a value, so an empty result only comes from a
                ' bracketed bind with no matching label, and the whole run is abandoned.
                If evaluatedparam = "" Then
                    Return False
                End If
                ' Each argument is preceded by a space, e.g. " -Count 5 -Name 'x'".
                bstring = bstring & " " & evaluatedparam
            End If
        Next

        Dim pscommand As String
        ' Call ExecuteStatement to execute the powershell statement in the current console window
        Dim logstring As String = ""
        If logfilepath = "" Then
            logstring = ""
        Else
            ' The log path is single-quoted with embedded quotes doubled, and output is appended
            ' with >>. For example, C:\it's\log.txt becomes >> 'C:\it''s\log.txt';
            logstring = " >> '" & logfilepath.Replace("'", "''") & "';"
        End If
        ' The script body becomes a script block that is dot-sourced, so it runs in the current
        ' scope and receives the built arguments. For example: ". {param($Count) ...}  -Count 5 >>
        ' 'C:\log.txt';"
        pscommand = ". {" & ti.Script & "} " & bstring & logstring
        ' The command goes to the console in ConsoleExecute mode. True means only that it was
        ' handed off, not that the script succeeded.
        GlobalVars._mainapp.ExecuteStatement(pscommand, True, TreeEntry.EntryType.EmbeddedScript, TreeViewSelector.InsertMode.ConsoleExecute, "ps1", 0, "", "")
        Return True
    End Function

    ''' <summary>
    ''' Wraps text in single quotes and doubles the ASCII apostrophe and the four typographic single
    ''' quotes U+2018 to U+201B, since PowerShell treats all of these as single quotes. For example,
    ''' O'Neil becomes 'O''Neil', and an empty string becomes ''.
    ''' </summary>
    Private Function ToPSQuotedLiteral(ByVal value As String) As String
        ' single-quoted PowerShell literal; every kind of single quote is doubled
        Dim sb As New System.Text.StringBuilder("'")
        For Each c As Char In value
            If c = "'"c OrElse c = ChrW(&H2018) OrElse c = ChrW(&H2019) OrElse c = ChrW(&H201A) OrElse c = ChrW(&H201B) Then
                sb.Append(c)
            End If
            sb.Append(c)
        Next
        sb.Append("'")
        Return sb.ToString()
    End Function

    Private Function ToPSNumberArgument(ByVal value As String) As String
        Dim number As Double
        ' Parsing uses the invariant culture with Float style, so "3.5", "-2" and "1e3" pass
        ' trimmed and unquoted, while "3,5" or "abc" are quoted, e.g. '3,5'.
        If Double.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, number) Then
            Return value.Trim()
        End If
        Return ToPSQuotedLiteral(value)
    End Function

    ''' <summary>
    ''' True when at least one entry has an empty bind field. An empty string gives False. A
    ''' malformed entry with fewer than four fields is logged and also gives False.
    ''' </summary>
    Private Function hasunbindparam(ByVal paramstr As String) As Boolean
        Try
            Dim values() As String
            ' Split the string into its components
            Dim paramstrings() As String = paramstr.Split(New String() {"|Z|"}, StringSplitOptions.RemoveEmptyEntries)
            For Each s In paramstrings
                values = s.Split(New String() {"|X|"}, StringSplitOptions.None)
                If values(3) = "" Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when at least one entry has a bind value, whether bracketed or hard-coded. An empty
    ''' string gives False, and malformed entries are logged and give False.
    ''' </summary>
    Private Function hasbindparam(ByVal paramstr As String) As Boolean
        Try
            Dim values() As String
            ' Split the string into its components
            Dim paramstrings() As String = paramstr.Split(New String() {"|Z|"}, StringSplitOptions.RemoveEmptyEntries)
            For Each s In paramstrings
                values = s.Split(New String() {"|X|"}, StringSplitOptions.None)
                If values(3) <> "" Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            Return False
        End Try
    End Function

End Class
