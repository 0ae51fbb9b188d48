' Shows the PowerShell command history in a list view, one row per entry, colored by outcome, and
' lets the user hide, copy, re-run, load into an editor, save or clear entries. Initialize is the
' single place that rebuilds every row from _historyList, filtered by the hider Id set, the errcmd
' map and two user settings; the menu toggles and restore actions end by calling it. UpdateListCmd
' appends a provisional "Executing" row for a running command, which the next rebuild replaces.
' UpdateList, UpdateListCmd, updatehistorybar and SaveHistory re-enter themselves on the UI thread
' through Invoke before touching controls. SaveHistory writes the visible rows as CSV in the
' layout Export-Csv produces.
Imports System.IO
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports PSP.Components

Public Class TranscriptControl

    ''' <summary>
    ''' Delegate types used only to marshal the matching methods back onto the UI thread via
    ''' Control.Invoke.
    ''' </summary>
    Delegate Sub _UpdateList()
    Delegate Sub _UpdateListCmd(ByVal cmd As String)

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Columns must exist before Initialize adds rows, because each row fills five cells in the
        ' order ID, CommandLine, Status, Start, End.
        AddHeader()
        Initialize()
    End Sub 'New


    ''' <summary>
    ''' Thread-safe entry point for a full rebuild; Invoke blocks the calling thread until the UI
    ''' thread has run Initialize.
    ''' </summary>
    Friend Sub UpdateList()

        If Me.InvokeRequired = True Then
            Invoke(New _UpdateList(AddressOf UpdateList))
            Return
        End If
        Initialize()
    End Sub 'UpdateList

    ''' <summary>
    ''' Appends a placeholder row for a command that has started but not finished. Its ID is
    ''' _historyList.Count + 1, e.g. 7 when six entries are loaded, and its End cell reads "pending"
    ''' until the next Initialize clears the list and rebuilds it from the real history.
    ''' </summary>
    Friend Sub UpdateListCmd(ByVal cmd As String)

        If Me.InvokeRequired = True Then
            Invoke(New _UpdateListCmd(AddressOf UpdateListCmd), cmd)
            Return
        End If
        Dim item1 As ListViewItem
        With ListViewEx1
            .BeginUpdate()
            .SuspendLayout()
            item1 = .Items.Add(_historyList.Count + 1)
            ' Needed so the orange color and font set on the command cell apply per cell instead
            ' of being replaced by the row's own style.
            item1.UseItemStyleForSubItems = False
            item1.Font = globalfont1
            Dim item3 As ListViewItem.ListViewSubItem = item1.SubItems.Add(cmd)
            item3.ForeColor = Color.Orange
            item3.Font = globalfont2

            item1.SubItems.Add("Executing")
            item1.SubItems.Add(Now.ToString)
            item1.SubItems.Add("pending")
            item1.ToolTipText = "Executing" & vbNewLine & "Command is currently executing" & vbNewLine & Now.ToString & " - (...)"
            ' Scrolls the new row into view; BeginUpdate and EndUpdate bracket the change so the
            ' list repaints once rather than per cell.
            item1.EnsureVisible()
            .ResumeLayout()
            .EndUpdate()
            .Refresh()
        End With

    End Sub 'UpdateListCmd

    ''' <summary>
    ''' Hides the selected rows rather than deleting history: each row's Id goes into hider, so
    ''' later rebuilds skip it until hider is cleared by the restore action or ButtonItem2. Does
    ''' nothing unless the list has focus and a focused item.
    ''' </summary>
    Private Sub DeleteFocussedItem()
        If Not (ListViewEx1.Focused _
                    AndAlso Not (ListViewEx1.FocusedItem) Is Nothing) Then Return

        ' Rows are gathered first and removed in a second loop, because removing inside the
        ' SelectedIndices loop would shift the indices being enumerated.
        Dim members As New Collection()
        For Each i As Integer In ListViewEx1.SelectedIndices
            ' The key is the row's history Id (its first column), which Initialize compares.
            If hider.ContainsKey(CInt(ListViewEx1.Items(i).Text)) = False Then hider.Add(CInt(ListViewEx1.Items(i).Text), True)
            members.Add(ListViewEx1.Items(i))
        Next

        For Each lvi As ListViewItem In members
            ListViewEx1.Items.Remove(lvi)
        Next

    End Sub 'DeleteFocussedItem

    ''' <summary>
    ''' Joins the CommandLine cells of all selected rows, one per line, and puts the text on the
    ''' clipboard; e.g. selecting rows for "dir" and "cls" copies "dir", a newline, then "cls".
    ''' </summary>
    Private Sub CopyFocussedItem()

        If Not (ListViewEx1.Focused) Then Return
        If ListViewEx1.FocusedItem Is Nothing Then Return
        Clipboard.Clear()

        Dim ClipString As [String] = "", separator As String = ""
        For Each item As ListViewItem In ListViewEx1.SelectedItems
            ClipString += separator + item.SubItems(1).Text
            separator = vbNewLine
        Next
        Clipboard.SetText(ClipString)

    End Sub 'CopyFocussedItem

    ''' <summary>
    ''' Joins the selected commands exactly as CopyFocussedItem does, but hands the text to the main
    ''' application's editor instead of the clipboard.
    ''' </summary>
    Private Sub LoadFocussedItem()

        If Not (ListViewEx1.Focused) Then Return
        If ListViewEx1.FocusedItem Is Nothing Then Return

        Dim ClipString As [String] = "", separator As String = ""
        For Each item As ListViewItem In ListViewEx1.SelectedItems
            ClipString += separator + item.SubItems(1).Text
            separator = vbNewLine
        Next

        _mainapp.LoadTextInEditor(ClipString)

    End Sub 'LoadFocussedItem

    ''' <summary>
    ''' Unlike copy and load, only the focused row is sent to the host, followed by a newline so the
    ''' host runs it as if it had been typed.
    ''' </summary>
    Private Sub ExecuteFocussedItem()

        If Not (ListViewEx1.Focused) Then Return
        If ListViewEx1.FocusedItem Is Nothing Then Return
        PlusHost.main._hostControl.SendText(ListViewEx1.FocusedItem.SubItems(1).Text & vbNewLine)

    End Sub 'ExecuteFocussedItem

    ''' <summary>
    ''' Delete triggers hiding of the selected rows, but the key is still passed to the base class,
    ''' so it is not consumed here.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean

        If keyData = Keys.Delete Then
            DeleteFocussedItem()
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function 'ProcessCmdKey


    Private Sub AddHeader()
        With ListViewEx1
            .Columns.Add("ID", 30)
            Dim c As ColumnHeader = .Columns.Add("CommandLine", 400)
            .Columns.Add("Status", 100)
            .Columns.Add("Start", 100)
            .Columns.Add("End", 100)
        End With
    End Sub 'AddHeader

    ''' <summary>
    ''' Rebuilds the whole list. For each history entry it skips hidden Ids and any command equal to
    ''' "exit" in any case, optionally drops the earlier row for a repeated command line, classifies
    ''' the entry and adds a row with a colored command cell and a status tooltip: red for errors,
    ''' DarkGoldenrod for a stopped pipeline, DarkGreen otherwise. Each entry has its own Try, so an
    ''' exception is logged and only that entry is lost.
    ''' </summary>
    Private Sub Initialize()
        If _historyList Is Nothing Then Return
        ' Maps each command line to the row last added for it, so a later duplicate can find and
        ' remove the earlier row.
        Dim cmdlist As New Dictionary(Of String, ListViewItem)

        With ListViewEx1
            .BeginUpdate()
            .SuspendLayout()
            .Items.Clear()

            ' With a pushed runspace each field is read late-bound through the PSObject property
            ' bag and ExecutionStatus is compared as its enum name string; otherwise BaseObject is
            ' cast to HistoryInfo and its typed members are used.
            If _mainapp.PlusHost1.PSPlusHost.IsRunspacePushed Then
                For Each item As PSObject In _historyList
                    Try
                        If Not hider.ContainsKey(CInt(item.Properties("Id").Value)) And Not item.Properties("CommandLine").Value.ToLower = "exit" Then
                            'Since built in Filter do not work because of the usage of Out-Null
                            'in the powershell script i need to do the following workaround
                            If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DoNotFilterIdenticalHistory) Then
                                If cmdlist.ContainsKey(item.Properties("CommandLine").Value) Then
                                    .Items.Remove(cmdlist.Item(item.Properties("CommandLine").Value))
                                Else
                                    cmdlist.Add(item.Properties("CommandLine").Value, Nothing)
                                End If
                            End If
                            Dim lvi As ListViewItem = Nothing

                            ' VB And binds tighter than Or, so this reads Failed Or (command has a
                            ' recorded error And status Completed); a command that completed but
                            ' left an entry in errcmd still counts as an error.
                            Dim iscommandwitherror As Boolean = item.Properties("ExecutionStatus").Value = PipelineState.Failed.ToString Or errcmd.ContainsKey(item.Properties("CommandLine").Value) And item.Properties("ExecutionStatus").Value = PipelineState.Completed.ToString
                            ' FilterErrorCommands True means error entries get no row at all; only
                            ' when it is False are they shown in red.
                            Dim notshowerror As Boolean = Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.FilterErrorCommands)
                            Dim nItemForeColor As Color
                            If iscommandwitherror Then
                                If notshowerror Then
                                    lvi = .Items.Add(item.Properties("Id").Value.ToString)
                                    lvi.UseItemStyleForSubItems = False
                                    nItemForeColor = Color.Red
                                    If errcmd.ContainsKey(item.Properties("CommandLine").Value) Then
                                        ' errcmd maps a command line to its captured error text,
                                        ' which replaces the timing tooltip.
                                        lvi.ToolTipText = "Error in statement:" & vbNewLine & errcmd.Item(item.Properties("CommandLine").Value)
                                    Else
                                        ' Duration example: start 10:00:00 and end 10:00:02.5 give
                                        ' "Failed after 2.5 sec." followed by a second line with
                                        ' both timestamps.
                                        lvi.ToolTipText = item.Properties("ExecutionStatus").Value.ToString & " after " & String.Format("{0:0.0} sec.", item.Properties("EndExecutionTime").Value.Subtract(item.Properties("StartExecutionTime").Value.ToString).TotalSeconds) & vbNewLine & item.Properties("StartExecutionTime").Value.ToString & " - " & item.Properties("EndExecutionTime").Value
                                    End If
                                End If

                            ElseIf item.Properties("ExecutionStatus").Value = PipelineState.Stopped.ToString Then
                                lvi = .Items.Add(item.Properties("Id").Value.ToString)
                                lvi.UseItemStyleForSubItems = False
                                nItemForeColor = Color.DarkGoldenrod
                                lvi.ToolTipText = item.Properties("ExecutionStatus").Value.ToString & " after " & String.Format("{0:0.0} sec.", item.Properties("EndExecutionTime").Value.Subtract(item.Properties("StartExecutionTime").Value.ToString).TotalSeconds) & vbNewLine & item.Properties("StartExecutionTime").Value.ToString & " - " & item.Properties("EndExecutionTime").Value
                            Else
                                lvi = .Items.Add(item.Properties("Id").Value.ToString)
                                lvi.UseItemStyleForSubItems = False
                                nItemForeColor = Color.DarkGreen
                                ' Equal start and end times produce a "started:" tooltip with no
                                ' duration instead of "within 0.0 sec.".
                                If item.Properties("StartExecutionTime").Value = item.Properties("EndExecutionTime").Value Then
                                    lvi.ToolTipText = item.Properties("ExecutionStatus").Value.ToString & vbNewLine & "started: " & item.Properties("StartExecutionTime").Value.ToString
                                Else
                                    lvi.ToolTipText = item.Properties("ExecutionStatus").Value.ToString & " within " & String.Format("{0:0.0} sec.", item.Properties("EndExecutionTime").Value.Subtract(item.Properties("StartExecutionTime").Value.ToString).TotalSeconds) & vbNewLine & item.Properties("StartExecutionTime").Value.ToString & " - " & item.Properties("EndExecutionTime").Value
                                End If
                            End If


                            ' Only the command cell takes the row color; the other cells keep the
                            ' default style because UseItemStyleForSubItems is False.
                            Dim lvi8 As ListViewItem.ListViewSubItem = lvi.SubItems.Add(item.Properties("CommandLine").Value)
                            lvi8.Font = globalfont2
                            lvi8.ForeColor = nItemForeColor

                            lvi.SubItems.Add(item.Properties("ExecutionStatus").Value)
                            lvi.SubItems.Add(item.Properties("StartExecutionTime").Value)
                            lvi.SubItems.Add(item.Properties("EndExecutionTime").Value)
                            ' Records this row so a later identical command line can remove it.
                            cmdlist(item.Properties("CommandLine").Value) = lvi
                        End If
                    Catch e As Exception
                        CLog.WriteLog("Error :" & e.Message & vbNewLine & e.Source & vbNewLine & e.StackTrace)
                    End Try
                Next
            Else
                For Each item As PSObject In _historyList
                    Try
                        ' Outside a pushed runspace the base object is used as a HistoryInfo; a
                        ' failed cast is logged by the Catch and the entry skipped.
                        Dim hinfo As Microsoft.PowerShell.Commands.HistoryInfo = CType(item.BaseObject, Microsoft.PowerShell.Commands.HistoryInfo)
                        If Not hider.ContainsKey(CInt(hinfo.Id)) And Not hinfo.CommandLine.ToLower = "exit" Then
                            If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DoNotFilterIdenticalHistory) Then
                                If cmdlist.ContainsKey(hinfo.CommandLine) Then
                                    .Items.Remove(cmdlist.Item(hinfo.CommandLine))
                                Else
                                    cmdlist.Add(hinfo.CommandLine, Nothing)
                                End If
                            End If
                            Dim lvi As ListViewItem = Nothing

                            Dim iscommandwitherror As Boolean = hinfo.ExecutionStatus = PipelineState.Failed Or errcmd.ContainsKey(hinfo.CommandLine) And hinfo.ExecutionStatus = PipelineState.Completed
                            Dim notshowerror As Boolean = Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.FilterErrorCommands)
                            Dim nItemForeColor As Color
                            If iscommandwitherror Then
                                If notshowerror Then
                                    lvi = .Items.Add(hinfo.Id.ToString)
                                    lvi.UseItemStyleForSubItems = False
                                    nItemForeColor = Color.Red
                                    If errcmd.ContainsKey(hinfo.CommandLine) Then
                                        lvi.ToolTipText = "Error in statement:" & vbNewLine & errcmd.Item(hinfo.CommandLine)
                                    Else
                                        ' CDate(StartExecutionTime.ToString) round-trips the start
                                        ' through the current culture's default format, which has
                                        ' no fractional seconds, so the shown duration can exceed
                                        ' the true one by under a second.
                                        lvi.ToolTipText = hinfo.ExecutionStatus.ToString & " after " & String.Format("{0:0.0} sec.", hinfo.EndExecutionTime.Subtract(CDate(hinfo.StartExecutionTime.ToString)).TotalSeconds) & vbNewLine & hinfo.StartExecutionTime.ToString & " - " & hinfo.EndExecutionTime
                                    End If
                                End If

                            ElseIf hinfo.ExecutionStatus = PipelineState.Stopped Then
                                lvi = .Items.Add(hinfo.Id.ToString)
                                lvi.UseItemStyleForSubItems = False
                                nItemForeColor = Color.DarkGoldenrod
                                lvi.ToolTipText = hinfo.ExecutionStatus.ToString & " after " & String.Format("{0:0.0} sec.", hinfo.EndExecutionTime.Subtract(CDate(hinfo.StartExecutionTime.ToString)).TotalSeconds) & vbNewLine & hinfo.StartExecutionTime.ToString & " - " & hinfo.EndExecutionTime
                            Else
                                lvi = .Items.Add(hinfo.Id.ToString)
                                lvi.UseItemStyleForSubItems = False
                                nItemForeColor = Color.DarkGreen
                                If hinfo.StartExecutionTime = hinfo.EndExecutionTime Then
                                    lvi.ToolTipText = hinfo.ExecutionStatus.ToString & vbNewLine & "started: " & hinfo.StartExecutionTime.ToString
                                Else
                                    lvi.ToolTipText = hinfo.ExecutionStatus.ToString & " within " & String.Format("{0:0.0} sec.", hinfo.EndExecutionTime.Subtract(CDate(hinfo.StartExecutionTime.ToString)).TotalSeconds) & vbNewLine & hinfo.StartExecutionTime.ToString & " - " & hinfo.EndExecutionTime
                                End If
                            End If


                            Dim lvi8 As ListViewItem.ListViewSubItem = lvi.SubItems.Add(hinfo.CommandLine)
                            lvi8.Font = globalfont2
                            lvi8.ForeColor = nItemForeColor

                            lvi.SubItems.Add(hinfo.ExecutionStatus.ToString)
                            ' CStr formats the times with the current culture, and SaveHistory
                            ' later writes these cell texts unchanged.
                            lvi.SubItems.Add(CStr(hinfo.StartExecutionTime))
                            lvi.SubItems.Add(CStr(hinfo.EndExecutionTime))
                            cmdlist(hinfo.CommandLine) = lvi
                        End If
                    Catch e As Exception
                        CLog.WriteLog("Error :" & e.Message & vbNewLine & e.Source & vbNewLine & e.StackTrace)
                    End Try
                Next
            End If
            Try
                ' Scrolls to the last row after the rebuild; the Count check covers the case where
                ' every entry was hidden or filtered.
                If .Items.Count > 0 Then .Items(.Items.Count - 1).EnsureVisible()
            Catch e As Exception
                CLog.WriteLog("Error :" & e.Message & vbNewLine & e.Source & vbNewLine & e.StackTrace)
            End Try
            .ResumeLayout()
            .EndUpdate()
            .Refresh()
        End With
    End Sub

    Private Sub transcriptcontrol_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Built-in item tooltips are off because ToolTip1 shows each row's ToolTipText itself,
        ' with an icon and title picked in ListViewEx1_ItemMouseHover.
        ListViewEx1.OwnerDraw = False

        ListViewEx1.FullRowSelect = True
        ListViewEx1.ShowItemToolTips = False

        ToolTip1.IsBalloon = False
        ToolTip1.InitialDelay = 600
        ToolTip1.ReshowDelay = 600

        ListViewEx1.ContextMenuStrip = ContextMenuStrip1

    End Sub

    Private Sub ButtonItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The get-history result is discarded; the rebuild reads _historyList.
        Dim rc = PlusHost.main.pHost.ExecInbetween("get-history")
        Me.Initialize()
    End Sub 'ButtonItem1_Click

    Private Sub ListViewEx1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListViewEx1.ItemDrag
        ' Dragging carries only the first selected row's command text, offered as a copy.
        If ListViewEx1.SelectedItems.Count > 0 Then DoDragDrop(ListViewEx1.SelectedItems.Item(0).SubItems(1).Text, DragDropEffects.Copy)
    End Sub

    Private Sub ListViewEx1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListViewEx1.KeyPress
    End Sub

    Private Sub ButtonItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim rc = PlusHost.main.pHost.ExecInbetween("get-history")
        ' Unlike ButtonItem1, this also unhides every row removed with Delete before rebuilding.
        hider.Clear()
        Initialize()
    End Sub 'ButtonItem2_Click


    ''' <summary>
    ''' A left double-click re-runs the clicked row's command. An active debug run is cancelled
    ''' first, then the UI waits at most two seconds for the engine to leave Busy, pumping messages
    ''' with DoEvents meanwhile; after that deadline the command is sent anyway.
    ''' </summary>
    Private Sub ListViewEx1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewEx1.MouseDoubleClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If PlusHost.main.debugControl IsNot Nothing Then
                If PlusHost.main.debugControl.isRunning() Then PlusHost.main.debugControl.cancelExecution()
                Dim dtout As Date = Date.Now.AddSeconds(2)
                While PlusHost.main.EngineState = PlusHost.main.EngineStateMode.Busy
                    Dim diff As TimeSpan = dtout.Subtract(Date.Now)
                    If diff.TotalSeconds < 0 Then
                        Exit While
                    End If
                    Application.DoEvents()
                End While
            End If

            Dim thisItem As ListViewItem = ListViewEx1.HitTest(e.Location).Item
            If thisItem IsNot Nothing Then
                ' Multi-line commands are sent one line at a time, each followed by its own
                ' newline, so the host receives them as consecutive inputs.
                If thisItem.SubItems(1).Text.Contains(vbLf) Then
                    Dim lines As String() = thisItem.SubItems(1).Text.Split(ControlChars.Lf)
                    For Each line As String In lines
                        PlusHost.main._hostControl.SendText(line & vbNewLine)
                    Next
                Else
                    PlusHost.main._hostControl.SendText(thisItem.SubItems(1).Text & vbNewLine)
                End If
            End If
        End If

    End Sub

    Private Sub ListViewEx1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewEx1.SelectedIndexChanged
    End Sub

    Private Sub RemoveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveToolStripMenuItem.Click
        DeleteFocussedItem()
    End Sub


    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        CopyFocussedItem()
    End Sub


    Private Sub ExecuteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteToolStripMenuItem.Click
        ExecuteFocussedItem()
    End Sub

    Private Sub LoadInEditorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadInEditorToolStripMenuItem.Click
        LoadFocussedItem()
    End Sub


    Private Sub RestoreRemovedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreRemovedToolStripMenuItem.Click
        ' Unhides all rows removed with Delete by emptying hider, then rebuilds.
        hider.Clear()
        Initialize()
    End Sub

    Private Sub FilterIdenticalCommandsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterIdenticalCommandsToolStripMenuItem.Click
        ' The check state becomes the setting: checked stores DoNotFilterIdenticalHistory as True,
        ' which makes Initialize collapse repeated command lines.
        FilterIdenticalCommandsToolStripMenuItem.Checked = Not FilterIdenticalCommandsToolStripMenuItem.Checked
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.DoNotFilterIdenticalHistory, FilterIdenticalCommandsToolStripMenuItem.Checked)
        Initialize()
    End Sub

    Private Sub FilterCommandsWithErrorsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterCommandsWithErrorsToolStripMenuItem.Click
        ' Checked stores FilterErrorCommands as True, which makes Initialize omit error entries.
        FilterCommandsWithErrorsToolStripMenuItem.Checked = Not FilterCommandsWithErrorsToolStripMenuItem.Checked
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.FilterErrorCommands, FilterCommandsWithErrorsToolStripMenuItem.Checked)
        Initialize()
    End Sub
    ''' <summary>
    ''' Set once a row tooltip has been assigned; MouseMove uses it to clear the tooltip just once
    ''' after the pointer leaves all rows.
    ''' </summary>
    Dim tooltipactive As Boolean = False
    ''' <summary>
    ''' Chooses the tooltip icon and title from the start of the row's text: "completed" gives Info
    ''' and "OK", "stopped" a warning, and any other text, such as "Failed after ..." or "Error in
    ''' statement:", the Error icon. Hide runs first so the previous row's tip does not stay on
    ''' screen.
    ''' </summary>
    Private Sub ListViewEx1_ItemMouseHover(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles ListViewEx1.ItemMouseHover
        Dim currentitem As ListViewItem = Nothing
        If e.Item IsNot currentitem Then
            currentitem = e.Item
            ToolTip1.Hide(Me.ListViewEx1)

            If e.Item.ToolTipText.ToLower.StartsWith("completed") Then
                ToolTip1.ToolTipIcon = ToolTipIcon.Info
                ToolTip1.ToolTipTitle = "OK"
            ElseIf e.Item.ToolTipText.ToLower.StartsWith("stopped") Then
                ToolTip1.ToolTipIcon = ToolTipIcon.Warning
                ToolTip1.ToolTipTitle = "User Stopped Operation"
            Else
                ToolTip1.ToolTipIcon = ToolTipIcon.[Error]
                ToolTip1.ToolTipTitle = "Error"
            End If

            ToolTip1.SetToolTip(Me.ListViewEx1, e.Item.ToolTipText)

        End If
        tooltipactive = True
    End Sub

    Private Sub ListViewEx1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewEx1.MouseMove

        If Not tooltipactive Then Return
        ' Over empty space the tooltip text is emptied and the flag reset, so this hit test stops
        ' running until the next item hover.
        Dim hti As ListViewHitTestInfo = ListViewEx1.HitTest(e.Location)
        If hti.Item Is Nothing Then
            ToolTip1.SetToolTip(Me.ListViewEx1, "")
            tooltipactive = False
        End If
    End Sub

    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' The four row actions are enabled only when at least one row is selected.
        If ListViewEx1.SelectedItems.Count = 0 Then
            RemoveToolStripMenuItem.Enabled = False
            ExecuteToolStripMenuItem.Enabled = False
            LoadInEditorToolStripMenuItem.Enabled = False
            CopyToolStripMenuItem.Enabled = False
        Else
            RemoveToolStripMenuItem.Enabled = True
            ExecuteToolStripMenuItem.Enabled = True
            LoadInEditorToolStripMenuItem.Enabled = True
            CopyToolStripMenuItem.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs clear-history in the session, deletes the saved history file if it exists, then empties
    ''' _historyList and the list view. All steps share one Try in that order, so an exception, e.g.
    ''' a locked file, is logged and the later steps are skipped, leaving the in-memory list
    ''' unchanged.
    ''' </summary>
    Private Sub DeleteHistory(ByVal sPath As String)
        Try
            Dim rc As System.Collections.ObjectModel.Collection(Of PSObject) = Nothing

            rc = _mainapp.ExecuteSilent("clear-history")
            If File.Exists(sPath) Then
                File.Delete(sPath)
            End If
            _historyList.Clear()
            With ListViewEx1
                .BeginUpdate()
                .SuspendLayout()
                .Items.Clear()
                .ResumeLayout()
                .EndUpdate()
                .Refresh()
            End With
        Catch e As Exception
            CLog.WriteLog("Error :" & e.Message & vbNewLine & e.Source & vbNewLine & e.StackTrace)
        End Try
    End Sub 'DeleteHistory

    Delegate Sub _updatehistorybar(ByRef value As String, ByRef bvisable As Boolean)

    ''' <summary>
    ''' Shows or hides the caption label and sets its text, moving to the UI thread first when
    ''' called from another thread.
    ''' </summary>
    Friend Sub updatehistorybar(ByRef value As String, ByRef bvisable As Boolean)

        If Me.InvokeRequired = True Then
            Invoke(New _updatehistorybar(AddressOf updatehistorybar), value, bvisable)
            Return
        End If
        Me.LabelCaption.Visible = bvisable
        Me.LabelCaption.Text = value
    End Sub


    Delegate Sub _SaveHistory(ByVal sPath As String)
    ''' <summary>
    ''' Saves the rows currently in the list, not _historyList, so hidden rows, omitted errors and
    ''' collapsed duplicates are left out. It marshals to the UI thread because it reads list items.
    ''' </summary>
    Public Sub SaveHistory(ByVal sPath As String)
        If Me.InvokeRequired = True Then
            Invoke(New _SaveHistory(AddressOf SaveHistory), sPath)
            Return
        End If


        Try
            ' The header matches what Export-Csv writes for HistoryInfo objects, a #TYPE line and
            ' then the quoted column names, so Import-Csv can read the file back.
            Dim filecontent As String = "#TYPE Microsoft.PowerShell.Commands.HistoryInfo" & vbNewLine & """Id"",""CommandLine"",""ExecutionStatus"",""StartExecutionTime"",""EndExecutionTime""" & vbNewLine
            For Each theitem As ListViewItem In ListViewEx1.Items
                Dim hID = theitem.Text
                ' CSV quoting doubles embedded quotes: echo "hi" is written as echo ""hi"" inside
                ' the surrounding quotes.
                Dim hCommand = theitem.SubItems(1).Text.Replace("""", """""")
                Dim hStatus = theitem.SubItems(2).Text
                Dim hStart = theitem.SubItems(3).Text
                Dim hEnd = theitem.SubItems(4).Text
                ' An End cell that is not a date, such as "pending" from UpdateListCmd, is
                ' replaced by the start time so every saved row carries two timestamps.
                Try
                    Date.Parse(hEnd)
                Catch e As Exception
                    hEnd = hStart
                End Try
                ' The status column is always written as "Completed", whatever the Status cell
                ' shows.
                filecontent &= """" & hID & """,""" & hCommand & """,""" & "Completed" & """,""" & hStart & """,""" & hEnd & """" & vbNewLine
            Next
            SaveTextToFile(filecontent, sPath)
        Catch e As Exception
            CLog.WriteLog("Error :" & e.Message & vbNewLine & e.Source & vbNewLine & e.StackTrace)
        End Try

    End Sub 'SaveHistory

    ''' <summary>
    ''' Returns True after writing strData to FullPath, replacing any existing file, and False when
    ''' any exception occurs.
    ''' </summary>
    Public Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String, Optional ByVal ErrInfo As String = "") As Boolean
        Dim bAns As Boolean = False
        Dim objReader As StreamWriter
        Try
            objReader = New StreamWriter(FullPath)
            objReader.Write(strData)
            objReader.Close()
            bAns = True
        Catch Ex As Exception
            ErrInfo = Ex.Message

        End Try
        Return bAns
    End Function

    Private Sub ToolStripMenuItemDeleteAllHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDeleteAllHistory.Click
        ' Clearing cannot be undone, so DeleteHistory runs only after the user answers Yes;
        ' historyfile is the path it deletes.
        Dim ret = DevComponents.DotNetBar.MessageBoxEx.Show("You are about to clear all history. Continue?", "Clear History", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        If ret = Windows.Forms.DialogResult.Yes Then DeleteHistory(historyfile)
    End Sub 'ToolStripMenuItemDeleteAllHistory_Click
End Class
