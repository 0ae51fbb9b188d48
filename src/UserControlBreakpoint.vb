' Lists PowerShell debugger breakpoints and editor-gutter breakpoints together in one grid, and
' turns the user's add, remove, enable and disable actions into Set-, Remove-, Enable- and
' Disable-PSBreakpoint commands run through _mainapp. RefreshInfo applies one debugger update
' (Set, Removed, Enabled, Disabled) to the grid. RefreshBreakpointInfo throws every row away and
' rebuilds the grid from the open editors through AddBreakPoint. The command methods never edit
' rows themselves; rows change only when RefreshInfo, AddBreakPoint, RemoveBreakPoint or a rebuild
' runs. A row's Tag tells its origin: Nothing for a debugger row, a temp-name string for an editor
' row, and a Dictionary for a quick-click row, which navigation and filtering treat differently.
Imports System.ComponentModel
Imports System.IO
Imports System.Management.Automation
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class UserControlBreakpoint

    ''' <summary>
    ''' Delegate shapes matching RefreshInfo and RefreshBreakpointInfo, so each method can call
    ''' itself again on the UI thread through Control.Invoke when it is reached from another thread.
    ''' </summary>
    Public Delegate Sub _RefreshInfo(ByVal e As BreakpointUpdatedEventArgs)
    Public Delegate Sub _RefreshBreakpointInfo()

#Region " Member variables "
    ''' <summary>
    ''' Lock taken only by RefreshBreakpointInfo, so two full rebuilds of the grid never interleave.
    ''' </summary>
    Private _locker As New Object
    ''' <summary>
    ''' True while a grid update is in progress. RefreshBreakpointInfo returns at once if it finds
    ''' it set. RefreshInfo and AddBreakPoint also set it and clear it on exit, so the nested
    ''' AddBreakPoint calls inside a rebuild reset it to False before the rebuild finishes.
    ''' </summary>
    Private _refreshing As Boolean = False
    ''' <summary>
    ''' Set to LineBreakPoint by the constructor.
    ''' </summary>
    Private _type As BPType
#End Region

#Region " Structure & Enums "
    ''' <summary>
    ''' Kind of breakpoint held in BreakpointResultItem.Type. RefreshInfo picks it from the runtime
    ''' breakpoint class. Add uses it to choose the Set-PSBreakpoint parameters, and the grid uses
    ''' it for the Id tooltip and for greying cells that do not apply.
    ''' </summary>
    Public Enum BPType As Integer
        LineBreakPoint = 1
        CommandBreakPoint = 2
        VariableBreakPoint = 3
    End Enum
#End Region

#Region " Public Events "
    ''' <summary>
    ''' Raised by RemoveSelected1 once for each selected editor row, with the row's temp-name Tag
    ''' and a zero-based line number held as text.
    ''' </summary>
    Public Event eRemoveBreakPoint(ByVal tempfile As String, ByVal line As String)
#End Region

