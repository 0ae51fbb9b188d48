' Drives a tree of nodes beside a grid of script tasks. Hover, expand, collapse, focus and mouse
' events open or close a delayed tooltip. Ctrl+Alt+E and Delete run or remove the selected task.
' Tasks live in the "Tasks" table of _TasksDatabase and are copied into grid rows whose Tag
' carries a SystemTaskItem. The add and delete methods change both the table and the grid, then
' call SaveTasksDatabase with _curtaskfile, so OpenAPI must run first to set _curPath and
' _curtaskfile and load the data.
Imports DevComponents.AdvTree
Imports TracerX
Imports System.Security.AccessControl
Imports System.IO
Imports System.Threading
Imports DevComponents.DotNetBar


Partial Public Class UserControlSystemExplorer
    Inherits UserControl


    ''' <summary>
    ''' Holds every task row in its "Tasks" table, looked up by GUID, FolderGUID or Fullpath. The
    ''' add and delete APIs call AcceptChanges and then SaveTasksDatabase after each change.
    ''' </summary>
    Private _TasksDatabase As DataSet
    Public Delegate Sub ExecuteActionEventHandler(ByVal action As Integer)
    Public Delegate Sub _Reset()
    Public Delegate Sub eUpdateStatusEventHandler(ByVal message As String)
    Public Delegate Sub eUpdatePaneEventHandler(ByVal sep As SystemExplorerProperties, ByVal path As String)

    ''' <summary>
    ''' Node last passed to refreshTooltip. AdvTreeObject_MouseMove compares the node under the
    ''' pointer against it, so moving within one node does not close the tooltip.
    ''' </summary>
    Private _actualNode As Node
    ''' <summary>
    ''' Cleared by HideTooltip whenever it hides f2's window.
    ''' </summary>
    Private _qtvisible As Boolean


    Friend Enum settingprops
        spdatabase
        spfarm
        spserviceapp
        spserviceinst
        spsite
        spwebapp
        spwebtemplate
        spinforpath
        spfeature
        spprocessaccount
    End Enum


    ''' <summary>
    ''' Removes trailing CR LF pairs first, then any lone trailing CR or LF, leaving interior line
    ''' breaks alone. Example: "abc" &amp; vbCrLf &amp; vbLf ends in LF LF, not CR LF, so the first
    ''' loop does nothing and the second strips LF, LF, then CR, giving "abc". An empty string
    ''' matches neither test and comes back empty.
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
        RemoveBlankLines = text
    End Function

    ''' <summary>
    ''' Closes any open tooltip, remembers the node, and restarts TimerTooltip with a 300 ms
    ''' interval, so the tooltip shows only after the pointer rests on a node.
    ''' </summary>
    Public Sub refreshTooltip(ByVal node As DevComponents.AdvTree.Node)
        HideTooltip()
        Me._actualNode = node
        Me.TimerTooltip.Interval = 300
        Me.TimerTooltip.Enabled = True
    End Sub

    Private Sub AdvTreeObject_NodeMouseHover(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles AdvTreeObject.NodeMouseHover
        refreshTooltip(e.Node)
    End Sub

    ''' <summary>
    ''' Resets the linkclicked flag and stops TimerTooltip, so a delay started by refreshTooltip
    ''' cannot elapse after the tooltip has been dismissed.
    ''' </summary>
    Public Sub HideTooltip()
        If Tooltipglobals.linkclicked Then
            Tooltipglobals.linkclicked = False
        End If
        Me.TimerTooltip.Enabled = False
        If Not f2 Is Nothing Then
            ' Passes f2's handle to the Win32 ShowWindow call with command 0, which hides the
            ' window without closing it.
            ShowWindow(f2.Handle, 0)
            _qtvisible = False
        End If
    End Sub

    Private Sub AdvTreeObject_AfterCollapse(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles AdvTreeObject.AfterCollapse
        HideTooltip()
    End Sub

    ''' <summary>
    ''' DoEvents lets pending messages run first, so Form.ActiveForm reflects the window that took
    ''' focus. If that form is named "TreeTooltip", the tooltip stays open so the user can move into
    ''' it. If reading the active form fails, activefrm stays empty and the tooltip is hidden.
    ''' </summary>
    Private Sub TreeView1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdvTreeObject.LostFocus

        System.Windows.Forms.Application.DoEvents()
        Dim activefrm As String = ""
        Try
            If Not Form.ActiveForm Is Nothing Then
                activefrm = Form.ActiveForm.Name
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        If activefrm <> "TreeTooltip" Then
            HideTooltip()
        End If
    End Sub

    Private Sub AdvTreeObject_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AdvTreeObject.MouseMove
        Dim node As DevComponents.AdvTree.Node = AdvTreeObject.GetNodeAt(e.X, e.Y)
        ' The tooltip is kept only while the pointer stays on the node it was opened for. Empty
        ' space (node is Nothing) or a different node falls through to HideTooltip.
        If Not node Is Nothing And Not Me._actualNode Is Nothing Then
            If Me._actualNode.Equals(node) Then
                Exit Sub
            End If
        End If

        HideTooltip()
    End Sub

    Private Sub AdvTreeObject_AfterExpand(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles AdvTreeObject.AfterExpand
        HideTooltip()
    End Sub

    Private Sub AdvTreeObject_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles AdvTreeObject.Leave
        HideTooltip()
    End Sub

    ''' <summary>
    ''' Keeps the tooltip when the screen pointer lies inside f2's bounds, edges included. Example:
    ''' f2 at (100,200) with size 50x40 keeps it for a pointer at (150,240) but hides it at
    ''' (151,240).
    ''' </summary>
    Private Sub AdvTreeObject_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles AdvTreeObject.MouseLeave
        Dim p As Point = Control.MousePosition
        If Me.f2 Is Nothing Then
            Exit Sub
        End If
        Dim pf As Point = Me.f2.Location
        Dim b As Boolean = (p.Y >= pf.Y And p.Y <= pf.Y + f2.Height) AndAlso (p.X >= pf.X And p.X <= pf.X + f2.Width)
        If b Then
            Exit Sub
        End If
        HideTooltip()
    End Sub

    ''' <summary>
    ''' Delete removes the selected task unless the control is read-only. Ctrl+Alt+E runs
    ''' executeTask only under the check rules below. Any other key, or a case whose conditions
    ''' fail, goes to the base handler.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Select Case keyData
            Case Keys.Delete
                If Me.isReadOnly = False Then
                    ' Returning True marks the key as handled. When isReadOnly is True, the Case
                    ' ends and the key reaches MyBase.ProcessDialogKey.
                    Me.deleteTask()
                    Return True
                End If

            Case (Keys.Alt Or Keys.Control Or Keys.E)
                If DataGridViewXTask.SelectedRows.Count > 0 Then
                    If Not AdvTreeObject.SelectedNode Is Nothing Then

                        Dim sti As SystemTaskItem = TryCast(DataGridViewXTask.SelectedRows(0).Tag, SystemTaskItem)
                        Dim sepc As SystemParameterItemCollection
                        Dim sep As SystemParameterItem
                        ' The selected row's Tag must be a SystemTaskItem. A parameter whose
                        ' trimmed sProperty is wrapped in square brackets makes the task a choice
                        ' task.
                        sepc = ParseProperty(sti.Parameter)
                        Dim has_choice As Boolean = False

                        For Each sep In sepc
                            If sep.sProperty.Trim.StartsWith("[") And sep.sProperty.Trim.EndsWith("]") Then
                                has_choice = True
                            End If
                        Next

                        ' The selected node must have a parent, so a top-level node never triggers
                        ' execution.
                        If Not AdvTreeObject.SelectedNode.Parent Is Nothing Then

                            Dim parentNode As Node = AdvTreeObject.SelectedNode.Parent
                            ' A choice task needs at least one checked child of the parent, which
                            ' includes the selected node itself. A plain task also runs when the
                            ' parent node itself is checked.
                            If has_choice Then
                                If Not parentNode Is Nothing Then
                                    For Each node As Node In parentNode.Nodes
                                        If node.Checked Then
                                            Me.executeTask()
                                            Return True
                                        End If
                                    Next
                                End If
                            Else
                                If parentNode.Checked Then
                                    Me.executeTask()
                                    Return True
                                End If
                                If Not parentNode Is Nothing Then
                                    For Each node As Node In parentNode.Nodes
                                        If node.Checked Then
                                            Me.executeTask()
                                            Return True
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
        End Select

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' Handles Delete when the grid itself receives the key, under the same read-only rule as
    ''' ProcessDialogKey.
    ''' </summary>
    Private Sub DataGridViewXTask_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridViewXTask.KeyDown
        If Me.isReadOnly = False Then
            If e.KeyData = Keys.Delete Then
                deleteTask()
            End If
        End If
    End Sub


    ''' <summary>
    ''' SelectedNode must not be Nothing, or the member access throws a NullReferenceException. The
    ''' same applies to CollapseNode.
    ''' </summary>
    Friend Sub ExpandNode()
        AdvTreeObject.SelectedNode.Expand()
    End Sub

    Friend Sub CollapseNode()
        AdvTreeObject.SelectedNode.Collapse()
    End Sub

    ''' <summary>
    ''' Compares column 1, the display name, without regard to case. Every matching row is selected,
    ''' not only the first. If no row matches, an exception is thrown.
    ''' </summary>
    Public Sub selectSystemTaskItem(ByVal name As String)

        Dim found As Boolean = False
        For Each row As DataGridViewRow In DataGridViewXTask.Rows
            If row.Cells(1).Value.ToString.ToLower = name.ToLower Then
                row.Selected = True
                found = True
            End If
        Next

        If found = False Then
            Throw New Exception("Plugin tree entry task not found")
        End If
    End Sub

    ''' <summary>
    ''' An empty folder GUID returns every task; otherwise rows are filtered on FolderGUID. Single
    ''' quotes are doubled so the value stays inside the filter's string literal. The result is
    ''' Nothing, not an empty array, when nothing matches or an error is logged.
    ''' </summary>
    Public Function ListTask(ByVal _Folderguid As String) As SystemTaskItem()
        Dim sti() As SystemTaskItem = Nothing

        Try
            Dim selectrows() As DataRow = Nothing
            If _Folderguid = "" Then
                selectrows = _TasksDatabase.Tables("Tasks").Select()
            Else
                Dim query As String = "FolderGUID = '" & Replace(_Folderguid, "'", "''") & "'"
                selectrows = _TasksDatabase.Tables("Tasks").Select(query)
            End If

            If selectrows.Length > 0 Then
                ' Array.Resize on a Nothing array creates a new array of the requested length.
                Array.Resize(sti, selectrows.Length)
                Dim count As Integer = 0
                For count = 0 To selectrows.Length - 1
                    sti(count) = New SystemTaskItem
                    sti(count).Confirm = selectrows(count).Item("Confirm").ToString
                    sti(count).Description = selectrows(count).Item("Description").ToString
                    sti(count).Display = selectrows(count).Item("Display").ToString
                    sti(count).FolderGUID = selectrows(count).Item("FolderGUID").ToString
                    sti(count).GUID = selectrows(count).Item("GUID").ToString
                    sti(count).Script = selectrows(count).Item("Script").ToString
                    sti(count).Log = selectrows(count).Item("Log").ToString
                    sti(count).Fullpath = selectrows(count).Item("Fullpath").ToString
                    sti(count).Parameter = selectrows(count).Item("Parameter").ToString
                Next
            End If
        Catch ex As Exception
            CLog.WriteLog("Error deleting task: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        Return sti
    End Function

    ''' <summary>
    ''' Checks every sibling of the selected node except those whose SystemNodeProperties._Type
    ''' contains "static" in any case. Each sibling's Tag must be a SystemNodeProperties, because
    ''' the TryCast result is used directly. A top-level selection does nothing. SuspendLayout and
    ''' ResumeLayout batch the redraw.
    ''' </summary>
    Private Sub CheckAllNodeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckAllNodeToolStripMenuItem.Click

        AdvTreeObject.SuspendLayout()
        Dim pNode As Node = AdvTreeObject.SelectedNode.Parent
        If Not pNode Is Nothing Then
            For Each fNode As Node In pNode.Nodes
                If Not TryCast(fNode.Tag, SystemNodeProperties)._Type.ToLower.Contains("static") Then
                    fNode.Checked = True
                End If
            Next
        End If
        AdvTreeObject.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Same walk as CheckAllNodeToolStripMenuItem_Click, but unchecks the siblings. Nodes marked
    ''' "static" keep their state.
    ''' </summary>
    Private Sub ClearAllNodeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllNodeToolStripMenuItem.Click
        AdvTreeObject.SuspendLayout()
        Dim pNode As Node = AdvTreeObject.SelectedNode.Parent
        If Not pNode Is Nothing Then
            For Each fNode As Node In pNode.Nodes
                If Not TryCast(fNode.Tag, SystemNodeProperties)._Type.ToLower.Contains("static") Then
                    fNode.Checked = False
                End If
            Next
        End If
        AdvTreeObject.ResumeLayout()
    End Sub
    'API FOR EXTERNAL FUNCTIONS
    Public Function AddNodeAPI(ByVal nodeinfo As SystemNodeProperties, ByVal parentpath As String) As String
        ' A blank display name is replaced by a timestamped one. If parentpath is empty or
        ' findnode fails, the node goes under the selected node and copies its check state, or
        ' goes to the root unchecked when nothing is selected. Otherwise it goes under the found
        ' parent and copies that parent's Checked value. The result is the new node's FullPath,
        ' joined with the separator set in OpenAPI. Any failure is rethrown with the "Error adding
        ' a folder" prefix.
        Try
            If nodeinfo._DisplayName = "" Then
                nodeinfo._DisplayName = "New folder added " & Now.ToString
            End If
            Dim n As New Node
            Dim parentnode As Node = SystemExplorer.findnode(AdvTreeObject.Nodes, parentpath)
            If parentpath = "" Or parentnode Is Nothing Then
                n.CheckBoxVisible = True
                n.CheckBoxThreeState = False
                n.Text = nodeinfo._DisplayName
                n.Image = nodeinfo.Image
                n.ExpandVisibility = eNodeExpandVisibility.Visible
                n.Tag = nodeinfo
                n.Expanded = False
                If AdvTreeObject.SelectedNode Is Nothing Then
                    n.Checked = False
                    AdvTreeObject.Nodes.Add(n)
                Else
                    n.Checked = AdvTreeObject.SelectedNode.Checked
                    AdvTreeObject.SelectedNode.Nodes.Add(n)
                End If
                Return n.FullPath
            Else
                n.CheckBoxVisible = True
                n.CheckBoxThreeState = False
                n.Text = nodeinfo._DisplayName
                n.Image = nodeinfo.Image
                n.ExpandVisibility = eNodeExpandVisibility.Visible
                n.Tag = nodeinfo
                n.Checked = parentnode.Checked
                n.Expanded = False
                parentnode.Nodes.Add(n)
                Return n.FullPath
            End If


        Catch ex As Exception
            Throw New Exception("Error adding a folder: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole script file at slocation, rejects blank content, and encodes the parameters.
    ''' It then adds a grid row and a table row with a fresh GUID, with Confirm and Log set to
    ''' "true", and saves. It returns that GUID. The file path is stored as Description.
    ''' </summary>
    Public Function AddTaskFileAPI(ByVal sName As String, ByVal sguid As String, ByVal slocation As String, ByVal sbinding As String) As String
        Dim ss As String
        Dim rid As String = ""
        Try
            Dim objReader As New StreamReader(slocation)

            ' Read whole file
            ss = objReader.ReadToEnd()
            objReader.Close()

            If ss.Trim = "" Then
                Throw New Exception("No script selected.")
            End If

            ' Each parameter found by GetParam becomes "name|X|type|X|default|X|binding|Z|", with
            ' bindings matched by position from the comma-split sbinding. Example: sbinding "A,B"
            ' with parameters p1, p2 and p3 binds A and B, and p3 ends in "|X||Z|". An empty
            ' sbinding splits into one empty string, so p1 gets an empty binding.
            Dim bind() As String = sbinding.Split(","c)
            Dim pic As SystemParameterItemCollection = GetParam(ss)
            Dim newbind As String = ""
            Dim count As Integer = 0
            For Each pi As SystemParameterItem In pic
                Try
                    If bind.Length > count Then
                        newbind += pi.sParameter & "|X|" & pi.sType & "|X|" & pi.sDefault & "|X|" & bind(count) & "|Z|"
                    Else
                        newbind += pi.sParameter & "|X|" & pi.sType & "|X|" & pi.sDefault & "|X||Z|"
                    End If
                    count += 1
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
            Next

            Dim stk As New SystemTaskItem
            stk.Fullpath = ""
            stk.GUID = GlobalVars.getGUID()
            stk.Display = sName
            stk.Description = slocation
            stk.Script = ss
            stk.Parameter = newbind
            stk.FolderGUID = sguid
            stk.Confirm = "true"
            stk.Log = "true"

            ' Grid columns: 0 icon, 1 display name, 2 description, 3 GUID, 4 script, 5 folder
            ' GUID. The row Tag holds the SystemTaskItem that ProcessDialogKey reads back. Column
            ' 1's tooltip shows the script text.
            Dim index As Integer = Me.DataGridViewXTask.Rows.Add
            CType(Me.DataGridViewXTask.Rows(index).Cells(0), DataGridViewImageCell).Value = Me.imageList1.Images(0)
            Me.DataGridViewXTask.Rows(index).Cells(1).Value = stk.Display
            Me.DataGridViewXTask.Rows(index).Cells(2).Value = stk.Description
            Me.DataGridViewXTask.Rows(index).Cells(3).Value = stk.GUID
            Me.DataGridViewXTask.Rows(index).Cells(4).Value = stk.Script
            Me.DataGridViewXTask.Rows(index).Cells(5).Value = stk.FolderGUID
            Me.DataGridViewXTask.Rows(index).Tag = stk
            Me.DataGridViewXTask.Rows(index).Cells(1).ToolTipText = stk.Script
            DataGridViewXTask.Update()
            ' Sorting by display name moves rows, so index no longer locates the new task. The row
            ' selected afterwards is the first in sort order, which may be a different task.
            Me.DataGridViewXTask.Sort(Me.DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
            If DataGridViewXTask.Rows.Count > 0 Then
                DataGridViewXTask.Rows(0).Selected = True
            End If

            ' The new DataRow is added to "Tasks", and AcceptChanges marks all pending changes as
            ' accepted before the file is written. A failure here is wrapped once, then wrapped
            ' again by the outer Catch, so the message carries both prefixes.
            Try
                ' save the task
                Dim dr1 As DataRow = _TasksDatabase.Tables("Tasks").NewRow()
                dr1.Item("Fullpath") = stk.Fullpath
                dr1.Item("GUID") = stk.GUID
                dr1.Item("Display") = stk.Display
                dr1.Item("Description") = stk.Description
                dr1.Item("Script") = stk.Script
                dr1.Item("Parameter") = stk.Parameter
                dr1.Item("FolderGUID") = stk.FolderGUID
                dr1.Item("Confirm") = stk.Confirm
                dr1.Item("Log") = stk.Log
                _TasksDatabase.Tables("Tasks").Rows.Add(dr1)
                _TasksDatabase.AcceptChanges()
                Me.SaveTasksDatabase(Me._curtaskfile)
                ' rid is set only after the save succeeds. Any earlier failure leaves through an
                ' exception rather than a returned empty string.
                rid = stk.GUID
            Catch ex As Exception
                Throw New Exception("Error saving task: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try
        Catch ex As Exception
            Throw New Exception("Error inserting script from file: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        Return rid
    End Function

    ''' <summary>
    ''' Works like AddTaskFileAPI, but the script text comes by reference from GetScriptPath. Its
    ''' fname and t outputs are not used. slocation is stored only as Description.
    ''' </summary>
    Public Function AddTaskEditorAPI(ByVal sName As String, ByVal sguid As String, ByVal slocation As String, ByVal sbinding As String) As String
        Dim rid As String = ""
        Try
            Dim fname As String = ""
            Dim myText As String = ""
            Dim t As String = ""
            GlobalVars._mainapp.GetScriptPath(fname, myText, True, t)

            If myText.Trim = "" Then
                Throw New Exception("No script selected.")
            End If

            Dim bind() As String = sbinding.Split(","c)
            Dim pic As SystemParameterItemCollection = GetParam(myText)
            Dim newbind As String = ""
            Dim count As Integer = 0
            For Each pi As SystemParameterItem In pic
                Try
                    If bind.Length > count Then
                        newbind += pi.sParameter & "|X|" & pi.sType & "|X|" & pi.sDefault & "|X|" & bind(count) & "|Z|"
                    Else
                        newbind += pi.sParameter & "|X|" & pi.sType & "|X|" & pi.sDefault & "|X||Z|"
                    End If
                    count += 1
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
            Next

            Dim stk As New SystemTaskItem
            stk.Fullpath = ""
            stk.GUID = GlobalVars.getGUID()
            stk.Display = sName
            stk.Description = slocation
            stk.Script = myText
            stk.Parameter = newbind
            stk.FolderGUID = sguid
            stk.Confirm = "true"
            stk.Log = "true"

            Dim index As Integer = Me.DataGridViewXTask.Rows.Add
            CType(Me.DataGridViewXTask.Rows(index).Cells(0), DataGridViewImageCell).Value = Me.imageList1.Images(0)
            Me.DataGridViewXTask.Rows(index).Cells(1).Value = stk.Display
            Me.DataGridViewXTask.Rows(index).Cells(2).Value = stk.Description
            Me.DataGridViewXTask.Rows(index).Cells(3).Value = stk.GUID
            Me.DataGridViewXTask.Rows(index).Cells(4).Value = stk.Script
            Me.DataGridViewXTask.Rows(index).Cells(5).Value = stk.FolderGUID
            Me.DataGridViewXTask.Rows(index).Tag = stk
            Me.DataGridViewXTask.Rows(index).Cells(1).ToolTipText = stk.Script
            DataGridViewXTask.Update()
            Me.DataGridViewXTask.Sort(Me.DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
            If DataGridViewXTask.Rows.Count > 0 Then
                DataGridViewXTask.Rows(0).Selected = True
            End If

            Try
                ' save the task
                Dim dr1 As DataRow = _TasksDatabase.Tables("Tasks").NewRow()
                dr1.Item("Fullpath") = stk.Fullpath
                dr1.Item("GUID") = stk.GUID
                dr1.Item("Display") = stk.Display
                dr1.Item("Description") = stk.Description
                dr1.Item("Script") = stk.Script
                dr1.Item("Parameter") = stk.Parameter
                dr1.Item("FolderGUID") = stk.FolderGUID
                dr1.Item("Confirm") = stk.Confirm
                dr1.Item("Log") = stk.Log
                _TasksDatabase.Tables("Tasks").Rows.Add(dr1)
                _TasksDatabase.AcceptChanges()
                Me.SaveTasksDatabase(Me._curtaskfile)
                rid = stk.GUID
            Catch ex As Exception
                Throw New Exception("Error saving task: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try
        Catch ex As Exception
            Throw New Exception("Error inserting script from editor: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        Return rid
    End Function

    ''' <summary>
    ''' Removes the first "Tasks" row whose GUID matches. If none matches, indexing icTaskRows(0)
    ''' throws, the error is logged, and neither the file nor the grid changes. It then saves and
    ''' rebuilds the grid.
    ''' </summary>
    Public Sub deleteTaskAPI(ByVal _guid As String)

        Try
            Dim filter As String
            'remove the task entry
            Dim cTask As DataTable = _TasksDatabase.Tables("Tasks")
            filter = "GUID = '" & Replace(_guid, "'", "''") & "'"
            Dim icTaskRows() As DataRow = cTask.Select(filter)
            cTask.Rows.Remove(icTaskRows(0))
            _TasksDatabase.AcceptChanges()
            Me.SaveTasksDatabase(Me._curtaskfile)

            'refresh grid
            filter = "Fullpath = '" & Replace(currentfullpath, "'", "''") & "' OR FolderGUID = '" & Replace(currentguid, "'", "''") & "'"
            icTaskRows = cTask.Select(filter)
            Dim stk As SystemTaskItem
            ' Clearing first stops rows from before the delete, including the removed task, from
            ' staying on screen. Rows are added again with the same column layout as the add APIs.
            Me.DataGridViewXTask.Rows.Clear()
            For Each dr As DataRow In icTaskRows

                stk = New SystemTaskItem
                stk.Fullpath = dr.Item("Fullpath").ToString
                stk.GUID = dr.Item("GUID").ToString
                stk.Display = dr.Item("Display").ToString
                stk.Description = dr.Item("Description").ToString
                stk.Script = dr.Item("Script").ToString
                stk.Parameter = dr.Item("Parameter").ToString
                stk.FolderGUID = dr.Item("FolderGUID").ToString
                stk.Confirm = dr.Item("Confirm").ToString
                stk.Log = dr.Item("Log").ToString

                Dim index As Integer = Me.DataGridViewXTask.Rows.Add
                CType(Me.DataGridViewXTask.Rows(index).Cells(0), DataGridViewImageCell).Value = Me.imageList1.Images(0)
                Me.DataGridViewXTask.Rows(index).Cells(1).Value = stk.Display
                Me.DataGridViewXTask.Rows(index).Cells(2).Value = stk.Description
                Me.DataGridViewXTask.Rows(index).Cells(3).Value = stk.GUID
                Me.DataGridViewXTask.Rows(index).Cells(4).Value = stk.Script
                Me.DataGridViewXTask.Rows(index).Cells(5).Value = stk.FolderGUID
                Me.DataGridViewXTask.Rows(index).Tag = stk
                Me.DataGridViewXTask.Rows(index).Cells(1).ToolTipText = stk.Script
                DataGridViewXTask.Update()
            Next

            DataGridViewXTask.Update()
            Me.DataGridViewXTask.Sort(Me.DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
            If DataGridViewXTask.Rows.Count > 0 Then
                DataGridViewXTask.Rows(0).Selected = True
            End If
        Catch ex As Exception
            CLog.WriteLog("Error deleting task: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' The task file shares the tree file's name with its last extension replaced by ".bin". For
    ''' example, "C:\x\tree.xml" gives "C:\x\tree.bin". A path with no dot makes LastIndexOf return
    ''' -1, and Substring then throws ArgumentOutOfRangeException. The paths and separator are set
    ''' before the tree is deserialized and the tasks are loaded. Clearing the grid drops rows left
    ''' from the previous file.
    ''' </summary>
    Friend Sub OpenAPI(ByVal path As String)
        _curPath = path
        _curtaskfile = path.Substring(0, path.LastIndexOf(".")) & ".bin"
        AdvTreeObject.PathSeparator = "\"
        _runscriptfirsttime = True
        GlobalTreeView.DeserializeTreeViewRunSystem(AdvTreeObject, _curPath)
        LoadTasksDatabase(_curtaskfile)
        DataGridViewXTask.Rows.Clear()
    End Sub

    ''' <summary>
    ''' The local f2 here is the destination .bin path, built the same way as in OpenAPI. Both files
    ''' are copied before the fields change, so if a copy throws, the control still points at the
    ''' old files. After a successful copy, later saves go to the new location.
    ''' </summary>
    Friend Sub SaveAPI(ByVal path As String)
        Dim f2 As String = path.Substring(0, path.LastIndexOf(".")) & ".bin"
        FileIO.FileSystem.CopyFile(Me._curtaskfile, f2, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)
        FileIO.FileSystem.CopyFile(Me._curPath, path, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)
        _curtaskfile = f2
        _curPath = path
    End Sub

    ''' <summary>
    ''' Loads the configuration for _curPath, then writes Author, Description or StartupScript both
    ''' to the tree's SystemExplorerProperties Tag and to ss._nsep, and saves the XML. An
    ''' unrecognised ptype changes nothing but still saves. Errors, including a Nothing Tag, are
    ''' logged rather than thrown.
    ''' </summary>
    Public Sub setPropertyAPI(ByVal ptype As String, ByVal value As String)
        Try
            Dim ss As FormSystemExplorerConfiguration = New FormSystemExplorerConfiguration
            ss.xmlfilename = _curPath
            ss.setup(False, "", "", Nothing)
            Dim SysExplorerProperties As SystemExplorerProperties = AdvTreeObject.Tag
            Select Case ptype
                Case "Author"
                    SysExplorerProperties.Author = value
                    ss._nsep.Author = value

                Case "Description"
                    SysExplorerProperties.Description = value
                    ss._nsep.Description = value

                Case "StartupScript"
                    SysExplorerProperties.StartupScript = value
                    ss._nsep.StartupScript = value

            End Select
            AdvTreeObject.Tag = SysExplorerProperties
            ss.SaveXML(_curPath)
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

    End Sub

End Class

''' <summary>
''' sParameter, sType and sDefault are joined into the task's parameter string. An sProperty wrapped
''' in brackets marks a choice task in ProcessDialogKey. All four start as empty strings.
''' </summary>
Friend Class SystemParameterItem
    Public sParameter As String = ""
    Public sType As String = ""
    Public sDefault As String = ""
    Public sProperty As String = ""
End Class

''' <summary>
''' Typed wrapper over CollectionBase. Add appends to the end, and the indexer returns the stored
''' item with an implicit cast; an out-of-range index in Item throws from the underlying list.
''' </summary>
Friend Class SystemParameterItemCollection
    Inherits CollectionBase

    Public Sub Add(ByVal pi As SystemParameterItem)
        List.Add(pi)

    End Sub

    Public Sub Remove(ByVal index As Integer)
        ' An out-of-range index shows a message box instead of throwing. Example: with Count 3,
        ' index 3 or -1 shows "Index not valid!", while index 2 removes the last item.
        If index > Count - 1 Or index < 0 Then
            MessageBox.Show("Index not valid!")
        Else
            List.RemoveAt(index)
        End If
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As SystemParameterItem
        Get
            Return List(index)
        End Get
    End Property

End Class
