' Hosts the VBScript editor pane: it builds the control, loads the VBScript language definition,
' handles editor keys and IntelliPrompt triggers, and merges or removes the shared Execution
' ribbon as the pane is shown or hidden. ShowMenu and HideMenu are a pair linked by the _merged
' flag and the remembered selectedTab name, so each merge is undone exactly once. EnsureVisible is
' the path by which a debug step that lands in another file is passed on. It cleans the incoming
' path, finds or opens that file's tab in the parent app, and hands over the halt setting and the
' debugger state to that tab's editor.
Imports System.Data.SqlTypes
Imports System.IO


Imports ActiproSoftware.SyntaxEditor
Imports PSP.Components.EditorSnapin
Imports DevComponents.DotNetBar

Imports PSP.Components
Imports PSP.Components.EditorVBS
Imports PSP.NativeAPI

Partial Friend Class VBSEditorControl
    Inherits UserControlEditorBase

    ''' <summary>
    ''' Language helper used by Ctrl+Space to show completion; it is cleared when the control is
    ''' disposed.
    ''' </summary>
    Private WithEvents languageHelper As PSLanguage

    Friend mytempname As String = ""

    'helper
    Dim _haltOnNextStep As Short = 0
    ' StepInto/Over
    Dim isDemandDebug As Boolean = False

    ''' <summary>
    ''' Moves debugging to the editor for path when execution reaches a different file. It is
    ''' marshalled onto the UI thread through Invoke with the _EnsureVisible delegate, because
    ''' callers may be on another thread.
    ''' </summary>
    Friend Sub EnsureVisible(ByVal path As String, ByVal line As Integer, ByVal code As String)
        If InvokeRequired = True Then


            Invoke(New _EnsureVisible(AddressOf EnsureVisible), path, line, code)
        Else


            ' A leading "&" is dropped before the quotes are stripped, so &"C:\a.vbs" becomes
            ' "C:\a.vbs" and then C:\a.vbs.
            If path.StartsWith("&") Then
                path = path.Substring(1)
            End If

            path = path.Replace("""", "").Replace("'", "").Trim
            ' A lone leading dot is removed and the rest trimmed, so ". C:\a.vbs" becomes
            ' "C:\a.vbs". Relative forms such as ".\a.vbs" and "..\a.vbs" are kept as they are.
            If path.StartsWith(".") AndAlso Not path.StartsWith(".\") AndAlso Not path.StartsWith("..") Then
                path = path.Substring(1).Trim
            End If


            ' The comparison ignores case, so C:\A.VBS and c:\a.vbs count as the same file and
            ' nothing is done.
            If SyntaxEditorMain.Document.Filename IsNot Nothing AndAlso SyntaxEditorMain.Document.Filename.ToLower = path.ToLower Then
                Return ' beide Datein sind identisch?
            End If
            ' A file that does not exist is ignored without any message.
            If System.IO.File.Exists(path) = False Then
                Return 'file not found!
            End If

            'check if file open
            Dim index As Integer = _parent.CheckIfFileOpen(path)

            ' CheckIfFileOpen returns the tab's index in BarMainApp.Items, or -1 when the file is
            ' not open. The tab's panel is expected to hold the editor as its first child control.
            If index > -1 Then
                Dim EditorDocktItem As DockContainerItem
                Dim EditorDocktPanel As Panel
                Dim EditorDocktControl As PSEditorControl
                'datei ist offen
                EditorDocktItem = _parent.BarMainApp.Items(index)
                EditorDocktPanel = EditorDocktItem.Control
                EditorDocktControl = CType(EditorDocktPanel.Controls(0), PSEditorControl)

                Dim text As String = EditorDocktControl.GetDocumentLineText(line)
                ' Debugging is handed over only if the requested line of the open document still
                ' contains the code text. When it does not, the only effect is a status message,
                ' and only if _ScriptHasChanged is set.
                If InStr(text, code) > 0 Then
                    _parent.OpenFile(path)
                    'now we can create the status object
                    If EditorDocktControl IsNot Nothing Then

                        'Werte übergeben
                        PlusHost.main.debugControl = EditorDocktControl

                        ' The target editor gets step buttons, a checked debug button and this
                        ' editor's halt flag before its debugger is toggled, so its stepping
                        ' continues the way it did here.
                        EditorDocktControl.ButtonState_Step()
                        EditorDocktControl.ButtonItemDebug.Enabled = True
                        EditorDocktControl.ButtonItemDebug.Checked = True

                        EditorDocktControl._haltOnNextStep = Me._haltOnNextStep
                        EditorDocktControl.Cmd_ToggleDebugger()
                        If _ScriptHasChanged Then
                            EditorDocktControl.WriteStatus(String.Format(My.Resources.Messages.debugError1, path).Replace("/n", vbCrLf), 2, "")
                        End If

                    End If
                Else
                    If _ScriptHasChanged Then
                        EditorDocktControl.WriteStatus(String.Format(My.Resources.Messages.debugError2, path).Replace("/n", vbCrLf), 2, "")
                    End If

                End If
            Else
                'open file
                _parent.OpenFile(path)
                ' The index is looked up again after OpenFile because the new tab exists only once
                ' the file has been opened. This branch expects the lookup to succeed.
                index = _parent.CheckIfFileOpen(path) 'datei ist offen
                Dim EditorDocktItem As DockContainerItem = _parent.BarMainApp.Items(index)
                Dim EditorDocktPanel As Panel = EditorDocktItem.Control
                Dim EditorDocktControl As PSEditorControl = CType(EditorDocktPanel.Controls(0), PSEditorControl)

                'now we can create the status object
                If EditorDocktControl IsNot Nothing Then
                    'Werte übergeben
                    PlusHost.main.debugControl = EditorDocktControl

                    EditorDocktControl.ButtonState_Step()
                    EditorDocktControl.ButtonItemDebug.Enabled = True
                    EditorDocktControl.ButtonItemDebug.Checked = True
                    EditorDocktControl._haltOnNextStep = Me._haltOnNextStep
                    EditorDocktControl.Cmd_ToggleDebugger()
                End If

            End If
        End If
    End Sub

''' <summary>
''' _parent is set before InitializeComponent so that it is already available when the
''' designer-built controls start raising events.
''' </summary>
Public Sub New(ByVal parent As PSPlusApp) ' constructor

    MyBase.new()

    _parent = parent
    Application.DoEvents()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    Application.DoEvents()

End Sub

''' <summary>
''' Runs when the pane becomes active. The Execution ribbon bars are merged only while _merged is
''' False, so repeated activations do not merge them twice.
''' </summary>
Public Overrides Sub ShowMenu()
    ' beware cause of mdi
    Me.ActiveControl = SyntaxEditorMain

    If _parent IsNot Nothing AndAlso _merged = False Then
        _merged = True
        Dim ribbon As DevComponents.DotNetBar.RibbonControl = _parent.GetRibbonControl
        Execution.MergeRibbonBars(ribbon)
        ' If no tab was remembered, the Execution tab is selected. If one was, the Execution tab
        ' is selected only when the remembered name ends with ".execution", for example
        ' "Ribbon.Execution"; otherwise the current tab is left as it is.
        If selectedTab Is Nothing Then
            ribbon.SelectedRibbonTabItem = Execution.RibbonTabItem
        Else
            If selectedTab.ToLower().EndsWith(".execution") Then
                ribbon.SelectedRibbonTabItem = Execution.RibbonTabItem
            End If
        End If
        ribbon.RecalcLayout()
    End If

    'reset haltOnNextStep here
    If PlusHost.main.debugControl IsNot Nothing AndAlso PlusHost.main.debugControl.isRunning Then
        ' When another editor owns a running debug session, this editor's step buttons are
        ' switched to the non-debug state.
        If Not (Me Is PlusHost.main.debugControl) Then
            PRV_ButtonState_StepNoDebug()
        End If
    End If

    Dim strInfo As String
    Try
        ' Write the position information as status.
        Try
            strInfo = "Line " & SyntaxEditorMain.Caret.DisplayDocumentPosition.Line & " Char " & SyntaxEditorMain.Caret.DisplayCharacterColumn
            DirectCast(Me.ParentForm, PSPlusApp).LabelPosition.Text = strInfo

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        ' Restores the status text and colour that were saved for this editor.
        WriteStatus(_statustext, _statuscolor, "")

    Catch ex As Exception
        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
    End Try


End Sub

''' <summary>
''' Counterpart of ShowMenu: it closes tooltips and IntelliPrompt popups, then removes the merged
''' ribbon bars once, guarded by _merged.
''' </summary>
Public Overrides Sub HideMenu()
    Try

        If ToolTip1.Active Then
            ToolTip1.Hide(SyntaxEditorMain)
        End If

    Catch ex As Exception
        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
    End Try


    Try
        If SyntaxEditorMain.IntelliPrompt.MemberList.Visible Then
            SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
        End If
        If SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible Then
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
        End If
    Catch ex As Exception
        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
    End Try


    If _parent IsNot Nothing AndAlso _merged Then
        _merged = False
        Dim ribbon As DevComponents.DotNetBar.RibbonControl = _parent.GetRibbonControl

        If ribbon.SelectedRibbonTabItem Is Nothing Then
            ribbon.SelectFirstVisibleRibbonTab()
        Else
            ' The selected tab's name is saved before the bars are removed, so ShowMenu can select
            ' that tab again on the next activation.
            selectedTab = ribbon.SelectedRibbonTabItem.Name
        End If
        Execution.RemoveMergedRibbonBars(ribbon)
        ' Removing the merged bars can remove the selected tab as well, so the first visible tab
        ' is selected again afterwards.
        If ribbon.SelectedRibbonTabItem Is Nothing Then
            ribbon.SelectFirstVisibleRibbonTab()
        End If
        ClearSquiggleLine()

        If PlusHost.main.debugState = PlusHost.main.Enumdebugstate.inactive Then
        End If

    End If

End Sub

''' <summary>
''' Drops the references to the parent app and the language helper when the control is disposed.
''' </summary>
Private Sub PSEditorControl_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
    ' Set references to NOTHING to flag this object as garbage.
    _parent = Nothing
    languageHelper = Nothing
