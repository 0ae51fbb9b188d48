' Shows search hits in a list view whose first and last rows are never treated as results, and
' lets the user step through them or jump to one in the editor. Selecting a row turns on the
' navigation buttons only for inner rows. The Up button, a double-click and Enter all share that
' enabled state as their gate. Jumping opens the file that holds the hit, places the caret and
' reruns the shared find options. Stop only raises the Cancelled flag for other code to read.
Option Explicit On
Imports DevComponents.DotNetBar

Public Class UserControlFindResults
    Private _cancelled As Boolean = False


    ''' <summary>
    ''' Set to True by the Stop button; nothing in this control resets it to False.
    ''' </summary>
    Public Property Cancelled As Boolean
        Get
            Return _cancelled
        End Get
        Set(value As Boolean)
            _cancelled = value
        End Set
    End Property

    Private Sub ButtonItemClearAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemClearAll.Click
        ' Clearing the rows also disables all four buttons, including this one, so no navigation
        ' can act on an empty list.
        lstFindResults.Items.Clear()
        Me.ButtonItemUp.Enabled = False
        Me.ButtonItemLeft.Enabled = False
        Me.ButtonItemRight.Enabled = False
        Me.ButtonItemClearAll.Enabled = False
    End Sub

    Private Sub lstFindResults_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstFindResults.DoubleClick
        If Me.ButtonItemUp.Enabled Then
            Call PositionFindInDocument()
        End If

    End Sub

    Private Sub lstFindResults_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstFindResults.SelectedIndexChanged
        Try
            Dim currentlistitemsindex As Integer, it As ListViewItem
            With lstFindResults

                ' Takes the index of the last selected row; with nothing selected it stays 0,
                ' which falls into the disabled branch.
                For Each it In .SelectedItems
                    currentlistitemsindex = it.Index

                Next
                ' Buttons are enabled only for an inner row. For example, with 5 rows only indices
                ' 1 to 3 qualify, and a list of 2 or fewer rows never enables them.
                If .Items.Count > 2 And (currentlistitemsindex > 0 And currentlistitemsindex < .Items.Count - 1) Then
                    Me.ButtonItemUp.Enabled = True
                    Me.ButtonItemLeft.Enabled = True
                    Me.ButtonItemRight.Enabled = True
                Else
                    Me.ButtonItemUp.Enabled = False
                    Me.ButtonItemLeft.Enabled = False
                    Me.ButtonItemRight.Enabled = False
                End If
            End With
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try

    End Sub

    Private Sub ButtonItemLeft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemLeft.Click
        Try
            Dim currentlistitemsindex As Integer, it As ListViewItem
            With lstFindResults
                For Each it In .SelectedItems
                    currentlistitemsindex = it.Index
                Next
                ' Setting the new row's Selected raises SelectedIndexChanged, which recomputes the
                ' button states for that row.
                .Items.Item(currentlistitemsindex).Focused = False
                ' Wraps from the first result to the last one, skipping row 0. With 5 rows,
                ' stepping left from index 1 goes to 3.
                If (currentlistitemsindex - 1) = 0 Then
                    currentlistitemsindex = .Items.Count - 2
                Else
                    currentlistitemsindex -= 1
                End If
                .Items.Item(currentlistitemsindex).Selected = True
                .EnsureVisible(currentlistitemsindex)
            End With
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try

    End Sub

    Private Sub ButtonItemRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemRight.Click
        Try
            Dim currentlistitemsindex As Integer, it As ListViewItem
            With lstFindResults
                For Each it In .SelectedItems
                    currentlistitemsindex = it.Index
                Next
                .Items.Item(currentlistitemsindex).Focused = False
                ' Wraps from the last result back to index 1, skipping the final row. With 5 rows,
                ' stepping right from 3 tests 4 > 3 and lands on 1.
                If (currentlistitemsindex + 1) > (.Items.Count - 2) Then
                    currentlistitemsindex = 1
                Else
                    currentlistitemsindex += 1
                End If
                .Items.Item(currentlistitemsindex).Selected = True
                .EnsureVisible(currentlistitemsindex)
            End With
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try

    End Sub

    Private Sub ButtonItemUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemUp.Click
        Call PositionFindInDocument()

    End Sub

    ''' <summary>
    ''' With no selected row, SelectedItems(0) throws, and the Catch only logs the error.
    ''' </summary>
    Private Sub PositionFindInDocument()
        Dim thisResultItem As New PSP.Components.Editor.EditorBaseControl.FindResultItem
        Try
            thisResultItem = DirectCast(lstFindResults.SelectedItems(0).Tag, PSP.Components.Editor.EditorBaseControl.FindResultItem)
            If thisResultItem Is Nothing = False Then

                With thisResultItem
                    Dim filename As String = .FileName
                    '****** NB open the file which contains the item, NOT the active file!!!!!!!********
                    GlobalVars._mainapp.OpenFile(filename)
                    Dim findreplaceoptions As ActiproSoftware.SyntaxEditor.FindReplaceOptions
                    findreplaceoptions = UserControlEditorBase.findReplaceForm.Options
                    ' Goes to the line first and then sets the exact caret offset, so the view has
                    ' moved before it scrolls to the caret.
                    GlobalVars._mainapp._ActiveEditor.SyntaxEditorMain.SelectedView.GoToLine(.Line)

                    GlobalVars._mainapp._ActiveEditor.SyntaxEditorMain.Caret.Offset = .StartOffset
                    GlobalVars._mainapp._ActiveEditor.SyntaxEditorMain.SelectedView.ScrollToCaret()
                    ' Gives the editor focus before the find runs in the now-active view.
                    GlobalVars._mainapp._ActiveEditor.SyntaxEditorMain.Select()
                    ' Reuses the options held by the shared find/replace form, so the search
                    ' repeats with the user's last settings from the caret's position.
                    Dim findresultset As ActiproSoftware.SyntaxEditor.FindReplaceResultSet = GlobalVars._mainapp._ActiveEditor.SyntaxEditorMain.SelectedView.FindReplace.Find(findreplaceoptions)

                End With
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItemStop.Click
        Me.Cancelled = True

    End Sub

    Private Sub lstFindResults_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lstFindResults.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Checking the Up button's enabled state keeps Enter, like double-click, from acting
            ' on the first or last row.
            If Me.ButtonItemUp.Enabled Then
                Call PositionFindInDocument()
            End If
        End If
    End Sub

    Private Sub lstFindResults_Resize(sender As Object, e As EventArgs) Handles lstFindResults.Resize
        ' Fits the first column to the list width less a 4-pixel margin each time the list is
        ' resized.
        lstFindResults.Columns(0).Width = lstFindResults.Width - 4
    End Sub
End Class
