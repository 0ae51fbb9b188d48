' Deletes and renames entries in the tree, draws drag-and-drop insertion markers, and shows or
' hides the tooltip window. Deletion in checkbox mode removes every node gathered into _delnodes;
' otherwise it removes the selected node and the rows of the editor dataset's "Editor" table that
' belong to it. Renaming is two steps: RenameItem switches label editing on, and
' TreeView1_AfterLabelEdit validates the new text, rewrites the matching "Editor" rows to the new
' path, saves, and switches editing off again. The drawing methods paint markers straight onto the
' control and clear _refreshed. SetNewNodeMap and SetMapsEqual track a drop position as an index
' path string.
Option Explicit On
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Text
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing
Imports System.Threading
Imports DevComponents.DotNetBar

Partial Friend Class TreeViewSelector
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' When prompt is False no dialog is shown, and in checkbox mode an empty selection throws
    ''' instead of showing a message. Only the single-selection branch removes "Editor" rows; the
    ''' checkbox branch removes tree nodes and saves.
    ''' </summary>
    Sub DeleteEntry(ByVal prompt As Boolean)

        ' A fresh collection on each call, filled during the RemoveCheckedNodes pass below and
        ' read afterwards; it is set back to Nothing at the end.
        _delnodes = New Collection(Of TreeNode)
        If TreeView1.CheckBoxes Then
            For Each node As TreeNode In TreeView1.Nodes
                Me.RemoveCheckedNodes(node)
            Next
            ' Repainting is suspended while nodes are removed, so every path out of this branch
            ' must reach EndUpdate. The throw below therefore calls EndUpdate itself, because
            ' throwing skips the call after this If block.
            TreeView1.BeginUpdate()
            If _delnodes.Count > 0 Then
                If prompt Then
                    ' On Cancel, nothing is removed and nothing is saved.
                    If MessageBoxEx.Show(Me.MSG_CONFIRM_SELECTED_DELETE, DIALOG_TITLE_DELETE, Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxIcon.Question) = DialogResult.OK Then
                        For Each node As TreeNode In _delnodes
                            node.Remove()
                        Next
                        Save()
                    End If
                Else
                    For Each node As TreeNode In _delnodes
                        node.Remove()
                    Next
                    Save()
                End If
            Else
                If prompt Then
                    MessageBoxEx.Show(MSG_NO_SELECTION_DELETE, DIALOG_TITLE_DELETE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    TreeView1.EndUpdate()
                    Throw New Exception(MSG_NO_SELECTION_DELETE)
                End If
                End If

            TreeView1.EndUpdate()
        Else
            If TreeView1.SelectedNode IsNot Nothing Then
                If prompt Then
                    Dim t As String = TreeView1.SelectedNode.Text
                    ' The node's text appears quoted in both the message and the title, and only
                    ' Yes deletes.
                    If MessageBoxEx.Show("Are you sure you wish to remove this node: " & vbCrLf & vbCrLf + """" & t & """?", _
                     "Delete """ & t & """?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Dim te As TreeEntry = CType(TreeView1.SelectedNode.Tag, TreeEntry)
                        Dim DeletedQuery As String = ""
                        ' A folder uses LIKE with a trailing "\*", which matches every row whose
                        ' Document_Filename lies under the folder; an entry needs an exact match.
                        ' For example, FileName "f" and folder path "A\B" give "Document_Filename
                        ' like '~fA\B\*'". Single quotes in the path are doubled so the filter
                        ' expression stays valid, so "Bob's" becomes "Bob''s".
                        If te.Type = TreeEntry.EntryType.Folder Then
                            DeletedQuery = "Document_Filename like '~" + FileName + TreeView1.SelectedNode.FullPath.Replace("'", "''") + "\*'"
                        Else
                            DeletedQuery = "Document_Filename = '~" + FileName + TreeView1.SelectedNode.FullPath.Replace("'", "''") + "'"
                        End If
                        Dim EditorDataset As DataSet = PSP.Components.CodeExpansion.Database.GetEditorDatabase()
                        ' Select returns a separate array, so removing rows from the table inside
                        ' this loop does not disturb the iteration.
                        Dim EditorRows() As DataRow = EditorDataset.Tables("Editor").Select(DeletedQuery)
                        If EditorRows.Length > 0 Then
                            For Each r As DataRow In EditorRows
                                EditorDataset.Tables("Editor").Rows.Remove(r)
                            Next
                        End If
                        TreeView1.SelectedNode.Remove()
                    End If
                    ' Save runs whether or not the user answered Yes.
                    Save()
                Else
                    ' Same steps as the prompted branch, without the confirmation dialog.
                    Dim te As TreeEntry = CType(TreeView1.SelectedNode.Tag, TreeEntry)
                    Dim DeletedQuery As String = ""
                    If te.Type = TreeEntry.EntryType.Folder Then
                        DeletedQuery = "Document_Filename like '~" + FileName + TreeView1.SelectedNode.FullPath.Replace("'", "''") + "\*'"
                    Else
                        DeletedQuery = "Document_Filename = '~" + FileName + TreeView1.SelectedNode.FullPath.Replace("'", "''") + "'"
                    End If
                    Dim EditorDataset As DataSet = PSP.Components.CodeExpansion.Database.GetEditorDatabase()
                    Dim EditorRows() As DataRow = EditorDataset.Tables("Editor").Select(DeletedQuery)
                    If EditorRows.Length > 0 Then
                        For Each r As DataRow In EditorRows
                            EditorDataset.Tables("Editor").Rows.Remove(r)
                        Next
                    End If
                    TreeView1.SelectedNode.Remove()

                    Save()
                End If
            End If
        End If

        _delnodes = Nothing
    End Sub

    ''' <summary>
    ''' Reverts by calling Open on the path held in _curPath.
    ''' </summary>
    Private Sub UndoAllChanges()
        Me.Open(_curPath)
    End Sub
   
    ''' <summary>
    ''' Label editing is enabled only for this one edit; TreeView1_AfterLabelEdit clears
    ''' _IsLabelEditMode and turns LabelEdit back off. Nothing happens when no node is selected.
    ''' </summary>
    Public Sub RenameItem()
        If TreeView1.SelectedNode IsNot Nothing Then
            TreeView1.LabelEdit = True
            _IsLabelEditMode = True
            TreeView1.SelectedNode.BeginEdit()
        End If

    End Sub

    ''' <summary>
    ''' Draws a 2-pixel line along NodeOver's top edge, running from left of its icon to 4 pixels
    ''' short of the control's right edge, with a small filled shape at each end. Drawing goes
    ''' through CreateGraphics, so the marker lasts only until the next repaint. Example:
    ''' Bounds.Left 40 with a 16-pixel image gives iPointerHeight 24 and a left end at x 16.
    ''' </summary>
    Private Sub DrawLeafTopPlaceholders(ByVal NodeOver As TreeNode)
        Dim g As Graphics = Me.TreeView1.CreateGraphics()
        Dim iPointerHeight As Integer = TreeView1.ImageList.Images(NodeOver.ImageIndex).Size.Width + 8
        Dim iMidPoint As Integer = NodeOver.Bounds.Left - iPointerHeight
        Dim iMidPoint2 As Integer = Me.TreeView1.Width - 4

        Dim MyPoints() As Point = {New Point(iMidPoint, NodeOver.Bounds.Top - 4), New Point(iMidPoint, NodeOver.Bounds.Top + 4), New Point(iMidPoint + 4, NodeOver.Bounds.Y), _
         New Point(iMidPoint + 4, NodeOver.Bounds.Top - 1), New Point(iMidPoint, NodeOver.Bounds.Top - 5)}
        Dim MyPoints2() As Point = {New Point(iMidPoint2, NodeOver.Bounds.Top - 4), New Point(iMidPoint2, NodeOver.Bounds.Top + 4), New Point(iMidPoint2 - 4, NodeOver.Bounds.Y), _
         New Point(iMidPoint2 - 4, NodeOver.Bounds.Top - 1), New Point(iMidPoint2, NodeOver.Bounds.Top - 5)}

        g.FillPolygon(Brushes.Black, MyPoints)
        g.FillPolygon(Brushes.Black, MyPoints2)

        Using p As New Pen(Color.Black, 2)
            g.DrawLine(p, New Point(iMidPoint, NodeOver.Bounds.Top), New Point(iMidPoint2, NodeOver.Bounds.Top))
        End Using
        g.Dispose()
        ' False records that a marker is now painted on screen.
        Me._refreshed = False
    End Sub

    ''' <summary>
    ''' Draws the same marker as the top version, but along the bottom edge. When ParentDragDrop is
    ''' given, the left end lines up with that node's icon instead of NodeOver's, so the line starts
    ''' at the parent's indent.
    ''' </summary>
    Private Sub DrawLeafBottomPlaceholders(ByVal NodeOver As TreeNode, ByVal ParentDragDrop As TreeNode)
        Dim g As Graphics = Me.TreeView1.CreateGraphics()

        Dim iPointerHeight As Integer = TreeView1.ImageList.Images(NodeOver.ImageIndex).Size.Width + 8
        Dim iMidPoint As Integer
        If ParentDragDrop IsNot Nothing Then
            iMidPoint = ParentDragDrop.Bounds.Left - (TreeView1.ImageList.Images(ParentDragDrop.ImageIndex).Size.Width + 8)
        Else
            iMidPoint = NodeOver.Bounds.Left - iPointerHeight
        End If

        Dim iMidPoint2 As Integer = Me.TreeView1.Width - 4

        Dim MyPoints() As Point = {New Point(iMidPoint, NodeOver.Bounds.Bottom - 4), New Point(iMidPoint, NodeOver.Bounds.Bottom + 4), New Point(iMidPoint + 4, NodeOver.Bounds.Bottom), _
         New Point(iMidPoint + 4, NodeOver.Bounds.Bottom - 1), New Point(iMidPoint, NodeOver.Bounds.Bottom - 5)}
        Dim MyPoints2() As Point = {New Point(iMidPoint2, NodeOver.Bounds.Bottom - 4), New Point(iMidPoint2, NodeOver.Bounds.Bottom + 4), New Point(iMidPoint2 - 4, NodeOver.Bounds.Bottom), _
         New Point(iMidPoint2 - 4, NodeOver.Bounds.Bottom - 1), New Point(iMidPoint2, NodeOver.Bounds.Bottom - 5)}

        g.FillPolygon(Brushes.Black, MyPoints)
        g.FillPolygon(Brushes.Black, MyPoints2)

        Using p As New Pen(Color.Black, 2)
            g.DrawLine(p, New Point(iMidPoint, NodeOver.Bounds.Bottom), New Point(iMidPoint2, NodeOver.Bounds.Bottom))
        End Using
        g.Dispose()
        Me._refreshed = False
    End Sub

    ''' <summary>
    ''' Uses the same geometry as DrawLeafTopPlaceholders: the same points and line along NodeOver's
    ''' top edge.
    ''' </summary>
    Private Sub DrawFolderTopPlaceholders(ByVal NodeOver As TreeNode)
        Dim g As Graphics = Me.TreeView1.CreateGraphics()

        Dim iPointerHeight As Integer = TreeView1.ImageList.Images(NodeOver.ImageIndex).Size.Width + 8
        Dim iMidPoint As Integer = NodeOver.Bounds.Left - iPointerHeight
        Dim iMidPoint2 As Integer = Me.TreeView1.Width - 4

        Dim MyPoints() As Point = {New Point(iMidPoint, NodeOver.Bounds.Top - 4), New Point(iMidPoint, NodeOver.Bounds.Top + 4), New Point(iMidPoint + 4, NodeOver.Bounds.Y), _
         New Point(iMidPoint + 4, NodeOver.Bounds.Top - 1), New Point(iMidPoint, NodeOver.Bounds.Top - 5)}
        Dim MyPoints2() As Point = {New Point(iMidPoint2, NodeOver.Bounds.Top - 4), New Point(iMidPoint2, NodeOver.Bounds.Top + 4), New Point(iMidPoint2 - 4, NodeOver.Bounds.Y), _
         New Point(iMidPoint2 - 4, NodeOver.Bounds.Top - 1), New Point(iMidPoint2, NodeOver.Bounds.Top - 5)}
        g.FillPolygon(Brushes.Black, MyPoints)
        g.FillPolygon(Brushes.Black, MyPoints2)

        Using p As New Pen(Color.Black, 2)
            g.DrawLine(p, New Point(iMidPoint, NodeOver.Bounds.Top), New Point(iMidPoint2, NodeOver.Bounds.Top))
        End Using
        g.Dispose()
        Me._refreshed = False
    End Sub

    ''' <summary>
    ''' Draws a small filled pointer 6 pixels right of the end of the label, at the node's vertical
    ''' middle. refreshme is called before the fill, and no line is drawn.
    ''' </summary>
    Private Sub DrawAddToFolderPlaceholder(ByVal NodeOver As TreeNode)
        Dim g As Graphics = Me.TreeView1.CreateGraphics()
        Dim iPointerHeight As Integer = NodeOver.Bounds.Right + 6

        Dim MyPoints() As Point = {New Point(iPointerHeight, NodeOver.Bounds.Y + NodeOver.Bounds.Height / 2 + 4), _
                                   New Point(iPointerHeight, NodeOver.Bounds.Y + NodeOver.Bounds.Height / 2 + 4), _
                                   New Point(iPointerHeight - 4, NodeOver.Bounds.Y + NodeOver.Bounds.Height / 2), _
                                   New Point(iPointerHeight - 4, NodeOver.Bounds.Y + NodeOver.Bounds.Height / 2 - 1), _
                                   New Point(iPointerHeight, NodeOver.Bounds.Y + NodeOver.Bounds.Height / 2 - 5)}

        refreshme()
        g.FillPolygon(Brushes.Black, MyPoints)
        g.Dispose()

        Me._refreshed = False
    End Sub

    ''' <summary>
    ''' Builds an index path from the root down to tnNode, such as "0|2". With boolBelowNode True,
    ''' the node's own index is incremented, so the same node gives "0|3"; each ancestor prepends
    ''' its Index followed by "|".
    ''' </summary>
    Private Sub SetNewNodeMap(ByVal tnNode As TreeNode, ByVal boolBelowNode As Boolean)
        Dim workNode As TreeNode
        ' Setting Length to zero clears the builder so it can be reused.
        NewNodeMap.Length = 0
        If boolBelowNode = True Then
            NewNodeMap.Insert(0, tnNode.Index + 1)
        Else
            NewNodeMap.Insert(0, tnNode.Index)
        End If

        workNode = tnNode
        Do While Not workNode.Parent Is Nothing
            workNode = workNode.Parent
            If NewNodeMap.Length = 0 AndAlso boolBelowNode <> False Then
                NewNodeMap.Insert(0, workNode.Index + 1 & "|")
            Else
                NewNodeMap.Insert(0, workNode.Index & "|")
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Returns True when the newly built map matches the stored NodeMap. Otherwise it stores the
    ''' new map and falls through to the Function's default of False, so a second call with an
    ''' unchanged map returns True.
    ''' </summary>
    Private Function SetMapsEqual() As Boolean
        If NewNodeMap.ToString = NodeMap Then
            Return True
        End If
        NodeMap = NewNodeMap.ToString
    End Function

    ''' <summary>
    ''' Collapsing a branch can move nodes out from under the tooltip, so the tooltip is hidden.
    ''' </summary>
    Private Sub TreeView1_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCollapse
        HideTooltip()
    End Sub

    ''' <summary>
    ''' DoEvents runs first so that ActiveForm reflects where focus went. If focus moved to the form
    ''' named "TreeTooltip", the tooltip stays open; if reading ActiveForm fails, the error is
    ''' logged and the tooltip is hidden.
    ''' </summary>
    Private Sub TreeView1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.LostFocus
        System.Windows.Forms.Application.DoEvents()
        Dim activeform As String = ""
        Try
            If Form.ActiveForm IsNot Nothing Then
                activeform = Form.ActiveForm.Name
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
        If activeform <> "TreeTooltip" Then
            Me.HideTooltip()
        End If
    End Sub

    ''' <summary>
    ''' Stopping TimerTooltip keeps a pending show from firing. f2 is hidden with ShowWindow command
    ''' 0 (hide) rather than closed, so the same window can be shown again, and _qtvisible is
    ''' cleared to match.
    ''' </summary>
    Public Sub HideTooltip()
        If Tooltipglobals.linkclicked = True Then
            Tooltipglobals.linkclicked = False
        End If
        Me.TimerTooltip.Enabled = False
        If Not f2 Is Nothing Then
            ShowWindow(Me.f2.Handle.ToInt32, 0)
            _qtvisible = False
        End If
    End Sub

    ''' <summary>
    ''' The tooltip survives only while the pointer is over a node's label; anywhere else, including
    ''' empty space, hides it.
    ''' </summary>
    Private Sub TreeView1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseMove
        Dim Node As System.Windows.Forms.TreeNode = TreeView1.GetNodeAt(e.X, e.Y)
        If Node IsNot Nothing Then
            Dim HTI As TreeViewHitTestInfo = TreeView1.HitTest(e.X, e.Y)
            If HTI.Location = TreeViewHitTestLocations.Label Then
                Return
            End If
        End If
        Me.HideTooltip()
    End Sub

    ''' <summary>
    ''' A user setting decides whether a double-click executes the node or inserts it.
    ''' </summary>
    Private Sub TreeView1_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.QCSExecuteOnDoubleClick) Then
            ExecuteCurrentNode(TreeViewSelector.InsertMode.ConsoleExecute, False, True)
        Else
            ExecuteCurrentNode(TreeViewSelector.InsertMode.ConsoleInsert, False, True)
        End If
    End Sub


    Private Sub TreeView1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit
        Try
            ' Comparing a String with Nothing in VB treats Nothing as "", so this cancels both a
            ' cancelled edit (Label is Nothing) and an empty label.
            If e.Label <> Nothing Then
                If (e.Label.Trim <> "") Then
                    ' Any character that is not allowed in a file name rejects the new label and
                    ' cancels the edit.
                    Dim InvalidChars() As Char = Path.GetInvalidFileNameChars()
                    For Each c As Char In InvalidChars
                        If e.Label.Contains(c) Then
                            MessageBoxEx.Show("Label contains invalid filename character(s)", "Invalid Character(s)", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            e.CancelEdit = True
                            Return
                        End If
                    Next

                    ' An unchanged label cancels the edit, so nothing is rewritten or saved.
                    If e.Node.Text <> e.Label Then
                        Dim te As TreeEntry = CType(e.Node.Tag, TreeEntry)
                        Dim parentname As String = ""
                        If e.Node.Parent Is Nothing Then
                            parentname = ""
                        Else
                            ' The parent's path plus a trailing backslash; a root node gets an
                            ' empty prefix.
                            parentname = e.Node.Parent.FullPath & "\"
                        End If

                        Dim fileSpec As String = ""
                        If te.Type = TreeEntry.EntryType.Folder Then
                            fileSpec = "Document_Filename like '~" + FileName + e.Node.FullPath.Replace("'", "''") + "\*'"
                        Else
                            fileSpec = "Document_Filename = '~" + FileName + e.Node.FullPath.Replace("'", "''") + "'"
                        End If

                        ' Check for open file that matches the old file.
                        Dim EditorDataset As DataSet = PSP.Components.CodeExpansion.Database.GetEditorDatabase()
                        Dim EditorRows() As DataRow = EditorDataset.Tables("Editor").Select(fileSpec)
                        If EditorRows.Length > 0 Then
                            For Each r As DataRow In EditorRows
                                ' Copy an open file.
                                Dim nr As DataRow = EditorDataset.Tables("Editor").NewRow()
                                nr("Type") = r("Type")
                                ' The old prefix is cut off and the new label spliced in.
                                ' e.Node.Text still holds the old label during this event.
                                ' Example: FileName "f", node "A\B" renamed to "C", row "~fA\B\x":
                                ' the prefix "~fA\B" is removed, leaving "\x", and the result is
                                ' "~fA\C\x".
                                nr("Document_Filename") = "~" + FileName + parentname + e.Label + r("Document_Filename").ToString().Substring(("~" + FileName + parentname + e.Node.Text).Length)
                                nr("StartOff") = r("StartOff")
                                nr("Endoff") = r("Endoff")
                                nr("ParseData") = r("ParseData")
                                nr("Line") = r("Line")
                                nr("Text") = r("Text")
                                EditorDataset.Tables("Editor").Rows.Add(nr)
                                ' The copy is added under the new name before the old row is
                                ' removed; iterating the array returned by Select keeps this safe.
                                EditorDataset.Tables("Editor").Rows.Remove(r)
                            Next
                        End If

                        If te Is Nothing Then
                            te = New TreeEntry
                        End If
                        ' Only the entry's Name and Modified change here; the tree applies the new
                        ' text to the node itself after this handler, because the edit is not
                        ' cancelled.
                        te.Name = e.Label
                        te.Modified = Now
                        e.Node.Tag = te
                        Me.Save()
                    Else
                        e.CancelEdit = True
                    End If
                End If
            Else
                e.CancelEdit = True
            End If
            _IsLabelEditMode = False
            TreeView1.LabelEdit = False
        Catch ex As Exception
            ' Errors are logged and not rethrown.
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    Private Sub TreeView1_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeSelect
    End Sub
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If TreeView1.SelectedNode Is Nothing Then
            Return
        End If

        ' Publishes the selected node through PSP.GlobalVars._CurrentEntry.
        PSP.GlobalVars._CurrentEntry = TreeView1.SelectedNode
        Me.HideTooltip()
    End Sub



    ''' <summary>
    ''' Hides the tooltip, clears _actualNode and restarts TimerTooltip at 300 ms. The overload
    ''' below does the same but sets _actualNode to the given node.
    ''' </summary>
    Public Sub refreshTooltip()

        Me.HideTooltip()
        _actualNode = Nothing
        Me.TimerTooltip.Interval = 300
        Me.TimerTooltip.Enabled = True
    End Sub

    Public Sub refreshTooltip(ByVal node As TreeNode)
        Me.HideTooltip()
        _actualNode = node

        Me.TimerTooltip.Interval = 300
        Me.TimerTooltip.Enabled = True
    End Sub

End Class