End Sub


Private Sub Control_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    Try

        ' The helper must point at this editor before the language and tables are set up.
        _helper.Editor1 = SyntaxEditorMain

        Dim scriptfile As String
        ' The language definition is read from Internal\Parser\vbscript.xml in the application's
        ' folder.
        scriptfile = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\Internal\Parser\vbscript.xml"


        With SyntaxEditorMain.Document

            ' IsUpdating brackets the language changes so they are applied together when it is set
            ' back to False.
            .Language.IsUpdating = True
            .LoadLanguageFromXml(scriptfile, 0)
            .Outlining.Mode = OutliningMode.Automatic


            With .Language
                Dim T As ActiproSoftware.SyntaxEditor.HighlightingStyle
                ' Changes the "Warn" style defined in the XML: an orange background, with the bold
                ' setting left at its default.
                T = .HighlightingStyles("Warn")
                T.BackColor = System.Drawing.Color.FromArgb(254, 145, 78)

                T.Bold = ActiproSoftware.ComponentModel.DefaultableBoolean.Default

            End With

            ' If any step in this Try throws, the outer Catch logs the error and the remaining
            ' setup, including InitTables, is skipped.
            .Language.IsUpdating = False
        End With

        TimerSnippetInserted.Interval = 10

        _memberlist = SyntaxEditorMain.IntelliPrompt.MemberList
        ' Lets "-" be typed inside a member-list entry.
        _memberlist.AllowedCharacters.Add("-"c)
        _memberlist.ImageList = CType(_parent.GetContextMenuImageList, Windows.Forms.ImageList)

        Application.DoEvents()

        Try

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try

        ToolTip1.IsBalloon = True
        ToolTip1.ToolTipIcon = ToolTipIcon.Warning

        InitTables()

    Catch ex As Exception
        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

    End Try
