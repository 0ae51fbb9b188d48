' Builds the explorer's task list and creates new script tasks, and also reads a PropertyGrid's
' entries through reflection. AddScriptEditor and AddScriptFile get PowerShell text and pass it to
' GetParam, which reads the first param(...) block into an SQLParameterItemCollection for
' FormNewSQLTask. When that dialog returns OK, an SQLTaskItem is built. It goes into the task
' grid, with the row's Tag holding it, and into the "Tasks" table of _TasksDatabase, which is then
' saved to _curtaskfile. EditSystemExplorer reloads the tree from _curPath and rebuilds the grid
' from that same table, so the grid columns and the table columns must stay in step across all
' three methods.
#Region " Imports "

Imports System.Management.Automation
Imports System.Collections.ObjectModel
Imports System.IO
Imports DevComponents.DotNetBar
Imports System.ComponentModel
Imports System.Reflection
Imports DevComponents.DotNetBar.Controls


#End Region

Partial Public Class UserControlSQLExplorer
    Inherits System.Windows.Forms.UserControl


#Region " Methods "


    ''' <summary>
    ''' Opens the configuration dialog on the explorer file at _curPath. Pressing Cancel leaves the
    ''' tree and grid untouched. Pressing OK drops the current connections, rebuilds the tree from
    ''' the same file, puts the toolbar and menus back into their unconnected state and refills the
    ''' task grid from the Tasks table.
    ''' </summary>
    Public Sub EditSystemExplorer()

        Try

            ' A pane the welcome wizard did not set up (closed before Finish) has no file yet: it is
            ' set up on the explorer file first.
            If _curPath = "" Then setupsqlrs()
            ' The dialog's setup control gets the current file name before loadXML is called, so
            ' it opens showing the file the tree is built from.
            Dim fsqle As New FormSQLExplorerConfiguration
            fsqle.UserControlSQLExplorerSetup1.xmlfilename = _curPath
            fsqle.UserControlSQLExplorerSetup1.loadXML()

            If fsqle.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.ButtonItemDisconnect.Enabled = False
                ' Servers in the old tree are disconnected before the tree is replaced; an empty
                ' tree has nothing to close.
                If Me.AdvTreeObject.Nodes.Count > 0 Then
                    disconnectServers(AdvTreeObject.Nodes)
                End If
                ' The separator is set before deserializing, so the full paths of the rebuilt
                ' nodes are joined with a backslash.
                Me.AdvTreeObject.PathSeparator = "\"
                _runscriptfirsttime = True
                Me.ButtonItemConnect.Enabled = False
                DeserializeTreeViewSQL(Me.AdvTreeObject, _curPath, True)
                ' The old selection may belong to a node that no longer exists, so the property
                ' grid is cleared.
                Me.PropertyGridMain.SelectedObject = Nothing
                ' A non-empty server list enables only Connect. Every other action stays off until
                ' a connection is made. When getserverlist returns "", Connect is disabled as
                ' well, so nothing can be started from an empty tree.
                If Not getserverlist(Me.AdvTreeObject.Nodes) = "" Then
                    Me.ButtonItemConnect.Enabled = True
                    Me.ButtonItemRefresh.Enabled = False
                    Me.RefreshToolStripMenuItem.Enabled = False
                    Me.ConnectServerToolStripMenuItem.Enabled = False
                    Me.DisconnectServerToolStripMenuItem.Enabled = False
                    Me.InsertSelectScripttToolStripMenuItem.Enabled = False
                    Me.InsertCmdletFragmentToolStripMenuItem.Enabled = False
                    Me.SetPSPathToolStripMenuItem.Enabled = False
                Else
                    Me.ButtonItemConnect.Enabled = False
                    Me.ButtonItemRefresh.Enabled = False
                    Me.RefreshToolStripMenuItem.Enabled = False
                    Me.ConnectServerToolStripMenuItem.Enabled = False
                    Me.DisconnectServerToolStripMenuItem.Enabled = False
                    Me.InsertSelectScripttToolStripMenuItem.Enabled = False
                    Me.InsertCmdletFragmentToolStripMenuItem.Enabled = False
                    Me.SetPSPathToolStripMenuItem.Enabled = False
                End If

                ' A failure while filling the grid is only logged. The tree reload above stays in
                ' effect.
                Try
                    Dim _taskTable As DataTable = _TasksDatabase.Tables("Tasks")

                    ' The grid is cleared first, so reloading twice does not list each task twice.
                    Me.DataGridViewXTask.Rows.Clear()

                    ' Each table row becomes an SQLTaskItem. A DBNull column turns into "" through
                    ' ToString, so missing values show as empty cells.
                    For Each _row As DataRow In _taskTable.Rows
                        Dim taskItem As New SQLTaskItem
                        taskItem.FullPath = _row("Fullpath").ToString
                        taskItem.GUID = _row("GUID").ToString
                        taskItem.Display = _row("Display").ToString
                        taskItem.Description = _row("Description").ToString
                        taskItem.Script = _row("Script").ToString
                        taskItem.Parameter = _row("Parameter").ToString
                        taskItem.FolderGUID = _row("FolderGUID").ToString
                        taskItem.Confirm = _row("Confirm").ToString
                        taskItem.Log = _row("Log").ToString

                        ' Column layout shared with the add methods: 0 icon, 1 Display, 2
                        ' Description, 3 GUID, 4 Script, 5 FolderGUID. FullPath, Parameter,
                        ' Confirm and Log have no cell and are reached only through the row's Tag.
                        Dim rowindex As Integer = Me.DataGridViewXTask.Rows.Add()
                        CType(Me.DataGridViewXTask.Rows.Item(rowindex).Cells(0), DataGridViewImageCell).Value = Me.imageList1.Images(0)
                        Me.DataGridViewXTask.Rows.Item(rowindex).Cells(1).Value = taskItem.Display
                        Me.DataGridViewXTask.Rows.Item(rowindex).Cells(2).Value = taskItem.Description
                        Me.DataGridViewXTask.Rows.Item(rowindex).Cells(3).Value = taskItem.GUID
                        Me.DataGridViewXTask.Rows.Item(rowindex).Cells(4).Value = taskItem.Script
                        Me.DataGridViewXTask.Rows.Item(rowindex).Cells(5).Value = taskItem.FolderGUID
                        Me.DataGridViewXTask.Rows.Item(rowindex).Tag = taskItem
                        ' The task's script text is shown as the tooltip of the name cell.
                        Me.DataGridViewXTask.Rows.Item(rowindex).Cells(1).ToolTipText = taskItem.Script
                        Me.DataGridViewXTask.Update()
                    Next
                    Me.DataGridViewXTask.Update()

                    ' Sorting runs once after all rows are added, so row 0 is the task whose
                    ' Display comes first alphabetically, and that row is selected.
                    Me.DataGridViewXTask.Sort(Me.DataGridViewXTask.Columns(1), ListSortDirection.Ascending)
                    If Me.DataGridViewXTask.Rows.Count > 0 Then
                        Me.DataGridViewXTask.Rows(0).Selected = True
                    End If


                Catch ex As Exception
                    CLog.WriteLog("Error saving task: " & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
                End Try


            End If

        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Reads every entry of a PropertyGrid through its non-public "gridView" field and
    ''' GetAllGridEntries method (on Mono, from its root item). It returns Nothing when the call
    ''' fails, so callers must check for Nothing.
    ''' </summary>
    Public Function GetAllGridEntries(ByVal grid As System.Windows.Forms.PropertyGrid) As System.Windows.Forms.GridItemCollection
        Dim collection As GridItemCollection = Nothing

        Try

            ' Mono's grid has no gridView: there the entries are its root's categories and their
            ' properties, gathered into a collection of the same kind.
            If grid.[GetType]().GetField("gridView", BindingFlags.Instance Or BindingFlags.NonPublic) Is Nothing Then
                ' GridItemCollection has no public constructor, so it is created with nonPublic
                ' set to True.
                collection = CType(Activator.CreateInstance(GetType(GridItemCollection), True), GridItemCollection)
                ' Add is not public on GridItemCollection either, so it is found by reflection and
                ' called through Invoke.
                Dim add As MethodInfo = GetType(GridItemCollection).GetMethod("Add", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
                ' Only one level below each category is gathered. For a root holding category A
                ' with properties a1 and a2 and category B with b1, the collection is A, a1, a2,
                ' B, b1.
                For Each entry As GridItem In CType(grid.[GetType]().GetProperty("RootGridItem", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(grid, Nothing), GridItem).GridItems
                    add.Invoke(collection, New Object() {entry})
                    If entry.GridItemType = GridItemType.Category Then
                        For Each item As GridItem In entry.GridItems
                            add.Invoke(collection, New Object() {item})
                        Next
                    End If
                Next
                Return collection
            End If
            ' On the .NET grid, the internal view object lists the entries itself. TryCast gives
            ' Nothing if that call returns anything other than a GridItemCollection.
            Dim view As Object = grid.[GetType]().GetField("gridView", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(grid)
            collection = TryCast(view.[GetType]().InvokeMember("GetAllGridEntries", BindingFlags.InvokeMethod Or BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, view, Nothing), GridItemCollection)
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try


        ' Still Nothing here when reflection threw, because the exception is logged and not
        ' rethrown.
        Return collection

    End Function

    ''' <summary>
    ''' Shows the shared open-file dialog and returns the chosen path, or "" when the user cancels;
    ''' callers test for "". The filter defaults to XML documents.
    ''' </summary>
    Private Function AskForPath(ByVal title As String, Optional ByVal filter As String = "XML Document|*.xml") As String

        Dim _res As DialogResult

        With Me.OpenFileDialogsScript
            .Title = title
            ' FileName is cleared so the dialog does not preselect the file chosen last time.
            .FileName = ""
            .Filter = filter
            .FilterIndex = 0
            _res = .ShowDialog

            If _res = Windows.Forms.DialogResult.OK Then
                Return .FileName
            Else
                Return ""
            End If
        End With

    End Function

    ''' <summary>
    ''' Reads the parameters of the first PowerShell param(...) block in def. It walks the
    ''' characters with a bracket depth that starts at 1 and a state: 0 waiting, 1 variable name, 2
    ''' default value, 5 type in brackets. After the switch, each character is added to the buffer
    ''' of the current state, including the character that opened it. So _parameter starts with "$",
    ''' _content with "=" and _type with "[", which is why each is cut with Substring(1). Returns an
    ''' empty list when there is no "param" or no "(" after it.
    ''' </summary>
    Private Function GetParam(ByVal def As String) As SQLParameterItemCollection

        Dim Paramlist As New SQLParameterItemCollection

        Try

            ' A backtick before a line break continues a line in PowerShell, so both are removed
            ' to join the parameter declaration into one line.
            def = def.Replace("`" & vbCrLf, "")


            Dim Paramindex As Integer
            ' The search ignores case and takes the first "param" anywhere in the text, even
            ' inside a word or a comment.
            Paramindex = def.ToLower.IndexOf("param")
            If Paramindex = -1 Then
                Return Paramlist
            End If

            Paramindex = def.ToLower.IndexOf("(", Paramindex)
            If Paramindex = -1 Then
                Return Paramlist
            End If

            Dim _instr As String = ""
            Dim _inquote As Boolean = False

            Dim i As Integer
            Dim _bracketcount As Integer = 1
            Dim _result As String = ""
            Dim _state As Integer = 0
            Dim _parameter As String = ""
            Dim _content As String = ""
            Dim _type As String = ""
            Dim sTmp As String

            ' Scanning starts just after the opening bracket and stops at the ")" that brings the
            ' depth back to 0.
            For i = Paramindex + 1 To def.Length - 1

                Dim c As Char = Nothing
                Try
                    c = CType(def.Substring(i, 1), Char)
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
                End Try


                ' Quoted text still flows into the current buffer below. Only separators and
                ' brackets inside quotes are ignored, so a default of 'a,b' stays one value,
                ' quotes included.
                If _inquote = False Then
                    'outside a quote

                    Select Case c
                        Case "'"c, """"c
                            _inquote = True
                            _instr = c
                            Exit Select
                        ' "[" starts a type only from state 0. A second "[" inside a type, as in
                        ' [string[]], keeps state 5 and is added to _type.
                        Case "["c
                            If _state = 0 Then
                                _state = 5
                            End If
                            Exit Select
                        ' "]" returns to state 0 and is not itself added, so [int] leaves _type as
                        ' "[int".
                        Case "]"c
                            _state = 0
                            Exit Select
                        ' Round brackets only change the depth. Attribute arguments such as
                        ' Parameter(...) therefore do not end the block.
                        Case "("c
                            _bracketcount += 1
                            Exit Select
                        ' Only the closing bracket of the param block gets past this check. It
                        ' saves the last parameter the same way "," does, then leaves the loop so
                        ' the script body is never scanned.
                        Case ")"c
                            _bracketcount -= 1
                            If _bracketcount > 0 Then
                                Exit Select
                            End If

                            '--------------------------------------------
                            'reset and create default parameter
                            '--------------------------------------------
                            _state = 4
                            Dim sDefault As String = ""
                            Dim sParamtype As String = ""

                            Dim bHasProperty As Boolean = False

                            If Not _type = "" Then
                                ' For [string[]], _type holds "[string[" because both "]" are
                                ' dropped. Adding "]" gives "[string[]", and Substring(1) then
                                ' gives "string[]".
                                If _type.EndsWith("[") Then
                                    _type += "]"
                                End If

                                ' An attribute such as [Parameter(Mandatory=$true)] [string] also
                                ' ends up in _type. Its "=" and "$true" go to _content, which is
                                ' cleared again when "$" starts the name.
                                If _type.ToLower.Contains("parameter(") Then
                                    bHasProperty = True
                                End If

                                If bHasProperty = False Then
                                    sParamtype = _type.Substring(1)

                                    If Not _content = "" Then
                                        ' "= 5" from "$x = 5" becomes "5": trim, drop the leading
                                        ' "=", trim again.
                                        sDefault &= _content.Trim.Substring(1).Trim
                                    End If
                                Else
                                    ' For "[Parameter(Mandatory[string" the text after
                                    ' "parameter(" is "Mandatory[string", and the part after its
                                    ' "[" gives the type "string". With no second bracket the type
                                    ' stays "".
                                    If _type.ToLower.IndexOf("parameter(") > 0 Then
                                        Dim sTMPType As String = _type.Substring(_type.ToLower.IndexOf("parameter(") + 10)
                                        _type = _type.Substring(_type.ToLower.IndexOf("parameter(") + 10)

                                        If _type.Contains("[") Then
                                            sParamtype = _type.Substring(_type.IndexOf("[") + 1)
                                        Else
                                            sParamtype = ""
                                        End If

                                    Else
                                        sParamtype = _type.Substring(1)
                                    End If

                                    If Not _content = "" Then
                                        sDefault &= _content.Trim.Substring(1).Trim
                                    End If

                                End If
                            Else
                                If Not _content = "" Then
                                    sDefault &= _content.Trim.Substring(1).Trim
                                End If
                            End If

                            Try
                                If Not _parameter = "" Then
                                    ' The leading "$" is dropped and the rest trimmed. A space
                                    ' before "=" is added to the name while in state 1, and the
                                    ' trim removes it.
                                    sTmp = _parameter.Substring(1).Trim

                                    ' A braced name such as ${my var} gives "{my var}". Taking
                                    ' from index 1 up to the last "}" leaves "my var".
                                    If sTmp.StartsWith("{") Then
                                        sTmp = sTmp.Substring(1, sTmp.LastIndexOf("}") - 1)
                                    End If

                                    Dim sParam As New SQLParameterItem
                                    sParam.sParameter = sTmp
                                    sParam.sType = sParamtype
                                    sParam.sDefault = sDefault
                                    Paramlist.Add(sParam)
                                    _parameter = ""
                                    _content = ""
                                    _type = ""
                                End If

                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
                            End Try


                            _result = ""
                            _content = ""
                            _type = ""
                            Exit For
                        ' A comma at depth 1 ends one parameter and saves it the same way the
                        ' closing bracket does. It then returns to state 0 so the next "$" or "["
                        ' starts the following parameter.
                        Case ","c

                            '--------------------------------------------
                            'reset and create default parameter
                            '--------------------------------------------
                            Dim sDefault As String = ""
                            Dim sParamtype As String = ""

                            Dim bHasProperty As Boolean = False

                            ' Type rules are the same as at the closing bracket: no type gives "",
                            ' a plain [int] gives "int", and an attribute type takes the text
                            ' after the "[" that follows "parameter(".
                            If Not _type = "" Then
                                If _type.EndsWith("[") Then
                                    _type += "]"
                                End If

                                If _type.ToLower.Contains("parameter(") Then
                                    bHasProperty = True
                                End If

                                If bHasProperty = False Then
                                    sParamtype = _type.Substring(1)

                                    If Not _content = "" Then
                                        sDefault &= _content.Trim.Substring(1).Trim
                                    End If
                                Else
                                    If _type.ToLower.IndexOf("parameter(") > 0 Then
                                        Dim sTMPType As String = _type.Substring(_type.ToLower.IndexOf("parameter(") + 10)
                                        _type = _type.Substring(_type.ToLower.IndexOf("parameter(") + 10)

                                        If _type.Contains("[") Then
                                            sParamtype = _type.Substring(_type.IndexOf("[") + 1)
                                        Else
                                            sParamtype = ""
                                        End If

                                    Else
                                        sParamtype = _type.Substring(1)
                                    End If

                                    If Not _content = "" Then
                                        sDefault &= _content.Trim.Substring(1).Trim
                                    End If

                                End If
                            Else
                                If Not _content = "" Then
                                    sDefault &= _content.Trim.Substring(1).Trim
                                End If
                            End If

                            Try
                                ' Nothing is added when no "$" name was read, so a stray comma or
                                ' an empty param() adds no parameter.
                                If Not _parameter = "" Then
                                    sTmp = _parameter.Substring(1).Trim

                                    If sTmp.StartsWith("{") Then
                                        sTmp = sTmp.Substring(1, sTmp.LastIndexOf("}") - 1)
                                    End If
                                    Dim sParam As New SQLParameterItem
                                    sParam.sParameter = sTmp
                                    sParam.sType = sParamtype
                                    sParam.sDefault = sDefault
                                    Paramlist.Add(sParam)
                                    _parameter = ""
                                    _content = ""
                                    _type = ""

                                End If
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
                            End Try

                            _result = ""
                            _content = ""
                            _type = ""
                            _state = 0
                            Exit Select
                        ' "$" starts a name only from state 0. Inside a type or default, such as
                        ' "= $true", it stays part of that buffer.
                        Case "$"c
                            If _state = 0 Then
                                _state = 1
                                _content = ""
                                Exit Select
                            Else
                                Exit Select
                            End If
                        ' "=" outside quotes switches to the default value from any state,
                        ' including inside attribute brackets.
                        Case "="c

                            _content = ""
                            _state = 2

                        Case Else
                    End Select

                Else
                    'in a quote

                    If c = _instr Then
                        _inquote = False
                        _instr = ""
                    Else
                        _result &= c
                    End If


                End If

                Select Case _state
                    Case 1
                        _parameter &= c
                    Case 2
                        _content &= c
                    Case 5
                        _type &= c
                End Select

            Next


        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try

        ' On an exception the parameters gathered so far are returned.
        Return Paramlist

    End Function

    ''' <summary>
    ''' Parses a parameter string made of records ended by "|Z|", each with four fields split by
    ''' "|X|": name, type, default and property. "a|X|int|X|5|X|p|Z|" gives one item. A record with
    ''' fewer than four fields throws at the missing index, and the items parsed before it are
    ''' returned.
    ''' </summary>
    Private Function ParseProperty(ByVal paramstring As String) As SQLParameterItemCollection
        Dim res As New SQLParameterItemCollection
        Try

            For Each s In paramstring.Split(New String() {"|Z|"}, StringSplitOptions.RemoveEmptyEntries)
                Dim item As New SQLParameterItem
                item.sParameter = s.Split(New String() {"|X|"}, StringSplitOptions.None)(0)
                item.sType = s.Split(New String() {"|X|"}, StringSplitOptions.None)(1)
                item.sDefault = s.Split(New String() {"|X|"}, StringSplitOptions.None)(2)
                item.sProperty = s.Split(New String() {"|X|"}, StringSplitOptions.None)(3)
                res.Add(item)
            Next

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try

        Return res

    End Function

    ''' <summary>
    ''' Creates a task from the text of the active editor. The text's parameters fill the new-task
    ''' dialog, and on OK the task is added to the grid and to the Tasks table, which is then saved
    ''' to disk.
    ''' </summary>
    Private Sub AddScriptEditor()

        Try
            Dim script As String = ""
            Dim content As String = ""
            Dim scriptTitle As String = ""
            GlobalVars._mainapp.GetScriptPath(script, content, True, scriptTitle)
            ' content and scriptTitle are read after GetScriptPath. Blank content means there is
            ' no editor text, and the method stops with a message.
            If content.Trim = "" Then
                MessageBoxEx.Show(Me, "No active editor selected.", "Add script", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Dim param As SQLParameterItemCollection = GetParam(content)

            Dim frmtask As New FormNewSQLTask
            frmtask.Taskname = scriptTitle
            frmtask.fullpath = currentfullpath
            ' The parsed parameters go to the dialog together with the current gc value and the
            ' read-only flag.
            frmtask.setupProperty(param, currentgc, _readOnly)
            frmtask.Script = content
            ' Confirm and Log are strings, and the dialog opens with both set to "true".
            frmtask.Confirm = "true"
            frmtask.Log = "true"
            ' The dialog starts with the current folder GUID as its Key, and the Key it returns is
            ' stored as the task's FolderGUID.
            frmtask.Key = currentguid

            If frmtask.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim taskItem As New SQLTaskItem
                taskItem.FullPath = frmtask.fullpath
                ' Each saved task gets a new GUID, so adding the same script twice creates two
                ' separate tasks.
                taskItem.GUID = getGUID()
                taskItem.Display = frmtask.Taskname
                taskItem.Description = frmtask.Description
                taskItem.Script = content
                taskItem.Parameter = frmtask.Parameter.ToString
                taskItem.FolderGUID = frmtask.Key
                taskItem.Confirm = frmtask.Confirm
                taskItem.Log = frmtask.Log
                ' Same cell layout as EditSystemExplorer, so a new row looks like a reloaded one.
                Dim rowindex As Integer = Me.DataGridViewXTask.Rows.Add()
                CType(Me.DataGridViewXTask.Rows.Item(rowindex).Cells(0), DataGridViewImageCell).Value = Me.imageList1.Images(0)
                Me.DataGridViewXTask.Rows.Item(rowindex).Cells(1).Value = taskItem.Display
                Me.DataGridViewXTask.Rows.Item(rowindex).Cells(2).Value = taskItem.Description
                Me.DataGridViewXTask.Rows.Item(rowindex).Cells(3).Value = taskItem.GUID
                Me.DataGridViewXTask.Rows.Item(rowindex).Cells(4).Value = taskItem.Script
                Me.DataGridViewXTask.Rows.Item(rowindex).Cells(5).Value = taskItem.FolderGUID
                Me.DataGridViewXTask.Rows.Item(rowindex).Tag = taskItem
                Me.DataGridViewXTask.Rows.Item(rowindex).Cells(1).ToolTipText = taskItem.Script
                Me.DataGridViewXTask.Update()

                ' After sorting, the selection goes to the first row alphabetically, which is not
                ' necessarily the task just added.
                Me.DataGridViewXTask.Sort(Me.DataGridViewXTask.Columns(1), ListSortDirection.Ascending)
                If Me.DataGridViewXTask.Rows.Count > 0 Then
                    Me.DataGridViewXTask.Rows(0).Selected = True
                End If

                'Save Changes to Database
                Try

                    Dim nrow As DataRow
                    ' The new row uses the column names that EditSystemExplorer reads back, so a
                    ' saved task can be reloaded.
                    nrow = _TasksDatabase.Tables("Tasks").NewRow

                    nrow("Fullpath") = taskItem.FullPath
                    nrow("GUID") = taskItem.GUID
                    nrow("Display") = taskItem.Display
                    nrow("Description") = taskItem.Description
                    nrow("Script") = taskItem.Script
                    nrow("Parameter") = taskItem.Parameter
                    nrow("FolderGUID") = taskItem.FolderGUID
                    nrow("Confirm") = taskItem.Confirm
                    nrow("Log") = taskItem.Log

                    _TasksDatabase.Tables("Tasks").Rows.Add(nrow)
                    ' AcceptChanges marks the table as unchanged before it is written to
                    ' _curtaskfile. If this block fails, the error is only logged and the grid row
                    ' added above stays.
                    _TasksDatabase.AcceptChanges()

                    SaveTasksDatabase(_curtaskfile)

                Catch ex As Exception
                    CLog.WriteLog("Error saving task :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
                End Try


            End If

        Catch ex As Exception
            CLog.WriteLog("Error inserting script from editor: " & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Creates a task from a .ps1 file the user picks, following the same dialog, grid and save
    ''' steps as AddScriptEditor.
    ''' </summary>
    Private Sub AddScriptFile()


        Try

            ' A cancelled dialog returns "", so the method stops without a message.
            Dim scriptfile As String = AskForPath("Select Script File", "PowerShell-Script|*.ps1")
            If scriptfile = "" Then
                Return
            End If

            Dim _extension As String = System.IO.Path.GetExtension(scriptfile)

            ' The test only checks that the extension contains "ps1". ".ps1" passes, and so does
            ' ".ps1xml".
            If _extension.ToLower.Contains("ps1") = False Then
                MessageBoxEx.Show(Me, "Explorer tasks only support PowerShell scripts.", "Unsupported Format", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            Else
                'get script content
                If Not System.IO.File.Exists(scriptfile) Then
                    ' A path that no longer exists ends the method without a message.
                    Return
                End If
            End If

            Dim reader As New StreamReader(scriptfile)
            Dim content As String = reader.ReadToEnd
            reader.Close()

            ' A file that is empty or contains only whitespace is refused, because there is no
            ' script to store.
            If content.Trim = "" Then
                MessageBoxEx.Show(Me, "No script selected.", "Add script", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If


            Dim param As SQLParameterItemCollection = GetParam(content)

            Dim frmtask As New FormNewSQLTask

            ' The task name starts as the file name with its extension, for example "Backup.ps1",
            ' and can be changed in the dialog.
            frmtask.Taskname = System.IO.Path.GetFileName(scriptfile)
            frmtask.fullpath = currentfullpath

            frmtask.setupProperty(param, currentgc, _readOnly)
            frmtask.Script = content
            frmtask.Confirm = "true"
            frmtask.Log = "true"
            frmtask.Key = currentguid

            If frmtask.ShowDialog = Windows.Forms.DialogResult.OK Then

                Dim taskItem As New SQLTaskItem
                taskItem.FullPath = frmtask.fullpath
                taskItem.GUID = getGUID()
                taskItem.Display = frmtask.Taskname
                taskItem.Description = frmtask.Description
                taskItem.Script = content
                taskItem.Parameter = frmtask.Parameter.ToString
                taskItem.FolderGUID = frmtask.Key
                taskItem.Confirm = frmtask.Confirm
                taskItem.Log = frmtask.Log

                ' The row is added in the same cell layout as the reload and the editor path.
                Dim rowindex As Integer = Me.DataGridViewXTask.Rows.Add()
                CType(Me.DataGridViewXTask.Rows.Item(rowindex).Cells(0), DataGridViewImageCell).Value = Me.imageList1.Images(0)
                Me.DataGridViewXTask.Rows.Item(rowindex).Cells(1).Value = taskItem.Display
                Me.DataGridViewXTask.Rows.Item(rowindex).Cells(2).Value = taskItem.Description
                Me.DataGridViewXTask.Rows.Item(rowindex).Cells(3).Value = taskItem.GUID
                Me.DataGridViewXTask.Rows.Item(rowindex).Cells(4).Value = taskItem.Script
                Me.DataGridViewXTask.Rows.Item(rowindex).Cells(5).Value = taskItem.FolderGUID
                Me.DataGridViewXTask.Rows.Item(rowindex).Tag = taskItem
                Me.DataGridViewXTask.Rows.Item(rowindex).Cells(1).ToolTipText = taskItem.Script
                Me.DataGridViewXTask.Update()

                Me.DataGridViewXTask.Sort(Me.DataGridViewXTask.Columns(1), ListSortDirection.Ascending)
                If Me.DataGridViewXTask.Rows.Count > 0 Then
                    Me.DataGridViewXTask.Rows(0).Selected = True
                End If

                'Save Changes to Database
                Try

                    Dim nrow As DataRow
                    nrow = _TasksDatabase.Tables("Tasks").NewRow

                    nrow("Fullpath") = taskItem.FullPath
                    nrow("GUID") = taskItem.GUID
                    nrow("Display") = taskItem.Display
                    nrow("Description") = taskItem.Description
                    nrow("Script") = taskItem.Script
                    nrow("Parameter") = taskItem.Parameter
                    nrow("FolderGUID") = taskItem.FolderGUID
                    nrow("Confirm") = taskItem.Confirm
                    nrow("Log") = taskItem.Log

                    _TasksDatabase.Tables("Tasks").Rows.Add(nrow)
                    _TasksDatabase.AcceptChanges()
                    ' The table is saved only after the row is added and AcceptChanges has run.
                    SaveTasksDatabase(_curtaskfile)

                Catch ex As Exception
                    CLog.WriteLog("Error saving task: " & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
                End Try

            End If

        Catch ex As Exception
            CLog.WriteLog("Error inserting script from file: " & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try


    End Sub


#End Region


#Region "Code for Integration"

#Region " Attributes "


#End Region

#End Region

End Class
