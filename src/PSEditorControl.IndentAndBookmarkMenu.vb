' Handles the editor control's toolbar and context-menu commands: Authenticode signature checking,
' block and line commenting, indenting, bookmarks, outline and region folding, the syntax-check
' switch and jumping from the error list to a line. Most click handlers only forward to a shared
' helper, so a menu item and a toolbar button reach the same routine. The folding helpers act on
' the document's outlining tree and then set the Enabled state of paired expand and collapse menu
' items, which the node-changed event later loosens again. Switches are written to
' UserSettingValues as they change. Failures in the editing helpers are caught and written to CLog
' instead of being shown.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.IO
Imports PSP.GlobalVars
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D
Imports ICSharpCode
Imports System.Security.Cryptography.X509Certificates
Imports System.ComponentModel.Design
Imports ActiproSoftware.SyntaxEditor
Imports System.ComponentModel

Partial Class PSEditorControl

    Inherits PSP.UserControlEditorBase

    ''' <summary>
    ''' Delegate signatures declared on the class; none of them is invoked by the handlers in this
    ''' part of it.
    ''' </summary>
    Delegate Sub _WriteStatus(ByVal text As String, ByVal color As Integer, ByVal toolTip As String)
    Delegate Sub _ShowBusy()
    Delegate Sub _ShowErrTooltip(ByVal message As String, ByVal line As Integer, ByVal offset As Integer, ByVal positionalmessage As String, ByVal errlength As Integer)
    Delegate Sub _ButtonState_Step()
    Delegate Sub _ButtonState_StepNoDebug()
    Delegate Sub _ButtonState_Suspend()
    Delegate Sub _EnsureVisible(ByVal path As String, ByVal line As Integer, ByVal code As String)
    Delegate Sub ClearCallStack()
    Delegate Sub __ResetRunButtons()

    ''' <summary>
    ''' Checks the script's Authenticode signature by running get-authenticodesignature through the
    ''' parent's silent runner. The file on disk is checked only when the document is unmodified and
    ''' the file exists; otherwise the current text is saved to a temporary script so the check
    ''' covers what is in the editor.
    ''' </summary>
    Private Sub ButtonItem27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem27.Click
        'verify digital sign
        Dim scriptName As String = ""
        Dim Command As String
        ' Captured before any temporary save so the flag can be put back afterwards.
        Dim ismodified As Boolean = SyntaxEditorMain.Document.Modified
        Dim output As Collection(Of PSObject)
        Dim tempScriptName As String = ""
        If Not SyntaxEditorMain.Document.Modified AndAlso IO.File.Exists(SyntaxEditorMain.Document.Filename) Then
            scriptName = SyntaxEditorMain.Document.Filename
        Else
            tempScriptName = GlobalData.GetTempScriptName(".VerifyScript", ".ps1")
            SyntaxEditorMain.Document.SaveFile(tempScriptName, Encoding, LineTerminator.CarriageReturnNewline) ' save raw FF FE
            scriptName = tempScriptName
        End If
        ' The path is passed as a single-quoted literal, so spaces and apostrophes in it survive.
        Command = "get-authenticodesignature " & QuotePSLiteral(scriptName)
        output = _parent.ExecuteSilent(Command)
        ' Saving to the temporary path goes through the document's save method, so the earlier
        ' Modified value is written back. This keeps unsaved edits still marked as unsaved.
        SyntaxEditorMain.Document.Modified = ismodified 'restore modified value
        ' Only a single result is handled. With zero or several results, no message is shown.
        If output.Count = 1 Then
            Dim psobj As PSObject = output.Item(0)

            Dim sig As System.Management.Automation.Signature = DirectCast(psobj.BaseObject, System.Management.Automation.Signature)
            Dim result As String
            Dim ret As DialogResult
            result = ""
            ' A status not listed here leaves result empty, so the message reads just "Status: ".
            Select Case sig.Status
                Case SignatureStatus.HashMismatch
                    result = "Modified"
                Case SignatureStatus.NotSigned
                    result = "Not signed"
                Case SignatureStatus.NotSupportedFileFormat
                    result = "Unsupported"
                Case SignatureStatus.NotTrusted
                    result = "Untrusted"
                Case SignatureStatus.UnknownError
                    result = "Unknown Signer"
                Case SignatureStatus.Valid
                    result = "Verified"
            End Select
            ' The certificate is offered only when one is attached. For example, a HashMismatch
            ' file that still carries its signer certificate shows "Modified" and asks whether to
            ' view it.
            If sig.Status = SignatureStatus.NotSigned OrElse sig.SignerCertificate Is Nothing Then
                DevComponents.DotNetBar.MessageBoxEx.Show("Status: " & result, "Codesign Verification", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ret = DevComponents.DotNetBar.MessageBoxEx.Show("Status: " & result & vbCrLf & vbCrLf & "Do you want to view the signer certificate?", "Codesign Verification", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If ret = Windows.Forms.DialogResult.Yes Then
                    Try
                        ' A failure while showing the certificate dialog is logged, and the
                        ' verification message has already been shown.
                        X509Certificate2UI.DisplayCertificate(sig.SignerCertificate)
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                End If
            End If
        End If
    End Sub

    Private Sub ButtonItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem29.Click
        ' Stores the check state of this button as the CertOnSave setting each time it is clicked.
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.CertOnSave, ButtonItem29.Checked)
    End Sub

    Private Sub SyntaxEditorMain_IntelliPromptTipImageRequested(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.IntelliPromptTipImageRequestedEventArgs) Handles SyntaxEditorMain.IntelliPromptTipImageRequested
        ' The source is lowercased first, so "F1" and "f1" both get the help image. Tips from any
        ' other source get no image.
        Select Case e.Source.ToLower
            Case "f1"
                e.Image = My.Resources.help2
        End Select
    End Sub

    Private Sub SyntaxEditorMain_IntelliPromptMemberListClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SyntaxEditorMain.IntelliPromptMemberListClosing

    End Sub

    Private Sub SyntaxEditorMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SyntaxEditorMain.MouseDown
        ' Any mouse press in the editor hides an open tooltip, so an error tip does not stay over
        ' the text being clicked.
        If ToolTip1.Active Then
            ToolTip1.Hide(SyntaxEditorMain)
        End If
    End Sub

    Private Sub PSEditorControl_OnClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyntaxEditorMain.Click
        consoleInput = False
    End Sub

    Private Sub PSEditorControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus

    End Sub

    Private Sub ButtonItem14_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem14.Click
        Try
            'comment selected lines
            CommentLine()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItem20_Click_4(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem20.Click
        Try
            'uncomment selected lines
            UncommentLine()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the comment style by selection span. A selection whose start and end fall on
    ''' different lines is wrapped in a block comment, with each marker on its own line. For
    ''' example, selecting "a" and "b" produces "&lt;#\r\na\r\nb\r\n#&gt;\r\n". A selection on one
    ''' line, or no selection, gets the editor's line comment with the "# " prefix.
    ''' </summary>
    Public Overrides Sub CommentLine()
        Dim text As String

        Try
            If SyntaxEditorMain.SelectedView.Selection.EndEditPosition.Line <> SyntaxEditorMain.SelectedView.Selection.StartEditPosition.Line Then
                text = SyntaxEditorMain.SelectedView.SelectedText
                text = "<#" & vbCrLf & text & vbCrLf & "#>" & vbCrLf
                ' The trailing line break after "#>" is part of the replacement, so text that
                ' followed the selection starts on a fresh line.
                SyntaxEditorMain.SelectedView.ReplaceSelectedText(CType(21, DocumentModificationType), text)
            Else
                SyntaxEditorMain.SelectedView.CommentLines("# ")
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Works out what to undo from the selection's first two characters. This only matches when the
    ''' selection starts exactly at the "# " or "&lt;#".
    ''' </summary>
    Public Overrides Sub UncommentLine()
        Dim text As String
        Dim stx As String

        Try
            text = SyntaxEditorMain.SelectedView.SelectedText
            If SyntaxEditorMain.SelectedView.Selection.EndEditPosition.Line <> SyntaxEditorMain.SelectedView.Selection.StartEditPosition.Line Then
                ' A multi-line selection shorter than two characters makes Substring throw; the
                ' Catch below logs it and nothing changes.
                stx = text.Substring(0, 2)
                ' A multi-line selection starting with anything else falls through and the text is
                ' left as is.
                Select Case stx
                    Case "# "
                        SyntaxEditorMain.SelectedView.UncommentLines("# ")
                    Case "<#"
                        ' Strips the first four characters, the "<#" and line break that
                        ' CommentLine writes. With "<#\r\nx\r\n#>\r\n" selected, this leaves
                        ' "x\r\n#>\r\n". The editor hands back bare line feeds, so they are
                        ' turned into CRLF first for these counts to hold.
                        text = text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
                        text = text.Substring(4)
                        ' Drops the last four characters, expected to be "#>" and its line break.
                        ' Continuing the example, "x\r\n#>\r\n" becomes "x\r\n". This only removes
                        ' the marker when the selection ends just after the line break that
                        ' follows "#>".
                        text = text.Substring(0, text.Length - 4)
                        SyntaxEditorMain.SelectedView.ReplaceSelectedText(CType(21, DocumentModificationType), text)
                End Select

            Else
                ' On a single line, the "# " prefix is removed by the editor whatever the
                ' selection starts with.
                SyntaxEditorMain.SelectedView.UncommentLines("# ")
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub IncreaseLineIndentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncreaseLineIndentToolStripMenuItem.Click
        IndentLines()
    End Sub

    Private Sub DecreaseLineIndentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DecreaseLineIndentToolStripMenuItem.Click
        OutdentLines()
    End Sub

    ''' <summary>
    ''' Shared by the context menu and the toolbar button. It indents the selected lines through the
    ''' view, and any failure is logged.
    ''' </summary>
    Private Sub IndentLines()
        Try
            SyntaxEditorMain.SelectedView.Indent()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of IndentLines for outdenting, with the same logging.
    ''' </summary>
    Private Sub OutdentLines()
        Try
            SyntaxEditorMain.SelectedView.Outdent()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItem22_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem22.Click
        IndentLines()
    End Sub

    Private Sub ButtonItem23_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem23.Click
        OutdentLines()
    End Sub


    Private Sub ToolStripMenuItemToggleBookmark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemToggleBookmark.Click
        ToggleBookmark()
    End Sub

    Private Sub ToolStripMenuItemEnableAllBookmarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemEnableAllBookmarks.Click
        ToggleBookmarkEnableAll()
    End Sub


    Private Sub ToolStripEnableBookmark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemEnableBookmark.Click
        ToggleBookmarkEnable()
    End Sub


    Private Sub ToolStripMenuItemMoveNextBookmark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemMoveNextBookmark.Click
        MoveNextBookmark()
    End Sub


    Private Sub ToolStripMenuItemMovePrevBookmark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemMovePrevBookmark.Click
        MovePrevBookmark()
    End Sub

    Private Sub ToolStripMenuItemClearAllBookmarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemClearAllBookmarks.Click
        ClearAllBookmarks()
    End Sub

    Private Sub SyntaxCheckToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyntaxCheckToolStripMenuItem.CheckedChanged
        ' The setting is saved first, then the error list is switched to match the check state.
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.SyntaxCheckOnOff, SyntaxCheckToolStripMenuItem.Checked)
        If SyntaxCheckToolStripMenuItem.Checked Then
            UserControlErrorList1.ErrorOn = True
        Else
            UserControlErrorList1.ErrorOn = False
        End If
    End Sub


    Private Sub ButtonItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem30.Click
        My.Forms.dlgDebugOptions.ShowDialog()
    End Sub

    Private Sub SyntaxEditorMain_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyntaxEditorMain.TextChanged

    End Sub

    Private Sub UserControlErrorList1_ErrorDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles UserControlErrorList1.ErrorDoubleClick
        ' Finds the row under the double-click point in the error list. A click on empty space
        ' gives no item and does nothing.
        Dim item As ListViewItem = DirectCast(UserControlErrorList1.errorsListViewEX, ListView).HitTest(e.Location).Item
        If Not item Is Nothing Then
            ' The first column must hold an integer; other text makes Integer.Parse throw here,
            ' and this handler has no Catch.
            Dim line As Integer = Integer.Parse(item.Text)
            ' The one-based number is shifted down by one before indexing the document: 5 becomes 4.
            If line > 0 Then
                line -= 1
            End If
            ' The line index must be inside the document. The span runs from the line's start
            ' offset to its end offset and is passed to AddIndicator to mark that line.
            Dim startoffset As Integer = SyntaxEditorMain.Document.Lines(line).StartOffset
            Dim length As Integer = SyntaxEditorMain.Document.Lines(line).EndOffset - startoffset
            AddIndicator(startoffset, length)
        End If
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        SyntaxEditorMain.SelectedView.PasteFromClipboard()
    End Sub

    ''' <summary>
    ''' Expands or collapses every outlining node under the root. Region nodes are part of that
    ''' tree, so the region menu items are set the same way as the outlining ones. After the change,
    ''' only the opposite action stays enabled: after expanding, only Collapse items are enabled.
    ''' </summary>
    Private Sub ToggleOutlining(ByVal _isOutliningExpanded As Boolean)
        If _isOutliningExpanded Then
            SyntaxEditorMain.Document.Outlining.RootNode.ExpandDescendants()

            'Set up IU of Outlining popup
            CollapseAllOutliningToolStripMenuItem.Enabled = True
            ExpandAllOutliningToolStripMenuItem.Enabled = False

            CollapseAllRegionToolStripMenuItem.Enabled = True
            ExpandAllRegionToolStripMenuItem.Enabled = False
        Else
            SyntaxEditorMain.Document.Outlining.RootNode.CollapseDescendants()

            'Set up IU of Outlining popup
            CollapseAllOutliningToolStripMenuItem.Enabled = False
            ExpandAllOutliningToolStripMenuItem.Enabled = True

            CollapseAllRegionToolStripMenuItem.Enabled = False
            ExpandAllRegionToolStripMenuItem.Enabled = True
        End If
    End Sub


    Private Sub CollapseAllOutliningToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CollapseAllOutliningToolStripMenuItem.Click
        ToggleOutlining(False)
    End Sub
    Private Sub ExpandAllOutliningToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpandAllOutliningToolStripMenuItem.Click
        ToggleOutlining(True)
    End Sub


    ''' <summary>
    ''' Walks the outline tree depth first, handling a node's children before the node itself. It
    ''' toggles only nodes whose trimmed, lowercased text starts with "#region" and whose expanded
    ''' state differs from the target. Other nodes are walked into but never changed. So a region
    ''' inside a function is collapsed while the function stays open.
    ''' </summary>
    Private Sub ToggleRegion(ByVal rootNode As OutliningNode, ByVal _isRegionExpanded As Boolean)
        For Each tOutline As OutliningNode In rootNode
            If tOutline.Count > 0 Then
                ToggleRegion(tOutline, _isRegionExpanded)
            End If

            If tOutline.Expanded <> _isRegionExpanded Then
                If tOutline.Text.Trim.ToLower.StartsWith("#region") Then
                    tOutline.ToggleExpansion()
                End If
            End If
        Next tOutline
    End Sub
    ''' <summary>
    ''' Both branches run the same tree walk and differ only in which region menu item is left
    ''' enabled.
    ''' </summary>
    Private Sub ToggleRegion(ByVal _isRegionExpanded As Boolean)
        If _isRegionExpanded Then
            ToggleRegion(SyntaxEditorMain.Document.Outlining.RootNode, _isRegionExpanded)

            'Set up IU of Outlining popup
            CollapseAllRegionToolStripMenuItem.Enabled = True
            ExpandAllRegionToolStripMenuItem.Enabled = False
        Else
            ToggleRegion(SyntaxEditorMain.Document.Outlining.RootNode, _isRegionExpanded)

            'Set up IU of Outlining popup
            CollapseAllRegionToolStripMenuItem.Enabled = False
            ExpandAllRegionToolStripMenuItem.Enabled = True
        End If
    End Sub
    Private Sub CollapseAllRegionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CollapseAllRegionToolStripMenuItem.Click
        ToggleRegion(False)
    End Sub

    Private Sub ExpandAllRegionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpandAllRegionToolStripMenuItem.Click
        ToggleRegion(True)
    End Sub

    ''' <summary>
    ''' After a single node changes by hand, the tree may hold both open and closed nodes, so both
    ''' outlining actions are re-enabled. The region pair is re-enabled only when the changed node
    ''' is a region. This handler never disables any item.
    ''' </summary>
    Private Sub SyntaxEditorMain_DocumentOutliningNodeExpandedChanged(ByVal sender As System.Object, ByVal e As ActiproSoftware.SyntaxEditor.OutliningNodeEventArgs) Handles SyntaxEditorMain.DocumentOutliningNodeExpandedChanged
        'Set up IU of Outlining popup
        CollapseAllOutliningToolStripMenuItem.Enabled = True
        ExpandAllOutliningToolStripMenuItem.Enabled = True

        If e.OutliningNode.Text.Trim.ToLower.StartsWith("#region") Then
            CollapseAllRegionToolStripMenuItem.Enabled = True
            ExpandAllRegionToolStripMenuItem.Enabled = True
        End If
    End Sub

    Private Sub BarStatus_AutoHideChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarStatus.AutoHideChanged
        ' Until _isLoaded is True, auto-hide changes are neither saved to user settings nor copied
        ' to the host's ErrorListAutohide.
        If _isLoaded = True Then
            UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ErrorListAutoHide, BarStatus.AutoHide)
            PSP.Components.PlusHost.main.ErrorListAutohide = BarStatus.AutoHide
        End If
    End Sub

End Class
