' Turns the selected node of a script library tree into a PowerShell or VBScript statement and
' hands it on through events. It also holds the library's file commands. ExecuteRemoteCurrentNode
' and ExecuteCurrentNode follow the same path: stop any running debug session, read the selected
' node's TreeEntry, check out unsupported embedded scripts with ExbedEntry, build the statement
' text, and raise ExecuteStatement or ExecuteStatementAndReturn. Open, OpenAPI, Merge, Save,
' SaveAs and Export read and write TreeView1 through _curPath, which FileName exposes. An empty
' _curPath makes Save go through SaveAs first. SaveAs and the duplicate checks compare paths
' against the root entries of the other libraries loaded in the navigation pane.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Linq
Imports System.Windows.Forms
Imports PSP.Utility
Partial Friend Class TreeViewSelector
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Builds a remote statement, prefixing the text with the invoke option chosen in the shared
    ''' remote dialog. When trigger is True it raises ExecuteStatementAndReturn, otherwise
    ''' ExecuteStatement. Any exception is only logged, so the caller gets no failure signal.
    ''' </summary>
    Public Sub ExecuteRemoteCurrentNode(ByVal mode As TreeViewSelector.InsertMode, Optional ByVal trigger As Boolean = False)
        Try
            ' A running debug session is cancelled first. Messages are then pumped until the
            ' engine leaves Busy or two seconds pass, and execution goes on either way. For
            ' example, an engine that stays busy for five seconds is abandoned after about two.
            If Not PSP.Components.PlusHost.main.debugControl Is Nothing Then
                If PSP.Components.PlusHost.main.debugControl.isRunning Then
                    PSP.Components.PlusHost.main.debugControl.cancelExecution()
                End If
                Dim shutdowntime As Date
                shutdowntime = Date.Now.AddSeconds(2)
                While PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.Busy
                    Dim tspan As TimeSpan = shutdowntime.Subtract(Date.Now)
                    If tspan.TotalSeconds < 0 Then Exit While
                    Windows.Forms.Application.DoEvents()
                End While
            End If
            If Not TreeView1.SelectedNode Is Nothing Then
                ' Nodes drawn with image index 0 are never executed.
                If TreeView1.SelectedNode.ImageIndex = 0 Then
                    Exit Sub
                End If
                ' The path, entry and sibling index are captured here and passed with the event.
                ' Index is the node's position among its siblings, not in the whole tree.
                Dim p As String = TreeView1.SelectedNode.FullPath
                Dim entry As TreeEntry = TreeView1.SelectedNode.Tag
                Dim index As Integer = TreeView1.SelectedNode.Index
                If entry.Type = TreeEntry.EntryType.EmbeddedScript Then
                    ' Only embedded entries whose stored language is set and is neither .ps1 nor
                    ' .vbs need a check-out. When the origin is empty or its folder no longer
                    ' exists, the user is asked first, and answering No aborts.
                    If entry.Language <> "" AndAlso
                      entry.Language <> ".ps1" AndAlso entry.Language <> ".vbs" Then
                        ' embedded script is not a legal powershell script, check out the file instead
                        If entry.Origin = "" OrElse Not Directory.Exists(Path.GetDirectoryName(entry.Origin)) Then
                            ' origin folder no longer valid
                            Dim button As DialogResult = DevComponents.DotNetBar.MessageBoxEx.Show("In order to execute this type of script, it needs to be stored as external file." & vbCrLf & "Would you like to save this script as external file now?", "Check out embedded script file?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If button = System.Windows.Forms.DialogResult.No Then
                                Exit Sub
                            End If
                        End If

                        ' Exbed the script as external
                        If ExbedEntry() = False Then
                            ' exbed operation has failed 
                            DevComponents.DotNetBar.MessageBoxEx.Show("You cannot execute an embedded script file of type """ & entry.Language & """.", _
                                                "Unable to execute embedded script", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        Else
                            ' After a successful ExbedEntry the node's Tag is read again, so the
                            ' following steps use whatever entry the node now holds.
                            entry = TreeView1.SelectedNode.Tag
                        End If
                    End If
                End If

                Dim InvokeCommand As String = ""
                ' Settings are loaded into the shared dialog before each showing. Any result other
                ' than OK aborts, so the True default of RunInBackGround is never used on its own.
                GlobalVars.RemoteExecuteDlg.LoadRemoteSetting()
                Dim RunInBackGround As Boolean = True
                If GlobalVars.RemoteExecuteDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    InvokeCommand = GlobalVars.RemoteExecuteDlg.InvokeCommandOption
                    RunInBackGround = GlobalVars.RemoteExecuteDlg.RunSilent
                Else
                    Exit Sub
                End If
                If entry.Type = TreeEntry.EntryType.EmbeddedScript Then
                    ' Language is overwritten from the image index: indices 9 to 12 give .vbs and
                    ' every other index gives .ps1. The check above therefore uses the stored
                    ' language, while the event receives the value derived here.
                    Select Case (TreeView1.SelectedNode.ImageIndex)
                        Case 9, 10, 11, 12
                            entry.Language = ".vbs"
                        Case Else
                            entry.Language = ".ps1"
                    End Select
                    Dim statement As String = entry.Content.Trim

                    ' Because Language was just set to .vbs or .ps1, only .ps1 content gets
                    ' wrapped. For example, "Get-Process" becomes "-ScriptBlock {Get-Process} "
                    ' and then has the invoke option put in front of it. VBScript content follows
                    ' the option unwrapped.
                    Select Case entry.Language.ToLower
                        Case ".ps1", ""
                            statement = ("-ScriptBlock {" & statement & "} ")
                    End Select
                    statement = InvokeCommand & statement
                    ' The grid pipe is added only when the setting is on and the runspace is not
                    ' pushed. Single quotes in the name are doubled, so O'Neil becomes -title
                    ' 'O''Neil'. The remote form adds "select *" before out-gridview.
                    If CBool(UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseOutGridView)) And GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed = False Then
                        statement += " | select * | out-gridview -title '" + Replace(entry.Name, "'", "''") + "'"
                    End If
                    If trigger = True Then
                        ' The third-from-last argument is the root entry's Content, the same value
                        ' CheckDuplicateFile compares against file paths.
                        RaiseEvent ExecuteStatementAndReturn(statement, RunInBackGround, entry.Type, mode, entry.Language, index, TryCast(TreeView1.Tag, TreeEntry).Content, p)
                    Else
                        RaiseEvent ExecuteStatement(statement, RunInBackGround, entry.Type, mode, entry.Language, index, TryCast(TreeView1.Tag, TreeEntry).Content, p)
                    End If
                Else
                    Select Case (TreeView1.SelectedNode.ImageIndex)
                        Case 9, 10, 11, 12
                            entry.Language = ".vbs"
                        Case Else
                            entry.Language = ".ps1"
                    End Select
                    Dim statement As String = entry.Content.Trim
                    If entry.Type = TreeEntry.EntryType.Script Then
                        ' A path that is not already quoted is wrapped in single quotes with
                        ' inner quotes doubled. For example, C:\My Scripts\a.ps1 becomes
                        ' -FilePath  'C:\My Scripts\a.ps1'. An already quoted path only gets the
                        ' prefix.
                        If Not statement.StartsWith("'") AndAlso Not statement.StartsWith("""") Then
                            statement = "-FilePath  '" & statement.Replace("'", "''") & "'"
                        ElseIf statement.StartsWith("""") OrElse statement.StartsWith("'") Then
                            statement = ("-FilePath  " & statement)
                        End If
                    Else
                        ' Non-embedded entries that are not of type Script send their content as a
                        ' script block, the same way embedded .ps1 content is sent.
                        statement = ("-ScriptBlock {" & statement & "} ")
                    End If
                    statement = InvokeCommand & statement
                    If CBool(UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseOutGridView)) And GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed = False Then
                        statement += " | select * | out-gridview -title '" + Replace(entry.Name, "'", "''") + "'"
                    End If
                    If trigger = True Then
                        RaiseEvent ExecuteStatementAndReturn(statement, RunInBackGround, entry.Type, mode, entry.Language, index, TryCast(TreeView1.Tag, TreeEntry).Content, p)
                    Else
                        RaiseEvent ExecuteStatement(statement, RunInBackGround, entry.Type, mode, entry.Language, index, TryCast(TreeView1.Tag, TreeEntry).Content, p)
                    End If
                End If


            End If
        Catch ex As Exception
            ' Failures are written to the log and swallowed.
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a local statement. Embedded entries are raised with the background flag True and all
    ''' other entries with False. isedit matters only for non-embedded entries when trigger is
    ''' False: if it is False, the text goes to the editor through LoadTextInEditor instead of being
    ''' raised.
    ''' </summary>
    Public Sub ExecuteCurrentNode(ByVal mode As TreeViewSelector.InsertMode, Optional ByVal trigger As Boolean = False, Optional ByVal isedit As Boolean = True)
        Try
            If Not PSP.Components.PlusHost.main.debugControl Is Nothing Then
                If PSP.Components.PlusHost.main.debugControl.isRunning Then
                    PSP.Components.PlusHost.main.debugControl.cancelExecution()
                End If
                Dim shutdowntime As Date
                shutdowntime = Date.Now.AddSeconds(2)
                While PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.Busy
                    Dim tspan As TimeSpan = shutdowntime.Subtract(Date.Now)
                    If tspan.TotalSeconds < 0 Then Exit While
                    System.Windows.Forms.Application.DoEvents()
                End While
            End If
            If Not TreeView1.SelectedNode Is Nothing Then
                If TreeView1.SelectedNode.ImageIndex = 0 Then
                    Exit Sub
                End If
                Dim p As String = TreeView1.SelectedNode.FullPath
                Dim entry As TreeEntry = TreeView1.SelectedNode.Tag
                Dim index As Integer = TreeView1.SelectedNode.Index
                ' In the two console modes, entries whose Tags end with "*BLOCKED" are ignored.
                ' Editor modes still accept them.
                If (mode = InsertMode.ConsoleExecute Or mode = InsertMode.ConsoleInsert) AndAlso entry.Tags.EndsWith("*BLOCKED") Then

                    Exit Sub
                End If
                ' The same embedded-script check-out as in ExecuteRemoteCurrentNode: the user is
                ' asked when the origin folder is missing, and the entry is read again after
                ' ExbedEntry.
                If entry.Type = TreeEntry.EntryType.EmbeddedScript Then
                    If entry.Language <> "" AndAlso
                      entry.Language <> ".ps1" AndAlso entry.Language <> ".vbs" Then
                        ' embedded script is not a legal powershell script, check out the file instead
                        If entry.Origin = "" OrElse Not Directory.Exists(Path.GetDirectoryName(entry.Origin)) Then
                            ' origin folder no longer valid
                            Dim button As DialogResult = DevComponents.DotNetBar.MessageBoxEx.Show("In order to execute this type of script, it needs to be stored as external file." & vbCrLf & "Would you like to save this script as external file now?", "Check out embedded script file?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If button = System.Windows.Forms.DialogResult.No Then
                                Exit Sub
                            End If
                        End If

                        ' Exbed the script as external
                        If ExbedEntry() = False Then
                            ' exbed operation has failed 
                            DevComponents.DotNetBar.MessageBoxEx.Show("You cannot execute an embedded script file of type """ & entry.Language & """.", _
                                                "Unable to execute embedded script", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        Else
                            entry = TreeView1.SelectedNode.Tag
                        End If
                    End If
                End If
                If entry.Type = TreeEntry.EntryType.EmbeddedScript Then
                    Select Case (TreeView1.SelectedNode.ImageIndex)
                        Case 9, 10, 11, 12
                            entry.Language = ".vbs"
                        Case Else
                            entry.Language = ".ps1"
                    End Select
                    Dim statement As String = entry.Content.Trim
                    Select Case entry.Language.ToLower
                        Case ".ps1", ""
                            ' The marker is searched case-insensitively. The cut happens only when
                            ' the marker is found after position 0, so a script that starts with
                            ' the marker is kept whole.
                            Dim index1 As Integer = statement.ToLower().IndexOf("# SIG # Begin signature block".ToLower())

                            ' Substring(0, index1 - 1) also drops the one character just before
                            ' the marker. For example, "ab\n# SIG # Begin signature block" has
                            ' index1 = 3 and keeps only "ab".
                            If index1 > 0 Then
                                statement = statement.Substring(0, index1 - 1)
                            End If
                            ' EditorInsert keeps the raw text. Every other mode wraps it in "& {
                            ' ... }" with a line break before the closing brace, so a comment on
                            ' the script's last line cannot swallow the brace.
                            Select Case mode
                                Case InsertMode.EditorInsert
                                Case Else
                                    statement = "& { " & statement & vbCrLf & " } "
                            End Select
                    End Select
                    ' The grid pipe is appended after the signature cut and the "& { }" wrapping,
                    ' so its final position depends on that order.
                    If CBool(UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseOutGridView)) And GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed = False Then
                        statement += " | out-gridview -title '" + Replace(entry.Name, "'", "''") + "'"
                    End If


                    If trigger = True Then
                        RaiseEvent ExecuteStatementAndReturn(statement, True, entry.Type, mode, entry.Language, index, TryCast(TreeView1.Tag, TreeEntry).Content, p)
                    Else
                        RaiseEvent ExecuteStatement(statement, True, entry.Type, mode, entry.Language, index, TryCast(TreeView1.Tag, TreeEntry).Content, p)
                    End If
                Else
                    ' For non-embedded entries the language again comes from the image index only:
                    ' 9 to 12 give .vbs, and everything else gives .ps1.
                    Select Case (TreeView1.SelectedNode.ImageIndex)
                        Case 9, 10, 11, 12
                            entry.Language = ".vbs"
                        Case Else
                            entry.Language = ".ps1"
                    End Select
                    Dim statement As String = entry.Content.Trim
                    ' Script entries are dot-sourced from their stored path. An unquoted path like
                    ' C:\a b\x.ps1 becomes . 'C:\a b\x.ps1', with any inner single quotes doubled.
                    ' An already quoted path only gets ". " in front. Other types pass their
                    ' trimmed content unchanged.
                    If entry.Type = TreeEntry.EntryType.Script Then
                        If Not statement.StartsWith("'") AndAlso Not statement.StartsWith("""") Then
                            statement = ". '" & statement.Replace("'", "''") & "'"

                        ElseIf statement.StartsWith("""") OrElse statement.StartsWith("'") Then
                            statement = (". " & statement)

                        End If
                    End If
                    If CBool(UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseOutGridView)) And GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed = False Then
                        statement += " | out-gridview -title '" + Replace(entry.Name, "'", "''") + "'"
                    End If

                    ' The order of checks is trigger, then isedit, then loading into the editor.
                    ' When trigger is True, isedit is ignored.
                    If trigger = True Then
                        RaiseEvent ExecuteStatementAndReturn(statement, False, entry.Type, mode, entry.Language, index, TryCast(TreeView1.Tag, TreeEntry).Content, p)
                    ElseIf isedit = True Then
                        RaiseEvent ExecuteStatement(statement, False, entry.Type, mode, entry.Language, index, TryCast(TreeView1.Tag, TreeEntry).Content, p)
                    Else
                        GlobalVars._mainapp.LoadTextInEditor(statement)
                    End If
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub
    'The following contain code for operations invoked from the context menu.

    'Restore state undo
    Private Sub UndoAllChangesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        UndoAllChanges()
    End Sub
    'Rename node in current file context menu 
    Private Sub RenameToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RenameToolStripMenuItem.Click
        RenameItem()
    End Sub
    ' Saveas button
    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Save runs only after SaveAs has stored a new path, so Save then finds a non-empty
        ' FileName and writes directly.
        If SaveAs() Then Save()
    End Sub

    'Restore the default
    Private Sub RestoreDefaultToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Loads the default library file from the TreeSchema app folder. It then clears _curPath
        ' so that Save prompts for a new location through SaveAs.
        Dim folder_path As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.TreeSchema)
        Dim default_xml_path As String = IO.Path.Combine(folder_path, XML_DEFAULT_FILE)
        Open(default_xml_path)
        ' Without this, Save would write the opened tree back over the default file.
        _curPath = "" ' set path to empty for saveas
        Save()
    End Sub

    ' Save button
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Calls the two-argument overload directly with the current path and skips the SaveAs
        ' prompt that Save() applies to an empty path.
        Save(_curPath, False)
    End Sub

    Private Sub FilterSelectionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
    ''' <summary>
    ''' With no selection, a sender Tag of 1 collapses the whole tree and any other Tag expands it.
    ''' With a selection, only that node is toggled. The sender is accessed late-bound.
    ''' </summary>
    Private Sub ExpandToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExpandToolStripMenuItem.Click
        If TreeView1.SelectedNode Is Nothing Then
            If sender.tag = 1 Then
                TreeView1.CollapseAll()
            Else
                TreeView1.ExpandAll()
            End If

        Else
            If TreeView1.SelectedNode.IsExpanded Then
                TreeView1.SelectedNode.Collapse()
            Else
                TreeView1.SelectedNode.Expand()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the current library path. An empty value means the tree has no file yet, and Save
    ''' relies on that.
    ''' </summary>
    Friend ReadOnly Property FileName() As String
        Get
            Return _curPath
        End Get
    End Property

    ''' <summary>
    ''' The setter stores the flag and then enables or disables the same list of editing menu items
    ''' and toolbar buttons as a group. Assigning _readOnly directly would leave those controls
    ''' unchanged.
    ''' </summary>
    Friend Property isReadOnly() As Boolean
        Get
            Return _readOnly
        End Get
        Set(ByVal Value As Boolean)
            _readOnly = Value
            If _readOnly Then

                MergeToolStripMenuItem.Enabled = False
                CheckInToolStripMenuItem.Enabled = False
                EmbedScriptToolStripMenuItem.Enabled = False
                CutToolStripMenuItem.Enabled = False
                PasteToolStripMenuItem.Enabled = False
                EditInEditorToolStripMenuItem.Enabled = False
                UpdateFromConsoleToolStripMenuItem.Enabled = False
                RenameToolStripMenuItem.Enabled = False
                DeleteToolStripMenuItem.Enabled = False
                AddNewToolStripMenuItem.Enabled = False
                ToolStripMenuItemDownloadCommunityScript.Enabled = False
                ToolStripMenuItemGetShareScript.Enabled = False

                ToolStripButton10.Enabled = False
                ToolStripButton1.Enabled = False
                ToolStripButton4.Enabled = False
                ToolStripButton6.Enabled = False
                ToolStripButton7.Enabled = False
            Else

                MergeToolStripMenuItem.Enabled = True
                CheckInToolStripMenuItem.Enabled = True
                EmbedScriptToolStripMenuItem.Enabled = True
                CutToolStripMenuItem.Enabled = True
                PasteToolStripMenuItem.Enabled = True
                EditInEditorToolStripMenuItem.Enabled = True
                UpdateFromConsoleToolStripMenuItem.Enabled = True
                RenameToolStripMenuItem.Enabled = True
                DeleteToolStripMenuItem.Enabled = True
                AddNewToolStripMenuItem.Enabled = True
                ToolStripMenuItemDownloadCommunityScript.Enabled = True
                ToolStripMenuItemGetShareScript.Enabled = True

                ToolStripButton10.Enabled = True
                ToolStripButton1.Enabled = True
                ToolStripButton4.Enabled = True
                ToolStripButton6.Enabled = True
                ToolStripButton7.Enabled = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same loading steps as Open, except that a failed check throws MSG_INVALID_SAVED_TREE and no
    ''' exception is caught. Only the Nogood_compatible result is rejected, so every other
    ''' validation result still loads.
    ''' </summary>
    Friend Sub OpenAPI(ByVal path As String)
        If IsValidXMLSchema(path) = IsValidResult.Nogood_compatible Then
            Throw New Exception(MSG_INVALID_SAVED_TREE)
        End If

        DeserializeTreeView(TreeView1, path, False)
        _curPath = path
        TreeView1.CheckBoxes = False
        ' The first root is expanded when it is the only root, or when every root with an entry is
        ' a folder. For example, with roots Folder A and Folder B, A is expanded. With Folder A
        ' and a script, nothing is expanded. An empty tree makes Nodes(0) throw here.
        If TreeView1.Nodes.Count > 1 Then
            Dim non_folder As Boolean = False
            For Each n As TreeNode In TreeView1.Nodes
                Dim entry As TreeEntry = CType(n.Tag, TreeEntry)
                If Not entry Is Nothing AndAlso entry.Type <> TreeEntry.EntryType.Folder Then
                    non_folder = True
                    Exit For
                End If
            Next
            If Not non_folder Then
                TreeView1.Nodes(0).Expand()
            End If
        Else
            TreeView1.Nodes(0).Expand()
        End If
    End Sub

    ''' <summary>
    ''' Shows a message box instead of throwing when validation fails. Load errors are logged, and a
    ''' failed load leaves _curPath unchanged.
    ''' </summary>
    Friend Sub Open(ByVal path As String)
        If IsValidXMLSchema(path) = IsValidResult.Nogood_compatible Then
            DevComponents.DotNetBar.MessageBoxEx.Show(MSG_INVALID_SAVED_TREE, DIALOG_TITLE_OPEN, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Try
            DeserializeTreeView(TreeView1, path, False)
            _curPath = path
            TreeView1.CheckBoxes = False
            If TreeView1.Nodes.Count > 1 Then
                Dim non_folder As Boolean = False
                Try
                    ' An error while checking the root entries is logged separately, so a bad tag
                    ' does not undo the load that already happened.
                    For Each n As TreeNode In TreeView1.Nodes
                        Dim entry As TreeEntry = CType(n.Tag, TreeEntry)
                        If Not entry Is Nothing AndAlso entry.Type <> TreeEntry.EntryType.Folder Then
                            non_folder = True
                            Exit For
                        End If
                    Next
                    If Not non_folder Then
                        TreeView1.Nodes(0).Expand()
                    End If
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try

            Else
                TreeView1.Nodes(0).Expand()
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' A missing file is ignored silently. The root entry is kept before DeserializeTreeView runs
    ''' in merge mode and is put back on TreeView1.Tag afterwards, so the library keeps its own
    ''' root. Save then writes the merged tree, or prompts for a path if there is none.
    ''' </summary>
    Friend Sub Merge(ByVal path As String)
        If Not File.Exists(path) Then
            Exit Sub
        End If
        Try
            Dim Root1 As New TreeEntry
            Root1 = CType(TreeView1.Tag, TreeEntry)
            DeserializeTreeView(TreeView1, path, True)
            TreeView1.Tag = Root1
            Save()
            TreeView1.CheckBoxes = False
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the save dialog until it gets a path that no loaded library already uses. Cancel
    ''' returns False and leaves _curPath alone. Success only sets _curPath, and the caller must
    ''' then call Save to write the file.
    ''' </summary>
    Friend Function SaveAs() As Boolean
        Dim filePath As String = "", shortName As String = ""
        Try
            filePath = _curPath
            shortName = Path.GetFileName(filePath)
            If shortName = XML_DEFAULT_FILE Then
            End If

            Dim valid As Object = False
            Do

                With SaveFileDialog1
                    Try
                        ' With no current path, the suggested name is the root entry's Name plus
                        ' ".xml". The same name is used if reading the file name throws.
                        If filePath = "" Then
                            .FileName = TryCast(TreeView1.Tag, TreeEntry).Name & ".xml"
                        Else
                            .FileName = Path.GetFileName(filePath)
                        End If
                    Catch ex As Exception
                        .FileName = TryCast(TreeView1.Tag, TreeEntry).Name & ".xml"
                    End Try
                    Try
                        ' If getting the directory name throws, the dialog starts in the
                        ' TreeDefinition app folder instead.
                        .InitialDirectory = Path.GetDirectoryName(filePath)
                    Catch ex As Exception
                        .InitialDirectory = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.TreeDefinition)
                    End Try

                    .AddExtension = True
                    .Filter = "XML Document|*.xml"
                    .FilterIndex = 0
                    .DefaultExt = ".xml"
                    .OverwritePrompt = True


                    ' Show the dialog and get result.
                    Dim result As DialogResult = .ShowDialog() ' Show the dialog.
                    ' Results other than OK or Cancel keep the previous filePath, and that path is
                    ' then validated again.
                    If result = System.Windows.Forms.DialogResult.OK Then
                        filePath = .FileName

                    ElseIf result = System.Windows.Forms.DialogResult.Cancel Then
                        Return False
                    End If
                End With
                If filePath = "" Then
                    valid = False
                ElseIf CheckDuplicateFile(filePath, False) = 0 Then
                    'duplicate file, do not overweite the existing one
                    DevComponents.DotNetBar.MessageBoxEx.Show(ControlChars.Quote & Path.GetFileName(SaveFileDialog1.FileName) & ControlChars.Quote & " is in use by the QuickClick Library.", DIALOG_TITLE_SAVE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    valid = False
                Else
                    valid = True
                End If

            Loop While valid = False
            _curPath = filePath
            Return True
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Checks the first child of each navigation pane control as a TreeViewSelector and compares
    ''' its root entry's Content with path, ignoring case, so C:\Lib\A.xml matches c:\lib\a.xml.
    ''' Returns 0 on the first match and 1 when nothing matches. Errors on single controls are
    ''' logged and the scan continues.
    ''' </summary>
    Function CheckDuplicateFile(ByVal path As String, ByVal showwarning As Boolean) As Integer
        For Each c As Control In GlobalVars._mainapp.QuickClickLibrary.NavigationPane1.Controls

            Try
                If c.Controls.Count > 0 Then
                    Dim tsc As TreeViewSelector = CType(c.Controls(0), TreeViewSelector)
                    Dim entry As TreeEntry = CType(tsc.TreeView1.Tag, TreeEntry)
                    If entry.Content.ToLower = path.ToLower Then
                        If showwarning Then
                            DevComponents.DotNetBar.MessageBoxEx.Show("The QuickClick Library '" & entry.Name & "' is already loaded.", "File Exists", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        Return 0
                    End If
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

        Next
        Return 1

    End Function
    ''' <summary>
    ''' Same scan as CheckDuplicateFile, but a match throws instead of returning 0. Casting errors
    ''' are not caught, so they reach the caller. The only value it returns is 1.
    ''' </summary>
    Function CheckDuplicateFileAPI(ByVal path As String, ByVal showwarning As Boolean) As Integer
        For Each c As Control In GlobalVars._mainapp.QuickClickLibrary.NavigationPane1.Controls

            If c.Controls.Count > 0 Then
                Dim tsc As TreeViewSelector = CType(c.Controls(0), TreeViewSelector)
                Dim entry As TreeEntry = CType(tsc.TreeView1.Tag, TreeEntry)
                If entry.Content.ToLower = path.ToLower Then
                    Throw New Exception("File Exists, The QuickClick Library '" & entry.Name & "' is already loaded.")
                End If
            End If


        Next
        Return 1

    End Function
    ''' <summary>
    ''' Writes the tree to the current path with the embed flag set. With prompt True, the user must
    ''' agree first, and answering No returns False without writing anything.
    ''' </summary>
    Friend Function Export(ByVal prompt As Boolean) As Boolean
        If prompt Then
            If DevComponents.DotNetBar.MessageBoxEx.Show("External scripts in the library are represented with a shortcut icon. " & vbCrLf & _
                "You can share this library with a colleague by simply embedding all the scripts and saving it as a single XML file." & vbCrLf + _
                vbCrLf + "Do you wish to embed all the scripts now?", "Embed All Scripts", MessageBoxButtons.YesNo, _
                MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                SerializeTreeView(TreeView1, _curPath, True)
                Return True
            End If
        Else
            SerializeTreeView(TreeView1, _curPath, True)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' With no file name, SaveAs picks a path first, and its cancellation returns False. Exceptions
    ''' from the overload are caught and turned into False only when a path already existed.
    ''' </summary>
    Friend Function Save() As Boolean
        If FileName = "" Then
            If SaveAs() Then
                Save(FileName, False)
                Return True
            Else
                Return False
            End If
        Else
            Try
                Save(FileName, False)

            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                Return False
            End Try
            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes to the given path without embedding scripts and without changing _curPath.
    ''' </summary>
    Friend Sub SaveAPI(ByVal path As String)
        SerializeTreeView(TreeView1, path, False)
    End Sub

End Class
