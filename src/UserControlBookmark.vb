' Lists the bookmarks of every open editor tab in one grid and lets the user jump to them, toggle
' them, enable or disable them, and remove them. RefreshBookmarkInfo rebuilds the grid from
' scratch by walking the main app's dock items and each editor's line indicators named "Bookmark".
' The other actions change editor state or raise eRemoveBookmark, then call RefreshBookmarkInfo
' again. Each row carries the editor's _mytempname in its Tag and a one-based line number in the
' "Line" cell, and later actions use those two values to find the editor and the indicator again.
Imports ActiproSoftware.SyntaxEditor

Public Class UserControlBookmark
  ''' <summary>
  ''' Serializes grid rebuilds so only one refresh runs at a time.
  ''' </summary>
  Private _locker As New Object
  ''' <summary>
  ''' SyncLock lets the same thread re-enter, so this flag is what makes a nested call during a
  ''' rebuild return at once instead of clearing half-built rows.
  ''' </summary>
  Private _refreshing As Boolean = False

  ''' <summary>
  ''' Raised with a row's Tag, the editor temp name, and its one-based line text; taking the
  ''' bookmark out of the document is left to the handler.
  ''' </summary>
  Public Event eRemoveBookmark(ByVal tempfile As String, ByVal line As String)

  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

  Public Delegate Sub _RefreshBookmarkInfo()
  ''' <summary>
  ''' Calls from other threads re-run this method on the UI thread through Invoke, because the grid
  ''' may only be touched there.
  ''' </summary>
  Public Sub RefreshBookmarkInfo()
    If Me.InvokeRequired Then
      Me.Invoke(New _RefreshBookmarkInfo(AddressOf RefreshBookmarkInfo))
    Else
      If _refreshing Then Exit Sub
      SyncLock _locker
        Dim br As BookmarkResultItem
        Dim _editor As UserControlEditorBase = Nothing
        Dim _Bookmarkcount As Integer = 0
        Dim name As String = ""

        Try
          ' One item is reused for every bookmark; its fields are copied into cells before the
          ' next bookmark overwrites them.
          br = New BookmarkResultItem
          _refreshing = True
          With Me.DataGridViewXBookmark
            .SuspendLayout()

            ' Every refresh starts from an empty grid, so selection and hidden rows from the
            ' previous build do not carry over.
            .Rows.Clear()
            For Each ti As DevComponents.DotNetBar.DockContainerItem In GlobalVars._mainapp.BarMainApp.Items
              ' Only live dock items whose first child control is an editor add rows.
              If ti.IsDisposed Then Continue For
              If ti.Control.Controls.Count > 0 AndAlso TypeOf ti.Control.Controls(0) Is UserControlEditorBase Then

                Dim _rowid As Integer

                _editor = CType(ti.Control.Controls(0), UserControlEditorBase)
                name = _editor.SyntaxEditorMain.Document.Filename

                ' Drops the tilde and everything up to and including the first ".xml", so
                ' "~a.xml\b.vb" becomes "a.xml\b.vb" and then "\b.vb".
                If name.StartsWith("~") And name.Contains(".xml") Then
                  name = name.Substring(1)
                  name = name.Substring(name.IndexOf(".xml") + 4)
                End If

                ' A document with no filename falls back to the dock item's text with one trailing
                ' "*" removed, so "Script1*" becomes "Script1".
                If name = "" Then
                  name = ti.ToString
                  If name.EndsWith("*") Then
                    name = name.Substring(0, name.Length - 1)
                  End If
                End If

                For Each bm As LineIndicator In _editor.SyntaxEditorMain.Document.LineIndicators
                  If bm.Name = "Bookmark" Then
                    ' The counter is not reset per editor, so names run Bookmark1, Bookmark2 and
                    ' so on across all tabs in dock order.
                    _Bookmarkcount += 1
                    br.Script = name
                    ' CanNavigateTo serves as the enabled flag, and EnableDisableSelected flips
                    ' it.
                    br.Enabled = bm.CanNavigateTo
                    br.Name = bm.Name & _Bookmarkcount.ToString
                    ' DocumentLineIndex is zero-based and the grid is one-based: index 9 shows as
                    ' "10", and the other methods subtract 1 again.
                    br.Line = CStr(bm.DocumentLineIndex + 1)

                    _rowid = .Rows.Add()

                    If br.Enabled Then
                      ' ImageList1 must hold the enabled glyph at index 0 and the disabled glyph
                      ' at index 1.
                      TryCast(.Rows.Item(_rowid).Cells.Item("EnabledState"), DataGridViewImageCell).Value = ImageList1.Images(0)
                      .Rows(_rowid).Cells("EnabledState").ToolTipText = "Enabled"
                    Else
                      TryCast(.Rows.Item(_rowid).Cells.Item("EnabledState"), DataGridViewImageCell).Value = ImageList1.Images(1)
                      .Rows(_rowid).Cells("EnabledState").ToolTipText = "Disabled"
                    End If

                    Dim usercontroleditorbase As UserControlEditorBase = TryCast(ti.Control.Controls(0), UserControlEditorBase)
                    .Rows(_rowid).Cells("BookmarkName").Value = br.Name

                    ' When CheckQuickClick is true for the editor, the Script column shows the
                    ' editor's _nodeFullPath instead of the name worked out above.
                    If GlobalData.CheckQuickClick(usercontroleditorbase.SyntaxEditorMain) Then
                      .Rows(_rowid).Cells("Script").Value = usercontroleditorbase._nodeFullPath
                    Else
                      .Rows(_rowid).Cells("Script").Value = br.Script
                    End If

                    .Rows(_rowid).Cells("Line").Value = br.Line
                    ' The temp name is the key that removal, enable toggling, navigation and the
                    ' current-editor filter use to find the editor.
                    .Rows(_rowid).Tag = usercontroleditorbase._mytempname
                    If Me.CheckBoxItemCurrentEditor.Checked Then
                      If GlobalVars._MainApp._ActiveEditor IsNot Nothing Then

                        ' Applies the current-editor filter as rows are built. Rows with an empty
                        ' Script stay visible here, while updateActiveDocumentBookmark keys that
                        ' case on an empty Tag.
                        If .Rows(_rowid).Tag = GlobalVars._MainApp._ActiveEditor._mytempname Or br.Script = "" Then
                          .Rows(_rowid).Visible = True
                        Else
                          .Rows(_rowid).Visible = False
                        End If
                      Else
                        .Rows(_rowid).Visible = True
                      End If
                    Else
                      .Rows(_rowid).Visible = True
                    End If

                  End If

                Next

              End If
            Next
            ' Delete and enable start disabled after a rebuild, and SelectionChanged turns them
            ' back on once a row is selected.
            Me.ButtonItemToogle.Enabled = True
            Me.ButtonItemDelete.Enabled = False
            Me.ButtonItemEnable.Enabled = False
            .Refresh()
            .ResumeLayout()

            'fix for stuck cursor in datagirdview control based popup preview
            .ClearSelection()

          End With

        Catch ex As Exception
          CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        ' Sits after End Try, so an exception logged by the Catch does not leave later refreshes
        ' blocked.
        _refreshing = False
      End SyncLock
    End If
  End Sub
  Private Sub DataGridViewXBreakpoint_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridViewXBookmark.KeyDown
    ' Enter jumps to the selected bookmark. Ctrl+A selects all rows, Alt+R removes and Alt+E
    ' toggles enabled. Modifiers are compared exactly, so Ctrl+Shift+A does nothing.
    If e.KeyCode = Keys.Enter Then
      PositionFindInDocument()
      Exit Sub
    End If

    Select Case e.Modifiers
      Case System.Windows.Forms.Keys.Control
        If e.KeyCode = Keys.A Then
          For Each r As DataGridViewRow In DataGridViewXBookmark.Rows
            r.Selected = True
          Next
        End If
      Case System.Windows.Forms.Keys.Alt
        If e.KeyCode = Keys.R Then
          RemoveSelected()
        ElseIf e.KeyCode = Keys.E Then
          EnableDisableSelected()
        End If

    End Select
  End Sub

  Private Sub RemoveSelected()
    Me.Cursor = Cursors.WaitCursor
    Dim line As String
    Dim tempfile As String

    With Me.DataGridViewXBookmark

      .SuspendLayout()

      ' Each selected row raises the event and is removed from the grid. The refresh at the end
      ' then rebuilds from the editors, so a row whose bookmark the handler kept shows up again.
      For Each r As DataGridViewRow In .SelectedRows
        If .Rows.Count > 0 Then
          tempfile = CStr(r.Tag)
          line = CStr(r.Cells("Line").Value)

          RaiseEvent eRemoveBookmark(tempfile, line)

          .Rows.Remove(r)
        End If
      Next

      .ResumeLayout()

    End With

    RefreshBookmarkInfo()
    Me.Cursor = Cursors.Default
  End Sub

  Private Sub EnableDisableSelected()
    Dim nodeContainer As DevComponents.DotNetBar.DockContainerItem
    Dim tempfile As String
    Dim found As Boolean = False
    Dim _editor As UserControlEditorBase = Nothing

    Me.Cursor = Cursors.WaitCursor

    With Me.DataGridViewXBookmark
      .SuspendLayout()

      ' For each selected row, every tab with the matching temp name is searched. The counter n
      ' tracks the position of the first "Bookmark" indicator on line minus one, and that
      ' indicator is reached by index to flip CanNavigateTo. Invalidate repaints the editor so its
      ' glyph changes.
      For Each dr As DataGridViewRow In .Rows
        If dr.Selected Then
          Dim line As Integer = CInt(dr.Cells("Line").Value)
          tempfile = CStr(dr.Tag)
          For Each nodeContainer In GlobalVars._MainApp.BarMainApp.Items
            If nodeContainer.Control.Controls.Count > 0 AndAlso TypeOf nodeContainer.Control.Controls(0) Is UserControlEditorBase Then
              _editor = CType(nodeContainer.Control.Controls(0), UserControlEditorBase)
              If _editor._mytempname = tempfile Then
                Dim n As Integer = 0
                For Each bm As LineIndicator In _editor.SyntaxEditorMain.Document.LineIndicators
                  If bm.DocumentLineIndex = line - 1 And bm.Name = "Bookmark" Then
                    CType(_editor.SyntaxEditorMain.Document.LineIndicators(n), BookmarkLineIndicator).CanNavigateTo = Not CType(_editor.SyntaxEditorMain.Document.LineIndicators(n), BookmarkLineIndicator).CanNavigateTo
                    _editor.SyntaxEditorMain.Invalidate()
                    ' Leaves only the indicator loop, so the remaining tabs are still checked.
                    Exit For
                  End If
                  n += 1
                Next
              End If
            End If
          Next
        End If
      Next

      GlobalVars._MainApp.UserControlBookmark1.RefreshBookmarkInfo()

      .ResumeLayout()

    End With

    RefreshBookmarkInfo()
    Me.Cursor = Cursors.Default
  End Sub

  Private Sub PositionFindInDocument()

    Dim nodeContainer As DevComponents.DotNetBar.DockContainerItem
    Dim found As Boolean = False
    Dim _editor As UserControlEditorBase = Nothing

    Try

      ' Only the first selected row is used. With no selection, SelectedRows(0) throws and the
      ' Catch logs it.
      Dim tempfile As String = CStr(Me.DataGridViewXBookmark.SelectedRows(0).Tag)
      Dim line As Integer = CInt(Me.DataGridViewXBookmark.SelectedRows(0).Cells("Line").Value)
      If tempfile IsNot Nothing Then
        For Each nodeContainer In GlobalVars._MainApp.BarMainApp.Items
          If nodeContainer.Control.Controls.Count > 0 AndAlso TypeOf nodeContainer.Control.Controls(0) Is UserControlEditorBase Then
            _editor = CType(nodeContainer.Control.Controls(0), UserControlEditorBase)
            If _editor._mytempname = tempfile Then
              ' Selecting the dock item is expected to make that editor active. The lines below
              ' navigate in _ActiveEditor, not in the matched _editor.
              nodeContainer.Selected = True
              found = True
            End If
          End If
        Next

        If found Then
          ' GoToLine takes a zero-based line, so a row showing "10" goes to index 9. ScrollToCaret
          ' brings the line into view, and Select gives the editor focus.
          GlobalVars._MainApp._ActiveEditor.SyntaxEditorMain.SelectedView.GoToLine(line - 1)
          GlobalVars._MainApp._ActiveEditor.SyntaxEditorMain.SelectedView.ScrollToCaret()
          GlobalVars._MainApp._ActiveEditor.SyntaxEditorMain.Select()
        End If

      End If

    Catch ex As Exception
      CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
    End Try


  End Sub


  Private Sub CheckBoxItemCurrentEditor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxItemCurrentEditor.Click
    updateActiveDocumentBookmark()
  End Sub

  ''' <summary>
  ''' Re-applies the current-editor filter to the existing rows, then the refresh rebuilds them and
  ''' applies the same filter again.
  ''' </summary>
  Public Sub updateActiveDocumentBookmark()
    Me.Cursor = Cursors.WaitCursor
    With Me.DataGridViewXBookmark
      .SuspendLayout()

      For Each dr As DataGridViewRow In .Rows
        If Me.CheckBoxItemCurrentEditor.Checked Then
          If GlobalVars._MainApp._ActiveEditor IsNot Nothing Then

            If dr.Tag = GlobalVars._MainApp._ActiveEditor._mytempname Or dr.Tag = "" Then
              dr.Visible = True
            Else
              dr.Visible = False
            End If
          Else
            dr.Visible = True
          End If
        Else
          dr.Visible = True
        End If
      Next

      .ResumeLayout()
    End With

    RefreshBookmarkInfo()
    Me.Cursor = Cursors.Default
  End Sub

  Private Sub DataGridViewXBookmark_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewXBookmark.SelectionChanged
    With Me.DataGridViewXBookmark
      ' Delete and enable, both the toolbar buttons and the context-menu items, follow whether any
      ' row is selected.
      If .SelectedRows.Count > 0 Then
        ButtonItemEnable.Enabled = True
        ButtonItemDelete.Enabled = True
        DeleteSelectedBookmarksToolStripMenuItem.Enabled = True
        EnableToolStripMenuItem.Enabled = True
      Else
        ButtonItemEnable.Enabled = False
        ButtonItemDelete.Enabled = False
        DeleteSelectedBookmarksToolStripMenuItem.Enabled = False
        EnableToolStripMenuItem.Enabled = False
      End If
    End With
  End Sub


  Private Sub RemoveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteSelectedBookmarksToolStripMenuItem.Click
    RemoveSelected()
  End Sub

  Private Sub EnableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableToolStripMenuItem.Click
    EnableDisableSelected()
  End Sub

  Private Sub ButtonItemToogle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemToogle.Click

    ' The toggle works on the active editor's caret line and does nothing when no editor is
    ' active.
    If GlobalVars._MainApp._ActiveEditor Is Nothing Then Exit Sub
    ' If the caret line already has indicators named BookmarkLineIndicator.DefaultName, they are
    ' cleared; otherwise a new bookmark is added at the caret's line. The grid is refreshed either
    ' way.
    If GlobalVars._MainApp._ActiveEditor.SyntaxEditorMain.SelectedView.CurrentDocumentLine.LineIndicators.Contains(BookmarkLineIndicator.DefaultName) Then
      GlobalVars._MainApp._ActiveEditor.SyntaxEditorMain.SelectedView.CurrentDocumentLine.LineIndicators.Clear(BookmarkLineIndicator.DefaultName)
    Else
      GlobalVars._MainApp._ActiveEditor.SyntaxEditorMain.Document.LineIndicators.Add(New BookmarkLineIndicator(), GlobalVars._MainApp._ActiveEditor.SyntaxEditorMain.Caret.DocumentPosition.Line)
    End If

    RefreshBookmarkInfo()

  End Sub

  Private Sub ButtonItemEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemEnable.Click
    EnableDisableSelected()
  End Sub

  Private Sub ButtonItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemDelete.Click
    RemoveSelected()
  End Sub

  Private Sub DataGridViewXBookmark_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewXBookmark.DoubleClick
    PositionFindInDocument()
  End Sub

End Class
