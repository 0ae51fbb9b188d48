' Keeps a script editor tab's per-document state and its ribbon integration in step with the host
' window. ShowMenu and HideMenu run as the tab gains or loses focus. They merge or remove the
' Execution and Codesigning ribbon bars, and the _merged flag makes each step run once per switch;
' the chosen tab is carried between them in GlobalVars.selectedTab. SaveDocuemntSetting writes
' bookmarks, breakpoint spans and collapsed outline regions as rows of the shared "Editor" table,
' keyed by file name. LoadDocumentSetting reads those rows back, then rebuilds breakpoint markers
' from GlobalVars.breakpintDictionary.
#Region "Imports"
Imports ActiproSoftware.SyntaxEditor
Imports PSP.Components.EditorSnapin
Imports PSP.Components
Imports PSP.Components.CodeExpansion
#End Region
Partial Class PSEditorControl

    Inherits PSP.UserControlEditorBase

    ''' <summary>
    ''' Drops the references to the host and the language helper when the control is disposed.
    ''' </summary>
    Private Sub PSEditorControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        _parent = Nothing

        languageHelper = Nothing

    End Sub

    Public Overrides Sub ShowMenu()

        Me.ActiveControl = SyntaxEditorMain

        ' The _merged flag stops a second ShowMenu from merging the same bars twice before
        ' HideMenu removes them.
        If (Not _parent Is Nothing) AndAlso (Not _merged) Then
            _merged = True
            Dim ribbonbar As DevComponents.DotNetBar.RibbonControl = CType(_parent.GetRibbonControl(), DevComponents.DotNetBar.RibbonControl)
            With ribbonbar
                Execution.MergeRibbonBars(ribbonbar)

                Codesigning.MergeRibbonBars(ribbonbar)

                ' Restores the tab that HideMenu remembered by matching its name suffix. With no
                ' remembered tab, Execution is chosen; a name ending in neither suffix leaves the
                ' current selection unchanged.
                If GlobalVars.selectedTab Is Nothing Then
                    .SelectedRibbonTabItem = CType(Execution.RibbonTabItem, DevComponents.DotNetBar.RibbonTabItem)

                ElseIf GlobalVars.selectedTab.ToLower().EndsWith(".execution") Then

                    .SelectedRibbonTabItem = CType(Execution.RibbonTabItem, DevComponents.DotNetBar.RibbonTabItem)

                ElseIf GlobalVars.selectedTab.ToLower().EndsWith(".codesigning") Then
                    .SelectedRibbonTabItem = CType(Codesigning.RibbonTabItem, DevComponents.DotNetBar.RibbonTabItem)

                End If

                .RecalcLayout()

                FunctionList()

                ' The menu check state decides whether the error list is live. When it is, a
                ' syntax check runs at once so the list reflects this document.
                If SyntaxCheckToolStripMenuItem.Checked Then
                    UserControlErrorList1.ErrorOn = True
                    DoSyntaxCheck()
                Else
                    UserControlErrorList1.ErrorOn = False
                End If

            End With


        End If


        ' While a debug session is running in another editor, this editor's buttons are switched
        ' to the stepping state.
        If (Not PlusHost.main.debugControl Is Nothing) Then
            If PlusHost.main.debugControl.isRunning() Then
                If Not (Me Is PlusHost.main.debugControl) Then
                    PRV_ButtonState_Step()

                End If
            End If
        End If
        SyntaxEditorMain.Document.AutoCaseCorrectEnabled = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DontAutoCaseCorrect)
        Dim plineandchar As String
        Try

            Try
                plineandchar = "Line " & SyntaxEditorMain.Caret.DisplayDocumentPosition.Line & " Char " & SyntaxEditorMain.Caret.DisplayCharacterColumn
                CType(Me.ParentForm, PSPlusApp).LabelPosition.Text = plineandchar
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)

            End Try

            WriteStatus(_statustext, _statuscolor, "")
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)

        End Try
    End Sub
    Public Overrides Sub HideMenu()
        ' Each popup is closed in its own Try, so a failure in one is logged and the rest still
        ' close.
        Try
            If (Me.ToolTip1.Active = True) Then
                Me.ToolTip1.Hide(SyntaxEditorMain)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
        Try
            If Not (SyntaxEditorMain.IntelliPrompt Is Nothing) Then
                If (SyntaxEditorMain.IntelliPrompt.MemberList.Visible) Then
                    SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
                End If
                If (SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible) Then
                    SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try


        ' Only undoes a merge that ShowMenu made; an unmerged tab skips this block.
        If (Not _parent Is Nothing) AndAlso (_merged) Then
            _merged = False

            Dim ribbonbar As DevComponents.DotNetBar.RibbonControl = CType(_parent.GetRibbonControl(), DevComponents.DotNetBar.RibbonControl)
            With ribbonbar

                ' The selected tab's name is saved before the merged bars are removed, so the next
                ' ShowMenu can reselect it.
                If .SelectedRibbonTabItem Is Nothing Then
                    .SelectFirstVisibleRibbonTab()

                Else
                    GlobalVars.selectedTab = .SelectedRibbonTabItem.Name

                End If

                Execution.RemoveMergedRibbonBars(ribbonbar)
                Codesigning.RemoveMergedRibbonBars(ribbonbar)

                ' Removing the bars can remove the selected tab, which leaves the selection empty,
                ' so a visible tab is picked again.
                If .SelectedRibbonTabItem Is Nothing Then
                    .SelectFirstVisibleRibbonTab()
                End If


            End With

            ClearSquiggleLine()
            If PlusHost.main.debugState = PlusHost.main.Enumdebugstate.inactive Then
                'if the editor is not being debugged right now , the debugging lines should be cleared

            End If


        End If
    End Sub

    ''' <summary>
    ''' Walks the outline tree depth first, children before their parent, and adds one row for every
    ''' node that is not expanded, the root included. The row stores the start and end offsets that
    ''' ExpendCollapsedTextOutline later matches.
    ''' </summary>
    Public Sub GetCollapsedTextOutline(ByRef pdb As DataSet, ByVal oliNode As ActiproSoftware.SyntaxEditor.OutliningNode, ByVal filename As String)
        Dim i As Integer
        Try
            If oliNode.Count > 0 Then
                For i = 0 To oliNode.Count - 1
                    GetCollapsedTextOutline(pdb, oliNode(i), filename)
                Next
            End If
            If Not oliNode.Expanded Then
                Dim sRow As DataRow
                sRow = pdb.Tables("Editor").NewRow
                sRow("Type") = "OutliningNode"
                sRow("Document_Filename") = filename
                sRow("StartOff") = oliNode.StartOffset
                sRow("Endoff") = oliNode.EndOffset
                sRow("ParseData") = oliNode.ParseData.ToString
                sRow("Line") = ""
                sRow("Text") = ""
                pdb.Tables("Editor").Rows.Add(sRow)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Collapses every node in the tree whose offsets equal the saved row's. The offsets are
    ''' compared as text: a row with StartOff "120" and Endoff "340" matches a node with StartOffset
    ''' 120 and EndOffset 340.
    ''' </summary>
    Public Sub ExpendCollapsedTextOutline(ByRef sRow As DataRow, ByVal oliNode As ActiproSoftware.SyntaxEditor.OutliningNode)
        Dim i As Integer
        Try
            If oliNode.Count > 0 Then
                For i = 0 To oliNode.Count - 1
                    ExpendCollapsedTextOutline(sRow, oliNode(i))
                Next
            End If
            If sRow("StartOff") = oliNode.StartOffset.ToString And sRow("Endoff") = oliNode.EndOffset.ToString Then
                oliNode.Expanded = False
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds breakpoint markers from the session dictionary, which maps a file name to
    ''' breakpoint ids and their LineBreakpoint. A file with no entry gets no markers.
    ''' </summary>
    Public Sub SyncBreakpointInEditor()

        Dim spanindicator As CustomBreakpointSpanIndicator = Nothing

        Dim flname As String = SyntaxEditorMain.Document.Filename
        Dim lineno As Integer = 0
        Dim currentfiledict As Dictionary(Of Integer, System.Management.Automation.LineBreakpoint)
        If GlobalVars.breakpintDictionary.ContainsKey(flname) = False Then
            Return
        End If

        currentfiledict = GlobalVars.breakpintDictionary.Item(flname)

        For Each listid As Integer In currentfiledict.Keys
            lineno = currentfiledict(listid).Line


            spanindicator = New CustomBreakpointSpanIndicator
            spanindicator.psid = listid
            ' Each marker carries the breakpoint id so that later actions can find the matching
            ' breakpoint.
            spanindicator.Enabled = GlobalVars._mainapp.UserControlBreakpoint1.CheckMultipleBreakpointEnable(lineno, flname)
            AddSpanIndicator("Breakpoint", 200, spanindicator, SyntaxEditorMain.Document.Lines(lineno - 1).TextRange)

            If (spanindicator.Enabled = False) Then
                'Indicator for disabled breakpoints
                AddSpanIndicator("Code snippets", 400, New SnippetSpanIndicator, SyntaxEditorMain.Document.Lines(lineno - 1).TextRange)
            End If
        Next
    End Sub
    'Load breakpoint info saved for this document in the static Datasat "db"

    Public Sub LoadDocumentSetting()
        Dim pDb As DataSet = Database.GetEditorDatabase()
        ' Apostrophes in the file name are doubled for the DataTable filter, so O'Neil.ps1 is
        ' matched as 'O''Neil.ps1'.
        Dim sResult() As DataRow = pDb.Tables("Editor").Select("Document_Filename='" + Replace(SyntaxEditorMain.Document.Filename, "'", "''") + "'")
        Dim sRow As DataRow
        Try
            ' Whether the session holds breakpoints of this file already (it does not after a restart).
            Dim held As Boolean = GlobalVars.breakpintDictionary.ContainsKey(SyntaxEditorMain.Document.Filename)
            For Each sRow In sResult
                Select Case sRow("Type")
                    Case "LineIndicator"

                        ' Bookmarks are re-added at the 0-based line index that was saved in the
                        ' Line column.
                        SyntaxEditorMain.Document.LineIndicators.Add(New BookmarkLineIndicator, CInt(sRow("Line")))

                    Case "OutliningNode"
                        ' Each saved collapsed region is matched against the whole outline tree,
                        ' starting from the root.
                        ExpendCollapsedTextOutline(sRow, SyntaxEditorMain.Document.Outlining.RootNode)

                    Case "SpanIndicator"
                        ' A saved breakpoint the session does not hold is set again.
                        If Not held Then SetPsId(SyntaxEditorMain.Document.OffsetToPosition(CInt(sRow("StartOff"))).Line + 1)

                End Select
            Next

            ' Breakpoint markers are rebuilt from the global breakpoint dictionary.
            SyncBreakpointInEditor()


            ' Refreshes the bookmark panel after the bookmarks above are restored.
            GlobalVars._mainapp.UserControlBookmark1.RefreshBookmarkInfo()
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)

        End Try
    End Sub

    'Save Breakpoint info in the static dataset "db"

    Public Sub SaveDocuemntSetting()
        ' Saving needs a document; with none, nothing is written.
        If Not SyntaxEditorMain.Document Is Nothing Then

            subSaveDocuemntSetting(SyntaxEditorMain.Document, SyntaxEditorMain.Document.Filename)
        End If
    End Sub

    Public Sub subSaveDocuemntSetting(ByVal oDocument As ActiproSoftware.SyntaxEditor.Document, ByVal filename As String)
        Try
            ' A first save gives an untitled document a real file name, so the breakpoint buttons
            ' become usable.
            If _isUntitled Then
                _isUntitled = False

                UpdateBreakpointButtons()

            End If

            ' All rows for this file are removed first, so a save replaces the stored settings
            ' instead of adding to them. If the delete reports failure, nothing is written.
            If Database.DeleteEditorItem("Document_Filename='" & Replace(filename, "'", "''") & "'") = True Then
                Dim pDb As DataSet = Database.GetEditorDatabase()
                ' Only line indicators named "Bookmark" are stored. Their offsets are written as
                ' "0" because LoadDocumentSetting reads only the Line column for them.
                For Each oLineIndicator As LineIndicator In oDocument.LineIndicators
                    If oLineIndicator.Name = "Bookmark" Then
                        Dim sRow As DataRow
                        sRow = pDb.Tables("Editor").NewRow
                        sRow("Type") = "LineIndicator"
                        sRow("Document_Filename") = filename
                        sRow("StartOff") = "0"
                        sRow("Endoff") = "0"
                        sRow("ParseData") = ""
                        sRow("Line") = oLineIndicator.DocumentLineIndex.ToString
                        sRow("Text") = oLineIndicator.Name
                        pDb.Tables("Editor").Rows.Add(sRow)
                    End If
                Next

                For Each oLayer As SpanIndicatorLayer In oDocument.SpanIndicatorLayers
                    For i As Integer = 0 To oLayer.Count - 1
                        ' Items named "Breakpoint" are cast to CustomBreakpointSpanIndicator, and
                        ' their psid is stored with the offsets. LoadDocumentSetting turns
                        ' StartOff back into a line.
                        If oLayer.Item(i).Name = "Breakpoint" Then
                            Dim sRow As DataRow
                            sRow = pDb.Tables("Editor").NewRow
                            Dim oSpanIndicator As CustomBreakpointSpanIndicator = CType(oLayer.Item(i), CustomBreakpointSpanIndicator)

                            sRow("Type") = "SpanIndicator"
                            sRow("Document_Filename") = filename
                            sRow("StartOff") = oLayer.Item(i).TextRange.StartOffset
                            sRow("Endoff") = oLayer.Item(i).TextRange.EndOffset
                            sRow("ParseData") = ""
                            ' The Line column of a breakpoint row holds the indicator's display
                            ' priority, not a line number.
                            sRow("Line") = oSpanIndicator.DisplayPriority
                            sRow("Text") = oSpanIndicator.Name
                            sRow("psid") = oSpanIndicator.psid


                            pDb.Tables("Editor").Rows.Add(sRow)
                        End If
                    Next
                Next

                ' Collapsed outline regions are appended last, as "OutliningNode" rows.
                GetCollapsedTextOutline(pDb, oDocument.Outlining.RootNode, filename)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub


    Private Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Try
            ' _isLoaded stays False until setup below finishes, and an exception leaves it False.
            _isLoaded = False
            If (UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ScriptDebuggerEnabled) = True) Then
                Cmd_ToggleDebugger()
            End If

            ' The dot-source setting selects one of two exclusive run modes and shows the matching
            ' Run icon.
            If (UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ScriptDotSource) = True) Then
                ButtonItem10.Checked = True
                ButtonItem19.Checked = False
                ButtonItemRun.Image = My.Resources.media_play_global_32
            Else
                ButtonItem10.Checked = False
                ButtonItem19.Checked = True
                ButtonItemRun.Image = My.Resources.media_play_32
            End If


            Application.DoEvents()


            Me.TimerSnippetInserted.Interval = 10

            Me.languageHelper = New PSLanguage(_parent)

            ' IsUpdating brackets the language swap and the document options so the editor applies
            ' them together.
            Me.SyntaxEditorMain.Document.Language.IsUpdating = True
            Me.SyntaxEditorMain.Document.Language = languageHelper.DefineLanguage()
            Me.SyntaxEditorMain.Document.AutoCaseCorrectOnlyOnModification = True
            Me.SyntaxEditorMain.Document.AutoCaseCorrectEnabled = True
            Me.SyntaxEditorMain.Document.Outlining.Mode = ActiproSoftware.SyntaxEditor.OutliningMode.Automatic

            Me.SyntaxEditorMain.Document.Language.IsUpdating = False

            _memberlist = Me.SyntaxEditorMain.IntelliPrompt.MemberList
            ' Adding '-' lets the member list keep filtering while a hyphenated name such as
            ' Get-Item is typed.
            _memberlist.AllowedCharacters.Add("-"c)
            _memberlist.ImageList = _parent.GetContextMenuImageList


            Dim SyntaxCheckDelay As Integer = 300
            ' The read is limited to the range 5 to 2000; when it returns False, the value goes
            ' back to 300.
            If (UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.AutoStepDelay, SyntaxCheckDelay, 5, 2000) = False) Then
                SyntaxCheckDelay = 300

            End If

            Me.ToolTip1.IsBalloon = True
            Me.ToolTip1.ToolTipIcon = ToolTipIcon.Warning

            Me.BarStatus.AutoHide = PlusHost.main.ErrorListAutohide


            _isLoaded = True

            ' This runs before the runspace check, so a pushed runspace still leaves the three
            ' breakpoint buttons disabled.
            UpdateBreakpointButtons()

            ' A pushed runspace disables the run, debug and breakpoint buttons whatever
            ' UpdateBreakpointButtons set.
            If GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed Then
                ButtonItem25.Enabled = False
                ButtonItemDebug.Enabled = False
                ButtonItemNewBreakpoints.Enabled = False
                ButtonItem2.Enabled = False
                ButtonItem7.Enabled = False
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' An untitled document has no file name to attach breakpoints to, so the three breakpoint
    ''' buttons follow _isUntitled.
    ''' </summary>
    Private Sub UpdateBreakpointButtons()
        ButtonItemNewBreakpoints.Enabled = Not _isUntitled
        ButtonItem2.Enabled = Not _isUntitled
        ButtonItem7.Enabled = Not _isUntitled

    End Sub



End Class