#Region " Console breakpoint "

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.        
        _type = BPType.LineBreakPoint
    End Sub

    ''' <summary>
    ''' Rebuilds the grid only from breakpoints drawn in open editors. Debugger rows added by
    ''' RefreshInfo are cleared as well. For each dock item whose first child control is an editor,
    ''' it works out a display name and adds one row through AddBreakPoint for every document line
    ''' carrying a "Breakpoint" span indicator.
    ''' </summary>
    Public Sub RefreshBreakpointInfo()

        ' Invoke blocks the calling thread until the rebuild has run on the UI thread.
        If InvokeRequired Then
            Invoke(New _RefreshBreakpointInfo(AddressOf RefreshBreakpointInfo))
            Exit Sub
        End If

        ' Skips a rebuild requested while another grid update still has the flag set; the request
        ' is dropped, not queued.
        If _refreshing Then Exit Sub
        SyncLock _locker
            Try
                Dim item As New BreakpointResultItem

                _refreshing = True

                ' Delete all rows
                Dim sEditor As UserControlEditorBase = Nothing

                With DataGridViewXBreakpoint
                    .SuspendLayout()
                    ' Every row goes, whatever its Tag, before the editor rows are added again.
                    .Rows.Clear()
                    For Each editor As DevComponents.DotNetBar.DockContainerItem In _mainapp.BarMainApp.Items
                        ' Dock items that are already disposed are skipped before their Control is
                        ' touched.
                        If (editor.IsDisposed) Then
                            Continue For
                        End If
                        ' Only dock items whose first child control is a UserControlEditorBase
                        ' count as editors; any other item is passed over.
                        If ((CType(editor, DevComponents.DotNetBar.BaseItem)).Control.Controls.Count > 0 AndAlso TypeOf (CType(editor, DevComponents.DotNetBar.BaseItem)).Control.Controls.Item(0) Is UserControlEditorBase) Then
                            sEditor = CType((CType(editor, DevComponents.DotNetBar.BaseItem)).Control.Controls.Item(0), UserControlEditorBase)
                            Dim fullname As String = sEditor.SyntaxEditorMain.Document.Filename
                            ' A filename of the form "~<name>.xml<rest>" is cut to <rest>. For
                            ' "~abc.xml\x.ps1", dropping the tilde gives "abc.xml\x.ps1",
                            ' IndexOf(".xml") is 3, and Substring(7) leaves "\x.ps1". Because this
                            ' is And rather than AndAlso, both tests always run.
                            If ((fullname.StartsWith("~")) And (fullname.Contains(".xml"))) Then
                                fullname = fullname.Substring(1)
                                fullname = fullname.Substring(fullname.IndexOf(".xml") + 4)
                            End If
                            ' An unsaved document has no filename, so the dock item's text is used
                            ' instead, with one trailing asterisk dropped: "Script1*" becomes
                            ' "Script1".
                            If fullname = "" Then
                                fullname = CType(editor, DevComponents.DotNetBar.BaseItem).ToString
                                If fullname.EndsWith("*") Then
                                    fullname = fullname.Substring(0, fullname.Length - 1)
                                End If
                            End If
                            For Each line As ActiproSoftware.SyntaxEditor.DocumentLine In sEditor.SyntaxEditorMain.Document.Lines
                                If (line.SpanIndicators.Contains("Breakpoint")) Then
                                    ' DocumentLine.Index is zero-based, so index 9 is shown as
                                    ' line "10". The row Tag is the editor's _mytempname, which
                                    ' RemoveBreakPoint and UpdateBreakPoint later match on.
                                    _mainapp.UserControlBreakpoint1.AddBreakPoint(sEditor._mytempname, fullname, (line.Index + 1).ToString)
                                End If
                            Next
                        End If
                    Next
                    ' The selection is cleared just below, so the remove button starts disabled.
                    ButtonItemRemoveSelected.Enabled = False

                    .Refresh()
                    .ResumeLayout()
                    .ClearSelection()

                End With
            Catch ex As Exception
                ' Failures are logged and not rethrown. The flag reset after the Try still runs,
                ' so a failed rebuild does not block later ones.
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            Finally
            End Try
            _refreshing = False
        End SyncLock
    End Sub

    Public Function CheckMultipleBreakpointDisable(ByVal line As Integer, ByVal script As String) As Integer
        Dim dic As Dictionary(Of Integer, System.Management.Automation.LineBreakpoint) = breakpintDictionary.Item(script)
        Dim num As Integer = 0

        For Each key As Integer In dic.Keys
            If ((dic(key).Line = line) And (dic(key).Enabled = False)) Then
                num = num + 1
            End If
        Next

        Return num
    End Function

    ''' <summary>
    ''' Returns True at the first enabled breakpoint found on the line, and False when none is
    ''' enabled or none sits on it.
    ''' </summary>
    Public Function CheckMultipleBreakpointEnable(ByVal line As Integer, ByVal script As String) As Boolean
        Dim dic As Dictionary(Of Integer, System.Management.Automation.LineBreakpoint) = breakpintDictionary.Item(script)

        For Each key As Integer In dic.Keys
            If ((dic(key).Line = line) And (dic(key).Enabled = True)) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Joins the dictionary keys of every breakpoint on the line with commas: keys 2 and 7 give
    ''' "2,7". With no match the result stays Nothing. Otherwise the trailing comma is cut off.
    ''' </summary>
    Public Function CheckMultipleBreakpointSet(ByVal line As Integer, ByVal script As String) As String
        Dim str As String = Nothing
        Dim dic As Dictionary(Of Integer, System.Management.Automation.LineBreakpoint) = breakpintDictionary.Item(script)

        For Each key As Integer In dic.Keys
            If (dic(key).Line = line) Then
                str = str & key & ","
            End If
        Next
        If str IsNot Nothing Then
            Return str.Substring(0, str.Length() - 1)
        End If

        Return str
    End Function

    ''' <summary>
    ''' Searches only quick-click rows (Dictionary Tags; TryCast skips string and Nothing Tags) for
    ''' one whose "Tag" entry equals TagName, and returns that row's stored filename. It returns
    ''' Nothing when no row matches.
    ''' </summary>
    Public Function GetQuickClickFileIfBreakpointPresent(TagName As String) As String

        For Each row As DataGridViewRow In Me.DataGridViewXBreakpoint.Rows()
            Dim rowTag As Dictionary(Of String, String) = TryCast(row.Tag, Dictionary(Of String, String))
            If rowTag IsNot Nothing AndAlso rowTag.Item("Tag") = TagName Then
                Return rowTag.Item("filename")
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the Tag stored on a quick-click row. PositionFindInDocument reads these five keys
    ''' back to reopen the document and restore the editor, and GetQuickClickFileIfBreakpointPresent
    ''' looks rows up by the "Tag" entry.
    ''' </summary>
    Private Function UpdataTagForQuickClick(editor As PSEditorControl) As Dictionary(Of String, String)

        Dim tag As New Dictionary(Of String, String)
        tag.Add("filename", editor.SyntaxEditorMain.Document.Filename)
        tag.Add("nodeFullPath", editor.nodeFullPath)
        tag.Add("nodeIndex", editor.nodeIndex)
        tag.Add("Tag", editor.SyntaxEditorMain.Document.Tag)
        tag.Add("QCPath", editor.QCPath)

        Return tag
    End Function

    ''' <summary>
    ''' Applies one debugger notification to the grid. Line, command and variable breakpoints are
    ''' copied into a BreakpointResultItem. Disabled and Enabled swap the state image of the row
    ''' with the same Id, Removed deletes that row, and Set adds a new row. Any other breakpoint
    ''' class leaves the grid unchanged.
    ''' </summary>
    Public Sub RefreshInfo(ByVal e As BreakpointUpdatedEventArgs)

        If InvokeRequired Then
            ' The event args are passed on so the same update is applied once on the UI thread.
            Invoke(New _RefreshInfo(AddressOf RefreshInfo), New Object() {e})
            Exit Sub
        End If

        Try
            Dim item As New BreakpointResultItem
            _refreshing = True

            With DataGridViewXBreakpoint
                .SuspendLayout()

                ' Add rows
                If TypeOf e.Breakpoint Is LineBreakpoint Then
                    ' Line and Column are kept as text because the grid cells and
                    ' BreakpointResultItem hold them as strings.
                    Dim bpl As LineBreakpoint = CType(e.Breakpoint, LineBreakpoint)
                    item.action = IIf(bpl.Action Is Nothing, "", "")
                    item.Column = bpl.Column.ToString
                    item.Enabled = bpl.Enabled
                    item.HitCount = bpl.HitCount
                    item.Id = bpl.Id
                    item.Line = bpl.Line.ToString
                    ' A breakpoint not bound to a script has a Nothing Script, which is stored as
                    ' "". IIf evaluates both branches before it chooses.
                    item.Script = IIf(bpl.Script Is Nothing, "", bpl.Script)
                    item.Type = BPType.LineBreakPoint
                ElseIf TypeOf e.Breakpoint Is CommandBreakpoint Then
                    Dim bpc As CommandBreakpoint = CType(e.Breakpoint, CommandBreakpoint)
                    item.action = IIf(bpc.Action Is Nothing, "", "")
                    item.command = bpc.Command
                    item.Enabled = bpc.Enabled
                    item.HitCount = bpc.HitCount
                    item.Id = bpc.Id
                    item.Script = IIf(bpc.Script Is Nothing, "", bpc.Script)
                    item.Type = BPType.CommandBreakPoint
                ElseIf TypeOf e.Breakpoint Is VariableBreakpoint Then
                    Dim bpv As VariableBreakpoint = CType(e.Breakpoint, VariableBreakpoint)
                    item.action = IIf(bpv.Action Is Nothing, "", "")
                    item.Enabled = bpv.Enabled
                    item.HitCount = bpv.HitCount
                    item.Id = bpv.Id
                    item.Script = IIf(bpv.Script Is Nothing, "", bpv.Script)
                    item.Variable = bpv.Variable
                    item.Type = BPType.VariableBreakPoint
                Else
                    ' ResumeLayout is called before leaving so that it balances the SuspendLayout
                    ' above for breakpoint classes that are not handled.
                    .ResumeLayout()
                    Exit Sub
                End If


                ' Each branch finds rows by comparing the Id cell text with the breakpoint's Id.
                ' The first match wins, and an Id with no row (index left at -1) is ignored.
                Select Case e.UpdateType

                    Case BreakpointUpdateType.Disabled
                        Dim gRowIndex As Integer = -1
                        For Each r As DataGridViewRow In DataGridViewXBreakpoint.Rows
                            If (r.Cells("Id").Value = item.Id.ToString) Then
                                gRowIndex = r.Index
                                Exit For
                            End If
                        Next
                        If gRowIndex > -1 Then
                            ' Images(1) is the disabled picture and Images(0) the enabled one, the
                            ' same pairing that Set uses with its "Disabled" and "Enabled"
                            ' tooltips.
                            CType(DataGridViewXBreakpoint.Rows(gRowIndex).Cells("EnabledState"), DataGridViewImageCell).Value = ImageList1.Images(1)
                        End If
                    Case BreakpointUpdateType.Enabled
                        Dim gRowIndex As Integer = -1
                        For Each r As DataGridViewRow In DataGridViewXBreakpoint.Rows
                            If (r.Cells("Id").Value = item.Id.ToString) Then
                                gRowIndex = r.Index
                                Exit For
                            End If
                        Next
                        If gRowIndex > -1 Then
                            CType(DataGridViewXBreakpoint.Rows(gRowIndex).Cells("EnabledState"), DataGridViewImageCell).Value = ImageList1.Images(0)
                        End If
                    Case BreakpointUpdateType.Removed
                        Dim gRowIndex As Integer = -1
                        For Each r As DataGridViewRow In DataGridViewXBreakpoint.Rows
                            If (r.Cells("Id").Value = item.Id.ToString) Then
                                gRowIndex = r.Index
                                Exit For
                            End If
                        Next
                        If gRowIndex > -1 Then
                            DataGridViewXBreakpoint.Rows.Remove(DataGridViewXBreakpoint.Rows(gRowIndex))
                        End If
                    Case BreakpointUpdateType.Set

                        ' Rows.Add() appends an empty row and returns its index, which the cell
                        ' writes below use.
                        Dim rowIndex As Integer = DataGridViewXBreakpoint.Rows.Add()

                        If item.Enabled Then
                            CType(DataGridViewXBreakpoint.Rows(rowIndex).Cells("EnabledState"), DataGridViewImageCell).Value = ImageList1.Images(0)
                            DataGridViewXBreakpoint.Rows(rowIndex).Cells("EnabledState").ToolTipText = "Enabled"
                        Else
                            CType(DataGridViewXBreakpoint.Rows(rowIndex).Cells("EnabledState"), DataGridViewImageCell).Value = ImageList1.Images(1)
                            DataGridViewXBreakpoint.Rows(rowIndex).Cells("EnabledState").ToolTipText = "Disabled"
                        End If
                        DataGridViewXBreakpoint.Rows(rowIndex).Cells("Id").Value = item.Id.ToString
                        Select Case item.Type
                            Case BPType.LineBreakPoint
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Id").ToolTipText = "Line breakpoint"
                            Case BPType.CommandBreakPoint
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Id").ToolTipText = "Command breakpoint"
                            Case BPType.VariableBreakPoint
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Id").ToolTipText = "Variable breakpoint"
                        End Select
                        ' A Nothing Tag marks the row as a debugger row unless the quick-click
                        ' branch below replaces it with a Dictionary.
                        DataGridViewXBreakpoint.Rows(rowIndex).Tag = Nothing
                        DataGridViewXBreakpoint.Rows(rowIndex).Cells("Accessmode").Value = item.AccessMode
                        DataGridViewXBreakpoint.Rows(rowIndex).Cells("Action").Value = item.action
                        DataGridViewXBreakpoint.Rows(rowIndex).Cells("Command").Value = item.command
                        DataGridViewXBreakpoint.Rows(rowIndex).Cells("Hitcount").Value = item.HitCount
                        DataGridViewXBreakpoint.Rows(rowIndex).Cells("Line").Value = item.Line
                        DataGridViewXBreakpoint.Rows(rowIndex).Cells("Column").Value = item.Column
                        
                        ' When a quick-click editor is pending in BreakpointUpdateEditor, the row
                        ' shows that editor's nodeFullPath and gets the Dictionary Tag. Outside a
                        ' RefreshingConsoleBreakpoints batch the pending editor is cleared after
                        ' this one Set. Inside a batch every Set reuses it.
                        If BreakpointUpdateEditor IsNot Nothing AndAlso BreakpointUpdateEditor.SyntaxEditorMain.Document IsNot Nothing AndAlso CheckQuickClick(BreakpointUpdateEditor.SyntaxEditorMain) Then
                            DataGridViewXBreakpoint.Rows(rowIndex).Cells("Script").Value = BreakpointUpdateEditor.nodeFullPath
                            DataGridViewXBreakpoint.Rows(rowIndex).Tag = UpdataTagForQuickClick(BreakpointUpdateEditor)
                            If RefreshingConsoleBreakpoints = False Then
                                BreakpointUpdateEditor = Nothing
                            End If


                        Else

                            ' Without a pending quick-click editor, the row shows the script path
                            ' reported by the debugger, or "" when there is none.
                            DataGridViewXBreakpoint.Rows(rowIndex).Cells("Script").Value = item.Script

                        End If

                        DataGridViewXBreakpoint.Rows(rowIndex).Cells("Variable").Value = item.Variable

                        ' With the current-editor filter on, the new row is visible only when its
                        ' Script cell equals the active document's Filename. With the filter off
                        ' or no active editor, it is always visible.
                        If (CheckBoxItemCurrentEditor.Checked) Then
                            If _mainapp._ActiveEditor IsNot Nothing Then
                                If (.Rows(rowIndex).Cells("Script").Value = _mainapp._ActiveEditor.SyntaxEditorMain.Document.Filename) Then
                                    DataGridViewXBreakpoint.Rows(rowIndex).Visible = True
                                Else
                                    DataGridViewXBreakpoint.Rows(rowIndex).Visible = False
                                End If
                            Else
                                DataGridViewXBreakpoint.Rows(rowIndex).Visible = True
                            End If
                        Else
                            DataGridViewXBreakpoint.Rows(rowIndex).Visible = True
                        End If

                        ' Cells that do not apply to the breakpoint kind are greyed. Command and
                        ' variable rows also get their Line and Column cells blanked.
                        Select Case item.Type
                            Case BPType.LineBreakPoint
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Accessmode").Style.BackColor = Color.LightGray
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Command").Style.BackColor = Color.LightGray
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Variable").Style.BackColor = Color.LightGray
                            Case BPType.CommandBreakPoint
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Line").Value = ""
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Column").Value = ""
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Accessmode").Style.BackColor = Color.LightGray
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Line").Style.BackColor = Color.LightGray
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Column").Style.BackColor = Color.LightGray
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Variable").Style.BackColor = Color.LightGray
                            Case BPType.VariableBreakPoint
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Line").Value = ""
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Column").Value = ""
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Line").Style.BackColor = Color.LightGray
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Column").Style.BackColor = Color.LightGray
                                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Command").Style.BackColor = Color.LightGray
                        End Select

                End Select

                ' The selection is cleared just below, so the selection-based buttons start
                ' disabled and only Add stays available.
                ButtonItemAdd.Enabled = True
                ButtonItemRemoveSelected.Enabled = False
                ButtonItemEnableSelected.Enabled = False
                ButtonItemDisableSelected.Enabled = False

                .Refresh()
                .ResumeLayout()
                .ClearSelection()
            End With
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        _refreshing = False
    End Sub

    Private Sub ButtonItemScript_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemScript.Click
        ' Each column toggle sets one grid column's Visible to the toggle's Checked state; the
        ' remaining handlers below follow the same pattern.
        DataGridViewXBreakpoint.Columns("Script").Visible = ButtonItemScript.Checked
    End Sub

    Private Sub ButtonItemCommand_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemCommand.Click
        DataGridViewXBreakpoint.Columns("Command").Visible = ButtonItemCommand.Checked
    End Sub

    Private Sub ButtonItemVariable_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemVariable.Click
        DataGridViewXBreakpoint.Columns("Variable").Visible = ButtonItemVariable.Checked
    End Sub

    Private Sub ButtonItemLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemLine.Click
        DataGridViewXBreakpoint.Columns("Line").Visible = ButtonItemLine.Checked
    End Sub

    Private Sub ButtonItemColumn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemColumn.Click
        DataGridViewXBreakpoint.Columns("Column").Visible = ButtonItemColumn.Checked
    End Sub

    Private Sub ButtonItemAction_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemAction.Click
        DataGridViewXBreakpoint.Columns("Action").Visible = ButtonItemAction.Checked
    End Sub

    Private Sub ButtonItemAccessMode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemAccessMode.Click
        DataGridViewXBreakpoint.Columns("Accessmode").Visible = ButtonItemAccessMode.Checked
    End Sub

    Private Sub DataGridViewXBreakpoint_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewXBreakpoint.DoubleClick
        ' Double-clicking a row opens or selects its document and jumps to the breakpoint line.
        PositionFindInDocument()
    End Sub

    Private Sub DataGridViewXBreakpoint_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridViewXBreakpoint.KeyDown
        ' Modifiers must match exactly, so Ctrl+A selects every row but Ctrl+Shift+A does nothing.
        ' Alt+R, Alt+A, Alt+E and Alt+D remove, add, enable and disable.
        Select Case e.Modifiers
            Case Keys.Control
                If e.KeyCode = Keys.A Then
                    For Each row As DataGridViewRow In DataGridViewXBreakpoint.Rows
                        row.Selected = True
                    Next
                End If
            Case Keys.Alt
                If e.KeyCode = Keys.R Then
                    RemoveSelected()
                ElseIf e.KeyCode = Keys.A Then
                    Add()
                ElseIf e.KeyCode = Keys.E Then
                    EnableSelected()
                ElseIf e.KeyCode = Keys.D Then
                    DisableSelected()
                End If

        End Select

        ' Enter navigates whatever the modifier state, because it is checked after the Select
        ' Case.
        If e.KeyCode = Keys.Enter Then
            PositionFindInDocument()
        End If
    End Sub

    Private Sub ButtonItemRemoveSelected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemRemoveSelected.Click
        RemoveSelected()
    End Sub

    ''' <summary>
    ''' Shows the breakpoint dialog, which fills result, then builds one Set-PSBreakpoint command
    ''' from its fields and runs it silently. No grid row is added here.
    ''' </summary>
    Private Sub Add()
        Dim newform As New dlgBreakpoint
        Dim result As New BreakpointResultItem
        Dim cmd As String = ""
        Dim cResult As String = ""
        newform.AddBreakpoint(result)

        If result IsNot Nothing Then
            Try
                Select Case result.Type
                    Case BPType.LineBreakPoint
                        ' A comma list of scripts becomes a quoted PowerShell array. Each name is
                        ' trimmed and its single quotes are doubled, so "a.ps1, it's.ps1" becomes
                        ' -Script 'a.ps1','it''s.ps1'.
                        cmd = "Set-PSBreakPoint -Script '" & String.Join("','", result.Script.Split(","c).Select(Function(sc) sc.Trim.Replace("'", "''"))) & "' -Line " & result.Line
                        If result.Column.ToString() <> "" Then
                            cmd = cmd + " -Col " & result.Column
                        End If
                        If result.action <> "" Then
                            ' The action text is appended as the dialog returned it, with no
                            ' quoting.
                            cmd = cmd + " -Action " & result.action
                        End If
                    Case BPType.CommandBreakPoint
                        cmd = "Set-PSBreakPoint -Command " & result.command
                        If result.Script <> "" Then
                            cmd = cmd + " -Script '" & String.Join("','", result.Script.Split(","c).Select(Function(sc) sc.Trim.Replace("'", "''"))) & "'"
                        End If
                        If result.action <> "" Then
                            cmd = cmd + " -Action " & result.action
                        End If
                    Case BPType.VariableBreakPoint
                        cmd = "Set-PSBreakPoint -Variable " & result.Variable
                        If result.AccessMode <> "" Then
                            cmd = cmd + " -Mode " & result.AccessMode
                        End If
                        If result.Script <> "" Then
                            cmd = cmd + " -Script '" & String.Join("','", result.Script.Split(","c).Select(Function(sc) sc.Trim.Replace("'", "''"))) & "'"
                        End If
                        If result.action <> "" Then
                            cmd = cmd + " -Action " & result.action
                        End If
                End Select

                ' A Nothing result is taken as failure. The message of the newest entry in $error
                ' is then fetched and shown to the user.
                cResult = _mainapp.ExecuteSilentReturnString(cmd)

                If (cResult Is Nothing) Then
                    cResult = _mainapp.ExecuteSilentReturnString("$error[0].Message")
                    DevComponents.DotNetBar.MessageBoxEx.Show("Error adding breakpoint." + vbNewLine + vbNewLine + cResult, "Add a Breakpoint", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            Catch ex As Exception
                ' Exceptions from building or running the command are shown to the user and also
                ' logged.
                DevComponents.DotNetBar.MessageBoxEx.Show("Unable to add breakpoint: " & ex.Message, "Add a Breakpoint", MessageBoxButtons.OK, MessageBoxIcon.Error)
                CLog.WriteLog("Unable to add breakpoint: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Sends one Remove-PSBreakpoint command holding the Id of every selected row, for example "-id
    ''' 3,5". The rows stay until a Removed update or a rebuild changes the grid.
    ''' </summary>
    Private Sub RemoveSelected()

        Dim s As String = Nothing
        Cursor = Cursors.WaitCursor

        With DataGridViewXBreakpoint
            .SuspendLayout()
            For Each itm As DataGridViewRow In .SelectedRows
                If .Rows.Count > 0 Then
                    Dim current As String = itm.Cells.Item("Id").Value
                    s = s & current & ","
                End If
            Next
            If s IsNot Nothing Then
                ' The trailing comma is cut before the command is built, and no command is sent
                ' when nothing was selected.
                s = s.Substring(0, s.Length - 1)
                _mainapp.ExecuteUI("Remove-PSBreakPoint -id " & s)
            End If
            .ResumeLayout()
        End With
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Splits the selected rows by origin. Rows with a Nothing or empty Tag are debugger
    ''' breakpoints, removed by Id through one Remove-PSBreakpoint call. Rows with a string Tag are
    ''' editor breakpoints, reported through eRemoveBreakPoint.
    ''' </summary>
    Private Sub RemoveSelected1()

        Dim cList As String = ""
        Dim lline As New List(Of BLine)
        Cursor = Cursors.WaitCursor
        With DataGridViewXBreakpoint
            .SuspendLayout()
            For Each itm As DataGridViewRow In .Rows

                If itm.Selected Then
                    ' In Visual Basic a Nothing Tag compares equal to "", so debugger rows take
                    ' this branch.
                    If (itm.Tag = "") Then
                        If cList = "" Then
                            cList = itm.Cells("id").Value
                        Else
                            cList += ", " & itm.Cells("id").Value
                        End If
                        ' Only debugger rows are deselected; editor rows stay selected.
                        itm.Selected = False
                    Else
                        Dim lin As New BLine
                        lin.tempfile = itm.Tag
                        ' The Line cell is one-based text, so "10" becomes 9 and is stored back as
                        ' the string "9".
                        lin.line = itm.Cells("Line").Value - 1
                        lline.Add(lin)
                    End If

                End If
            Next

            .ResumeLayout()
        End With
        For Each lin As BLine In lline
            ' The events are raised after the grid loop ends, so handlers do not run while the
            ' rows are being walked.
            RaiseEvent eRemoveBreakPoint(lin.tempfile, lin.line)
        Next
        If cList <> "" Then
            _mainapp.ExecuteSilent("Remove-PSBreakPoint -id " & cList)
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub ButtonItemEnableSelected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemEnableSelected.Click
        EnableSelected()
    End Sub

    ''' <summary>
    ''' Enables every selected breakpoint through one Enable-PSBreakpoint call with the Ids joined
    ''' by ", ", for example "-id 3, 5". Each included row is deselected, and no command runs when
    ''' nothing is selected.
    ''' </summary>
    Private Sub EnableSelected()
        Dim cList As String = ""
        Cursor = Cursors.WaitCursor
        With DataGridViewXBreakpoint
            .SuspendLayout()
            For Each itm As DataGridViewRow In .Rows

                If itm.Selected Then
                    If cList = "" Then
                        cList = itm.Cells("id").Value
                    Else
                        cList += ", " & itm.Cells("id").Value
                    End If
                    itm.Selected = False
                End If
            Next

            .ResumeLayout()
        End With
        If cList <> "" Then
            _mainapp.ExecuteSilent("Enable-PSBreakPoint -id " & cList)
        End If
        Cursor = Cursors.Default
    End Sub


    Private Sub ButtonItemDisableSelected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemDisableSelected.Click
        DisableSelected()
    End Sub

    ''' <summary>
    ''' Disables the selected breakpoints the same way through Disable-PSBreakpoint. Here every row
    ''' is deselected, whether it was included or not.
    ''' </summary>
    Private Sub DisableSelected()
        Dim cList As String = ""
        Cursor = Cursors.WaitCursor
        With DataGridViewXBreakpoint
            .SuspendLayout()
            For Each itm As DataGridViewRow In .Rows

                If itm.Selected Then
                    If cList = "" Then
                        cList = itm.Cells("id").Value
                    Else
                        cList += ", " & itm.Cells("id").Value
                    End If

                End If
                itm.Selected = False
            Next

            .ResumeLayout()
        End With
        If cList <> "" Then
            _mainapp.ExecuteSilent("Disable-PSBreakPoint -id " & cList)
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub DataGridViewXBreakpoint_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewXBreakpoint.SelectionChanged
        ' Toolbar buttons and context-menu items for remove, enable and disable follow whether any
        ' row is selected.
        If DataGridViewXBreakpoint.SelectedRows.Count > 0 Then
            ButtonItemRemoveSelected.Enabled = True
            ButtonItemEnableSelected.Enabled = True
            ButtonItemDisableSelected.Enabled = True
            RemoveToolStripMenuItem.Enabled = True
            EnableToolStripMenuItem.Enabled = True
            DisableToolStripMenuItem.Enabled = True
        Else
            ButtonItemRemoveSelected.Enabled = False
            ButtonItemEnableSelected.Enabled = False
            ButtonItemDisableSelected.Enabled = False
            RemoveToolStripMenuItem.Enabled = False
            EnableToolStripMenuItem.Enabled = False
            DisableToolStripMenuItem.Enabled = False
        End If

    End Sub

    Private Sub RemoveToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveToolStripMenuItem.Click
        RemoveSelected()
    End Sub

    Private Sub EnableToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnableToolStripMenuItem.Click
        EnableSelected()
    End Sub

    Private Sub DisableToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisableToolStripMenuItem.Click
        DisableSelected()
    End Sub

    Private Sub ButtonItemAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemAdd.Click
        Add()
    End Sub

    Private Sub AddToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click
        Add()
    End Sub

#End Region

#Region " Script breakpoint "

    ''' <summary>
    ''' Adds one row for a breakpoint drawn in an editor. The row has Id "0", is always enabled, and
    ''' its Tag is the editor's temp name, which RemoveBreakPoint and UpdateBreakPoint match on.
    ''' Line is stored exactly as passed, one-based, and the "~name.xml" prefix is stripped from
    ''' filename as in RefreshBreakpointInfo.
    ''' </summary>
    Public Sub AddBreakPoint(ByVal scriptfile As String, ByVal filename As String, Optional ByVal Line As String = "")
        Try
            Dim item As New BreakpointResultItem
            _refreshing = True
            If ((filename.StartsWith("~")) And (filename.Contains(".xml"))) Then
                filename = filename.Substring(1)
                filename = filename.Substring(filename.IndexOf(".xml") + 4)
            End If

            With DataGridViewXBreakpoint
                .SuspendLayout()

                item.action = ""
                item.Column = ""
                item.Enabled = True
                item.HitCount = 0
                item.Id = 0
                item.Line = Line
                item.Script = filename
                item.Type = BPType.LineBreakPoint


                ' All cells are filled the same way RefreshInfo fills a line breakpoint, except
                ' for the Id and the Tag.
                Dim rowIndex As Integer = DataGridViewXBreakpoint.Rows.Add()

                If item.Enabled Then
                    CType(DataGridViewXBreakpoint.Rows(rowIndex).Cells("EnabledState"), DataGridViewImageCell).Value = ImageList1.Images(0)
                    DataGridViewXBreakpoint.Rows(rowIndex).Cells("EnabledState").ToolTipText = "Enabled"
                Else
                    CType(DataGridViewXBreakpoint.Rows(rowIndex).Cells("EnabledState"), DataGridViewImageCell).Value = ImageList1.Images(1)
                    DataGridViewXBreakpoint.Rows(rowIndex).Cells("EnabledState").ToolTipText = "Disabled"
                End If
                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Id").Value = item.Id.ToString
                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Id").ToolTipText = "Line breakpoint"

                ' storing rowtag as scriptname for breakpoint functionality
                DataGridViewXBreakpoint.Rows(rowIndex).Tag = scriptfile

                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Accessmode").Value = item.AccessMode
                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Action").Value = item.action
                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Command").Value = item.command
                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Hitcount").Value = item.HitCount
                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Line").Value = item.Line
                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Column").Value = item.Column
                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Script").Value = item.Script


                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Variable").Value = item.Variable

                If (CheckBoxItemCurrentEditor.Checked) Then
                    If _mainapp._ActiveEditor IsNot Nothing Then
                        ' Under the current-editor filter, a row is shown when its temp name
                        ' matches the active editor's _mytempname or when it has no script name.
                        ' Both sides of Or are evaluated.
                        If (scriptfile = _mainapp._ActiveEditor._mytempname Or item.Script = "") Then
                            DataGridViewXBreakpoint.Rows(rowIndex).Visible = True
                        Else
                            DataGridViewXBreakpoint.Rows(rowIndex).Visible = False
                        End If
                    Else
                        DataGridViewXBreakpoint.Rows(rowIndex).Visible = True
                    End If
                Else
                    DataGridViewXBreakpoint.Rows(rowIndex).Visible = True
                End If


                ' Editor rows are always line breakpoints, so the command, variable and
                ' access-mode cells are greyed.
                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Accessmode").Style.BackColor = Color.LightGray
                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Command").Style.BackColor = Color.LightGray
                DataGridViewXBreakpoint.Rows(rowIndex).Cells("Variable").Style.BackColor = Color.LightGray

                ButtonItemAdd.Enabled = True
                ButtonItemRemoveSelected.Enabled = False
                ButtonItemEnableSelected.Enabled = False
                ButtonItemDisableSelected.Enabled = False

                .Refresh()
                .ResumeLayout()
                .ClearSelection()

            End With
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        _refreshing = False
    End Sub
    ''' <summary>
    ''' Deletes the rows tagged with scriptfile, or only the one on Line when Line is given, and
    ''' then rebuilds the whole grid from the editors. Debugger rows are rebuilt away as well.
    ''' </summary>
    Public Sub RemoveBreakPoint(ByVal scriptfile As String, Optional ByVal Line As String = "")
        Dim rowID_b As New List(Of Integer)
        Cursor = Cursors.WaitCursor
        Dim lp As Integer
        Dim tempfile, tempLine As String
        Try
            With DataGridViewXBreakpoint
                .SuspendLayout()
                For Each itm As DataGridViewRow In .Rows
                    ' Rows whose Tag is Nothing do not equal a non-empty scriptfile and are never
                    ' collected.
                    If (itm.Tag = scriptfile) Then
                        'Add this to the list to be deleted later
                        If Line = "" Then
                            rowID_b.Add(itm.Index)
                        Else
                            If (itm.Cells.Item("Line").Value = Line) Then
                                rowID_b.Add(itm.Index)
                            End If
                        End If
                    End If
                Next
                ' Indexes were collected in ascending order, so removing from the last one
                ' backwards keeps the earlier ones valid. For rows 2 and 5, row 5 goes first, then
                ' row 2.
                For lp = rowID_b.Count To 1 Step -1
                    If Line <> "" Then
                        tempfile = DataGridViewXBreakpoint.Rows(rowID_b(lp - 1)).Tag
                        tempLine = DataGridViewXBreakpoint.Rows(rowID_b(lp - 1)).Cells("Line").Value - 1
                    End If
                    DataGridViewXBreakpoint.Rows.RemoveAt(rowID_b(lp - 1))
                Next

                .ResumeLayout()
            End With

            ' The rebuild re-adds rows for any breakpoints still marked in open editors.
            RefreshBreakpointInfo()

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets the Script cell of every row tagged with scriptfile to tabname. No other cells or rows
    ''' change.
    ''' </summary>
    Public Sub UpdateBreakPoint(ByVal scriptfile As String, ByVal tabname As String)
        Dim cList As String = ""
        Cursor = Cursors.WaitCursor
        With DataGridViewXBreakpoint
            .SuspendLayout()
            For Each itm As DataGridViewRow In .Rows
                If (itm.Tag = scriptfile) Then
                    itm.Cells("Script").Value = tabname
                End If
            Next
            .ResumeLayout()
        End With
        Cursor = Cursors.Default
    End Sub
    Private Sub CheckBoxItemCurrentEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxItemCurrentEditor.Click
        ' Toggling the current-editor filter applies it again to every row.
        updateActiveDocumentBreakpoint()
    End Sub

    ''' <summary>
    ''' Shows every row when the filter is off or no editor is active. Otherwise only rows whose
    ''' Script cell matches the active editor are shown: by nodeFullPath for a quick-click editor,
    ''' and by Document.Filename for any other editor.
    ''' </summary>
    Public Sub updateActiveDocumentBreakpoint()
        Cursor = Cursors.WaitCursor
        With DataGridViewXBreakpoint
            .SuspendLayout()
            For Each itm As DataGridViewRow In .Rows

                If (CheckBoxItemCurrentEditor.Checked) Then
                    If _mainapp._ActiveEditor IsNot Nothing Then
                        If CheckQuickClick(_mainapp._ActiveEditor.SyntaxEditorMain) Then
                            If (itm.Cells("Script").Value = _mainapp._ActiveEditor.nodeFullPath) Then
                                itm.Visible = True
                            Else
                                itm.Visible = False
                            End If
                        Else
                            If (itm.Cells("Script").Value = _mainapp._ActiveEditor.SyntaxEditorMain.Document.Filename) Then
                                itm.Visible = True
                            Else
                                itm.Visible = False
                            End If
                        End If
                    Else
                        itm.Visible = True
                    End If
                Else
                    itm.Visible = True
                End If
            Next

            .ResumeLayout()
        End With
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Opens or selects the editor for the first selected row and moves the caret to its line. A
    ''' missing selection or a failed lookup ends in the Catch and is only logged. A Dictionary
    ''' Tag takes the quick-click path, where editors are matched by nodeFullPath instead of
    ''' Document.Filename.
    ''' </summary>
    Private Sub PositionFindInDocument()
        Dim bFound As Boolean = False
        Dim sEditor As UserControlEditorBase = Nothing

        Try
            Dim item As DataGridViewRow = DataGridViewXBreakpoint.SelectedRows(0)
            Dim sName As String = item.Cells.Item("Script").Value
            ' The Line cell is converted to Integer. The blank Line cell of a command or variable
            ' row fails this conversion and lands in the Catch.
            Dim sLine As Integer = item.Cells.Item("Line").Value
            Dim qc As Boolean = TypeOf item.Tag Is Dictionary(Of String, String)
            If sName IsNot Nothing Then
                Dim f_s As String = sName
                ' Every open editor whose name matches is selected in turn, so with several
                ' matches the last one is left selected.
                For Each _window As DevComponents.DotNetBar.DockContainerItem In _mainapp.BarMainApp.Items
                    If (_window.Control.Controls.Count > 0 AndAlso TypeOf _window.Control.Controls.Item(0) Is UserControlEditorBase) Then
                        sEditor = CType(_window.Control.Controls.Item(0), UserControlEditorBase)
                        If Not (qc) Then
                            If (sEditor.SyntaxEditorMain.Document.Filename = sName) Then

                                _window.Selected = True
                                bFound = True
                            End If
                        Else
                            If (sEditor.nodeFullPath = sName) Then

                                _window.Selected = True
                                bFound = True
                            End If
                        End If
                    End If
                Next
            End If

            If (bFound = False) Then
                If Not (qc) Then
                    ' Not found among the open windows: the file is opened by the path shown in
                    ' the Script cell.
                    Dim s As DevComponents.DotNetBar.DockContainerItem = PSPlusApp.OpenBreakpointFile(sName)

                    s.Selected = True
                    bFound = True
                Else
                    ' Quick-click documents are opened by the stored filename, and the stored Tag,
                    ' node index, QC path and node path are written onto _mainapp._ActiveEditor.
                    ' The newly opened editor must therefore be the active one at this point.
                    Dim tag As System.Collections.Generic.Dictionary(Of String, String) = CType(item.Tag, System.Collections.Generic.Dictionary(Of String, String))
                    Dim s As DevComponents.DotNetBar.DockContainerItem = PSPlusApp.OpenBreakpointFile(tag("filename"))
                    _mainapp._ActiveEditor.SyntaxEditorMain.Document.Filename = tag("filename")
                    _mainapp._ActiveEditor.SyntaxEditorMain.Document.Tag = tag("Tag")
                    _mainapp._ActiveEditor.SyntaxEditorMain.Caret.Offset = 0
                    _mainapp._ActiveEditor.nodeIndex = tag("nodeIndex")
                    _mainapp._ActiveEditor.QCPath = tag("QCPath")
                    _mainapp._ActiveEditor.nodeFullPath = tag("nodeFullPath")
                    ' Modified is cleared after the property writes, so restoring the document
                    ' does not mark it as changed.
                    _mainapp._ActiveEditor.SyntaxEditorMain.Document.Modified = False
                    If TypeOf (_mainapp._ActiveEditor) Is PSEditorControl Then
                        CType(_mainapp._ActiveEditor, PSEditorControl).LoadDocumentSetting()
                    End If
                    s.Text = Path.GetFileName(tag("nodeFullPath"))
                    Dim _ec As String = Nothing
                    ' Any encoding name containing "Western" is shown as "Default". The tooltip
                    ' reads "Encoding:<name>", then the tab text on the next line.
                    If _mainapp._ActiveEditor.Encoding.EncodingName.Contains("Western") Then
                        _ec = "Default"
                    Else
                        _ec = _mainapp._ActiveEditor.Encoding.EncodingName
                    End If
                    s.Tooltip = "Encoding:" & _ec & vbNewLine & s.Text
                    s.Selected = True
                    bFound = True
                End If
            End If

            If (bFound) Then
                    ' GoToLine is zero-based, so a Line cell of 10 moves the caret to index 9 of
                    ' the active editor.
                    _mainapp._ActiveEditor.SyntaxEditorMain.SelectedView.GoToLine(sLine - 1)
                    _mainapp._ActiveEditor.SyntaxEditorMain.SelectedView.ScrollToCaret()
                    _mainapp._ActiveEditor.SyntaxEditorMain.Select()
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Holds the temp-name Tag and the zero-based line, as text, of one editor row, queued by
    ''' RemoveSelected1 until its eRemoveBreakPoint events are raised.
    ''' </summary>
    Friend Structure BLine
        Friend tempfile As String
        Friend line As String
    End Structure
#End Region

End Class