End Sub

#Region " SQLEditor Key Handling "

' Pass the KeyDown event to each of the children.
Public Overrides Sub SyntaxEditorMain_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SyntaxEditorMain.KeyDown

    If ToolTip1.Active Then
        ToolTip1.Hide(SyntaxEditorMain)
    End If

    Try
        ' The modifiers are compared exactly, so with Ctrl+Shift held, ctrl and shift are both
        ' False and only ctrlshift is True.
        Dim shift As Boolean = (Control.ModifierKeys = Keys.Shift)
        Dim ctrl As Boolean = (Control.ModifierKeys = Keys.Control)
        Dim ctrlshift As Boolean = (Control.ModifierKeys = (Keys.Control Or Keys.Shift))

        If SyntaxEditorMain.SelectedView.SelectedText = "" Then
            ' Ctrl+Space with no selection first tries to expand a code snippet shortcut. If no
            ' snippet matches, the member list is shown instead.
            If e.KeyCode = Keys.Space And ctrl Then
                If SyntaxEditorMain.IntelliPrompt.CodeSnippets.CheckForCodeSnippetShortcut(_PSCodeSnippets) Then
                    e.Handled = True
                Else
                    Me.Cursor = Cursors.AppStarting
                    Dim content As String = SyntaxEditorMain.SelectedView.GetCurrentWordText
                    ' A trailing sigil on the current word is removed from the text and passed to
                    ' DoTrigger. "abc%" gives content "%" and one backspace, while "abc" gives an
                    ' empty content.
                    If content.Length > 0 Then
                        content = content.Substring(content.Length - 1)
                        Select Case content
                            Case "!", "^", "&", "@", "%"
                                SyntaxEditorMain.SelectedView.Backspace()
                            Case Else
                                content = ""
                        End Select
                    End If

                    languageHelper.DoTrigger("tab", SyntaxEditorMain, _memberlist, content, _quoteText)
                    e.Handled = True
                    Me.Cursor = Cursors.Default
                End If

            End If
        End If

        Select Case e.KeyCode
            Case Keys.F5
                'reset debug
                If ButtonItem3.Enabled Then
                    Cmd_RunScript(run_options.normal, run_range.all)
                    Return
                End If
            Case Keys.Right
                ' Right arrow with a selection returns early, leaving the editor's own handling of
                ' the key unchanged.
                If SyntaxEditorMain.SelectedView.SelectedText <> "" Then

                    If e.Shift And e.Control Then
                        If SyntaxEditorMain.SelectedView.Selection.Mode = SelectionModes.Block Then
                            Dim lines As String() = SyntaxEditorMain.SelectedView.SelectedText.Split(New Char() {vbLf})

                            For Each strLine As String In lines
                                If strLine.Contains(vbTab) Then
                                End If
                            Next
                        End If
                    End If

                    Return

                End If
            Case Keys.Return
                ' Ctrl+Shift+Enter sends code to the console. With no selection the current line
                ' is sent after the host is released and a key code is sent; with a selection, the
                ' selected text is sent and the selection is then collapsed.
                If ctrlshift Then

                    'try to exec selection in console
                    Try
                        If SyntaxEditorMain.SelectedView.SelectedText = "" Then
                            GlobalVars._mainapp.PlusHost1.ReleaseHost()
                            Native.SendVKCode(27, 1)
                            GlobalVars.isScriptExecuting = True
                            GlobalVars._mainapp.ct.SendTextToConsole(SyntaxEditorMain.SelectedView.CurrentDocumentLine.Text, True)
                        Else
                            e.Handled = True
                            GlobalVars._mainapp.ct.SendEsc()
                            GlobalVars.isScriptExecuting = True
                            GlobalVars._mainapp.ct.SendTextToConsole(SyntaxEditorMain.SelectedView.SelectedText, True)
                            SyntaxEditorMain.SelectedView.Selection.Collapse()
                        End If

                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try


                    Return
                End If
        End Select





    Catch ex As Exception
        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

    End Try

End Sub

#End Region


Private Sub SyntaxEditorMain_TriggerActivated(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.TriggerEventArgs) Handles SyntaxEditorMain.TriggerActivated


    ' Triggers are handled only when nothing is selected; with a selection the event does nothing.
    Select Case SyntaxEditorMain.SelectedView.SelectedText
        Case "" ' Handle trigger blocking...

            Me.Cursor = Cursors.WaitCursor

            Select Case e.Trigger.Key
                Case "MemberListTrigger"
                    HandleMemberlist(0, 0)

                Case "TooltipTrigger1"
                    ' The document is read-only only for the duration of HandleTooltip, and only
                    ' for the first tooltip trigger.
                    SyntaxEditorMain.Document.ReadOnly = True
                    HandleTooltip()
                    SyntaxEditorMain.Document.ReadOnly = False

                Case "TooltipTrigger2", "TooltipTrigger3", "TooltipTrigger4"
                    HandleTooltip()


            End Select

            ' Restores the cursor that was set to the wait cursor above.
            Me.Cursor = Cursors.Default
    End Select
End Sub

End Class
