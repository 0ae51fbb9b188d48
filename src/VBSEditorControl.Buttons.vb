' Handles the editor control's toolbar and menu clicks, and moves the run buttons between idle,
' running, stepping and suspended states. The argument buttons keep one argument string in
' _txtArgument. New and Edit enable Delete and Edit only while that string is non-blank. The
' Friend ButtonState_* and ShowBusy methods can be called from any thread and queue their PRV_
' counterparts on the UI thread with BeginInvoke. The _parent execution start and end events drive
' the return to idle through _ResetRunButtons and PRV_ResetAutoStep. In the running states
' ButtonItem3 is disabled and ButtonItem6 enabled, and the reset reverses this.
Option Strict Off
Option Explicit On

Imports System
Imports System.Linq
Imports System.Security
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Text
Imports System.Reflection.Emit
Imports System.IO


Imports System.EventArgs
Imports System.Management
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces

Imports TracerX

Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet
Imports ActiproSoftware.Products.SyntaxEditor
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.Editors
Imports DevComponents.AdvTree

Imports Datagram1

Partial Friend Class VBSEditorControl : Inherits UserControlEditorBase

    ''' <summary>
    ''' Delegate types matching the parameterless PRV_ handlers, so callers on other threads can
    ''' marshal them onto the UI thread through BeginInvoke or Invoke.
    ''' </summary>
    Delegate Sub _ButtonState_Step()
    Delegate Sub _ButtonState_StepNoDebug()
    Delegate Sub _ButtonState_Suspend()
    Delegate Sub _EnsureVisible(ByVal path As String, ByVal line As Integer, ByVal code As String)
    Delegate Sub _ResetAutoStep()

    Delegate Sub _ShowBusy()
    ''' <summary>
    ''' Used by _ResetRunButtons to call itself again on the UI thread.
    ''' </summary>
    Public Shadows Delegate Sub __ResetRunButtons()

    Private Sub ButtonArgumentsNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonArgumentsNew.Click
        Using frm As New FormInputBox("Enter arguments you want to submit", "Arguments", "")
        frm.ShowDialog()
        If frm.DialogResult = Windows.Forms.DialogResult.OK Then
            ' Cleared before reading the dialog text, so if that read throws, the argument is
            ' empty and matches the no-argument button state set in the Catch.
            _txtArgument = ""

            Try
                _txtArgument = frm.TextBoxInput.Text
            Catch excep As Exception
                ButtonArgumentsDelete.Enabled = False
                ButtonArgumentsEdit.Enabled = False
                ButtonArgumentsNew.Enabled = True

                Return
            End Try

            ' Whitespace-only input counts as no argument: "   " leaves New enabled and Edit and
            ' Delete disabled, though _txtArgument keeps the spaces.
            If _txtArgument.Trim <> "" Then
                ButtonArgumentsDelete.Enabled = True
                ButtonArgumentsEdit.Enabled = True
                ButtonArgumentsNew.Enabled = False
            Else
                ButtonArgumentsDelete.Enabled = False
                ButtonArgumentsEdit.Enabled = False
                ButtonArgumentsNew.Enabled = True
            End If
        Else
            ButtonArgumentsDelete.Enabled = False
            ButtonArgumentsEdit.Enabled = False
            ButtonArgumentsNew.Enabled = True
        End If
        End Using
    End Sub

    ''' <summary>
    ''' The dialog is pre-filled with the current argument; cancelling keeps it and leaves Edit and
    ''' Delete enabled, unlike a cancelled New.
    ''' </summary>
    Private Sub ButtonArgumentsEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonArgumentsEdit.Click
        Using frm As New FormInputBox("Enter arguments you want to submit", "Arguments", _txtArgument)

        frm.ShowDialog()
        If frm.DialogResult = Windows.Forms.DialogResult.OK Then
            Try
                _txtArgument = frm.TextBoxInput.Text
            Catch excep As Exception
                ButtonArgumentsDelete.Enabled = False
                ButtonArgumentsEdit.Enabled = False
                ButtonArgumentsNew.Enabled = True

                Return
            End Try

            ' Editing the text down to blank returns the buttons to the no-argument state.
            If _txtArgument.Trim <> "" Then
                ButtonArgumentsDelete.Enabled = True
                ButtonArgumentsEdit.Enabled = True
                ButtonArgumentsNew.Enabled = False
            Else
                ButtonArgumentsDelete.Enabled = False
                ButtonArgumentsEdit.Enabled = False
                ButtonArgumentsNew.Enabled = True
            End If
        Else
            ButtonArgumentsDelete.Enabled = True
            ButtonArgumentsEdit.Enabled = True
            ButtonArgumentsNew.Enabled = False

        End If
        End Using
    End Sub

    Private Sub ButtonArgumentsDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonArgumentsDelete.Click
        _txtArgument = ""
        ButtonArgumentsDelete.Enabled = False
        ButtonArgumentsEdit.Enabled = False
        ButtonArgumentsNew.Enabled = True
    End Sub


    ''' <summary>
    ''' Opening the drop-down on any click lets one click show the function list.
    ''' </summary>
    Private Sub ComboBoxEx1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEx1.Click
        ComboBoxEx1.DroppedDown = True
    End Sub

    Private Sub ComboBoxEx1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEx1.SelectedIndexChanged
        ' Reacts only while the combo box has focus, so index changes made while focus is
        ' elsewhere do not move the caret.
        If Not ComboBoxEx1.Focused Then
            Return
        End If
        If Me._funclist.ContainsKey(Me.ComboBoxEx1.Text) Then

            Me.SyntaxEditorMain.Caret.Offset = _
                        Me.SyntaxEditorMain.Document.Lines(CInt(Me._funclist(Me.ComboBoxEx1.Text).StartOffset)).StartOffset
            Me.SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex = CInt(Me._funclist(Me.ComboBoxEx1.Text).StartOffset)
            SyntaxEditorMain.Focus()
        End If

    End Sub

    Private Sub BlockCommentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AddComments()
    End Sub

    Private Sub AutoformatToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FormatDocument()
    End Sub


    Private Sub ButtonRemoveComments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RemoveComments()
    End Sub

    ''' <summary>
    ''' Appends the selection to the clipboard's existing text instead of replacing it.
    ''' </summary>
    Private Sub DdToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SyntaxEditorMain.SelectedView.CopyAndAppendToClipboard()
    End Sub

    Private Sub RunToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim settings As PrintSettings = SyntaxEditorMain.PrintSettings

        ' The text to print (for example text of active document)
        If SyntaxEditorMain.Document.Filename Is Nothing Then
            ' An unsaved document is titled with the localized Untitled text plus the current date
            ' and time; a saved one uses its lower-cased file name.
            settings.DocumentTitle = My.Resources.Messages.Untitled & " - " & DateTime.Now.ToLongDateString() + " " + My.Resources.Messages.txtPrint1 + " " & DateTime.Now.ToLongTimeString() & vbCrLf + "visit http://www.scripting-portal.example"
        Else

            settings.DocumentTitle = System.IO.Path.GetFileName(SyntaxEditorMain.Document.Filename).ToLower() & " " & My.Resources.Messages.txtPrint1 + " " & DateTime.Now.ToLongDateString() + " " & DateTime.Now.ToLongTimeString() & vbCrLf & "visit http://www.scripting-portal.example"
        End If

        ' The printout copies the editor's current margin, whitespace and word-wrap display
        ' options; outlining indicators print, but collapsed nodes stay collapsed.
        settings.LineNumberMarginVisible = SyntaxEditorMain.LineNumberMarginVisible
        settings.WhitespaceLineEndsVisible = SyntaxEditorMain.WhitespaceLineEndsVisible
        settings.WhitespaceTabsVisible = SyntaxEditorMain.WhitespaceTabsVisible
        settings.WordWrapGlyphVisible = SyntaxEditorMain.WordWrapGlyphVisible
        settings.WordWrap = SyntaxEditorMain.WordWrap
        settings.OutliningIndicatorsVisible = True
        settings.ExpandOutliningNodes = False
        settings = Nothing
        SyntaxEditorMain.PrintPreview()
    End Sub

    Private Sub AllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The selection is collapsed before running with run_range.all, then TimerFocusEditor is
        ' started.
        SyntaxEditorMain.SelectedView.Selection.Collapse() 'cancel selection
        Me.Cmd_RunScript(run_options.normal, run_range.all)
        Me.TimerFocusEditor.Enabled = True
    End Sub

    Private Sub SelectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' An empty selection only shows a warning and nothing runs.
        If Me.SyntaxEditorMain.SelectedView.SelectedText = "" Then
            MessageBoxEx.Show("You did not select code to execute.", "No Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            Me.Cmd_RunScript(run_options.normal, run_range.all)
        End If
    End Sub

    Private Sub UpToHereToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Cmd_RunScript(run_options.normal, run_range.toPosition)
    End Sub

    Private Sub FromHereToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Cmd_RunScript(run_options.normal, run_range.fromPosition)
    End Sub

    Private Sub ButtonItemRunConsole_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SyntaxEditorMain.IntelliPrompt.CodeSnippets.Cancel()
    End Sub

    Private Sub UncommentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SyntaxEditorMain.SelectedView.UncommentLines("' ")
    End Sub

    Private Sub CopyAsHTMLSourceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Clipboard.Clear()
        ' Clear runs first; the full HTML page of the document, with CRLF line ends, is then put
        ' on the clipboard.
        Clipboard.SetText(SyntaxEditorMain.Document.GetTextAsHtml(HtmlExportType.CompleteHtml, LineTerminator.CrLf))
    End Sub

    Private Sub ButtonItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If GlobalVars.certSignature = "" Then
        End If

        ' Signing needs GlobalVars.certSignature, the name of a certificate under
        ' cert:\currentuser\my; when it is empty, nothing happens.
        If GlobalVars.certSignature = "" Then Return

        Dim tp As String
        Dim SN As String
        ' The text is signed in a temporary .ps1 copy, so the file on disk under the document's
        ' own name is not touched.
        SN = GlobalData.GetTempScriptName(".CertScript", ".ps1")
        ' Remembered because loading the temporary file replaces the document's file name.
        tp = SyntaxEditorMain.Document.Filename
        SyntaxEditorMain.Document.SaveFile(SN, Me.Encoding, LineTerminator.CrLf)

        ' Single quotes are doubled for a PowerShell single-quoted literal: a path C:\a'b.ps1
        ' becomes 'C:\a''b.ps1'.
        Dim ps As String = "set-authenticodesignature -certificate (Get-Childitem cert:\currentuser\my\" + GlobalVars.certSignature + ") -filepath '" + SN.Replace("'", "''") + "'"
        _parent.ExecuteSilent(ps)

        ' Reloading brings the signature block that Set-AuthenticodeSignature appends into the
        ' editor, with the encoding detected from the signed file.
        SyntaxEditorMain.Document.LoadFile(SN, GlobalData.DetectEncoding(SN))
        SyntaxEditorMain.Document.Filename = tp

        ' Marked modified so the signed text is written to the real file on the next save.
        SyntaxEditorMain.Document.Modified = True


    End Sub

    Private Sub ButtonItem14_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem14.Click
        Try
            ' Prefixes each selected line with "' "; any exception is logged and otherwise
            ' ignored.
            Me.SyntaxEditorMain.SelectedView.CommentLines("' ")
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItem20_Click_4(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem20.Click
        Try
            Me.SyntaxEditorMain.SelectedView.UncommentLines("' ")
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try

    End Sub

    <DoNotObfuscate()> Friend Sub ShowBusy()
        ' BeginInvoke queues the work and returns at once, so a caller on another thread is not
        ' blocked.
        Me.BeginInvoke(New _ShowBusy(AddressOf PRV_ShowBusy))

    End Sub

    Private Sub PRV_ShowBusy()
        ' Once _doShowBusy is set, later calls return at once; the flag is set even when the layer
        ' check below returns early.
        If _doShowBusy Then
            Return
        End If
        _doShowBusy = True

        If Me.SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Current statement") Is Nothing Then
            Return
        End If

        Try
            Dim x As ActiproSoftware.SyntaxEditor.SpanIndicator
            ' Swaps the first indicator of the "Current statement" layer for a
            ' CustomSpanIndicatorBusy of priority 300 over the same range, then scrolls to it; any
            ' exception, such as from an empty layer, is swallowed.
            x = Me.SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Current statement").Item(0)
            Dim r As TextRange = x.TextRange
            Me.SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Current statement").Clear()
            Me.AddSpanIndicator("Current statement", 300, New CustomSpanIndicatorBusy, r)
            Me.SyntaxEditorMain.SelectedView.EnsureVisible(r.StartOffset, False)
        Catch
        End Try

    End Sub


    <DoNotObfuscate()> Friend Sub ButtonState_Suspend()
        Me.BeginInvoke(New _ButtonState_Suspend(AddressOf PRV_ButtonState_Suspend))
    End Sub

    ''' <summary>
    ''' Paused state: _toCursor is reset to -1, and the combo box and editor are enabled and focused
    ''' so the user can move around the code while execution waits.
    ''' </summary>
    Public Sub PRV_ButtonState_Suspend()
        _toCursor = -1
        ComboBoxEx1.Enabled = True
        With Me
            .ButtonItem3.Enabled = False
            .ButtonItem6.Enabled = True

            Me.WriteStatus(My.Resources.Messages.debugStatus4, 2, "")
        End With

        Me.SyntaxEditorMain.Enabled = True
        Me.SyntaxEditorMain.Focus()

    End Sub

    <DoNotObfuscate()> Friend Sub ButtonState_Step()

        ' The IsDisposed check keeps BeginInvoke from being called on a disposed control; any
        ' other exception is logged.
        If Not Me Is Nothing AndAlso Not Me.IsDisposed Then
            Try
                Me.BeginInvoke(New _ButtonState_Step(AddressOf PRV_ButtonState_Step))
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Stepping state: function navigation is disabled, status code 3 is written, and the host's
    ''' debugState is set to active.
    ''' </summary>
    Public Sub PRV_ButtonState_Step()
        ComboBoxEx1.Enabled = False

        With Me
            .ButtonItem3.Enabled = False
            .ButtonItem6.Enabled = True
            Dim lin As String = ""
            Me.WriteStatus(My.Resources.Messages.debugStatus2 & lin, 3, "")
        End With
        PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.active

    End Sub


    ''' <summary>
    ''' Same button state as stepping, but without the status text and without changing the host's
    ''' debugState; used when execution starts while _isExecuting is false.
    ''' </summary>
    Public Sub PRV_ButtonState_StepNoDebug()

        ComboBoxEx1.Enabled = False

        With Me
            .ButtonItem3.Enabled = False
            .ButtonItem6.Enabled = True

        End With
    End Sub

    Public Sub _ResetRunButtons()

        ' On another thread, Invoke runs this method synchronously on the UI thread; the Return
        ' stops the original call from touching controls.
        If Me.InvokeRequired Then
            Me.Invoke(New __ResetRunButtons(AddressOf _ResetRunButtons))
            Return

        End If

        ComboBoxEx1.Enabled = True

        _toCursor = -1
        Me.ButtonItem3.Enabled = True
        Me.ButtonItem6.Enabled = False
        ' After a selection run, each line's back colour is cleared and its selection-margin
        ' colour is restored from _linecolors by line index; a line without a stored colour is
        ' logged and skipped.
        If _isSelectionRun Then
            For Each x As DocumentLine In Me.SyntaxEditorMain.Document.Lines
                x.BackColor = Nothing
                Try
                    x.SelectionMarginMarkColor = _linecolors(x.Index)
                Catch ex As Exception
                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)

                End Try
            Next
            _isSelectionRun = False
        End If
        Me.SyntaxEditorMain.Enabled = True
        _skipmodification = False
        PSP.Components.PlusHost.main.activeIDE = Nothing
        ' When the run used a copy of the script, the document's original file name is restored
        ' and the copy bookkeeping is cleared.
        If _iscopyscript Then
            _ismodifiedscript = False

            SyntaxEditorMain.Document.Filename = _isOldFileName
            _isOldFileName = ""
            _iscopyscript = False
        End If

        PSP.Components.PlusHost.main.debugControl = Nothing



    End Sub


    Public Sub PRV_ResetAutoStep()
        ' Called after _ResetRunButtons on execution end, so with autostep on, the combo box it
        ' had just enabled ends up disabled.
        If _autostep Then
            _autostep = False
            ComboBoxEx1.Enabled = False
        End If
    End Sub

    Private Sub _host_onExecutionEnd() Handles _parent.onExecutionEnd

        ' Order matters: indicators are cleared synchronously first, then the buttons return to
        ' idle, then autostep is turned off.
        _isExecuting = False
        If Me._istouched Then
            Me.Invoke(New _ClearIndicatorsInvoke(AddressOf PRV_ClearIndicatorsInvoke))
            Me._istouched = False
        End If

        _ResetRunButtons()


        Me.Invoke(New _ResetAutoStep(AddressOf Me.PRV_ResetAutoStep))
    End Sub

    Private Sub _host_onExecutionStart() Handles _parent.onExecutionStart
        ' When _isExecuting is false, the buttons switch to the running state without debugging;
        ' when it is true, the button state is left as it is.
        If Not _isExecuting Then
            Me.Invoke(New _ButtonState_StepNoDebug(AddressOf Me.PRV_ButtonState_StepNoDebug))
        End If

    End Sub
End Class
