Imports System.IO
Imports System.Data
Imports DevComponents.DotNetBar

''' <summary>
''' The script library tool window: a navigation pane that holds one TreeViewSelector pane per
''' solution set, the twin of SystemExplorer for the script library.
''' </summary>
Public Class QuickClickLibrary

    ''' <summary>
    ''' When False, every pane loads read-only and SavePlugin writes nothing.
    ''' </summary>
    Public firstInstance As Boolean
    Dim c As Integer = 0
    Friend Event eUpdateStatus(ByVal fieldname As String, ByVal value As Object)
    Friend Event eBeginUpdate()
    Friend Event eEndUpdate()

    Private Const PANE_LIST_FILE As String = "quickclicklibrary.bin"
    Private Const READ_ONLY_SUFFIX As String = " (Read Only)"

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Called on exit: writes the pane list once more, so the panes open next time as they are now.
    ''' </summary>
    Public Sub SaveSolution()
        SavePlugin()
    End Sub

    ''' <summary>
    ''' Returns Nothing when there is no selected panel or its content is not a library pane.
    ''' </summary>
    Friend Function NavSelectedPanel() As TreeViewSelector
        Dim tvs As TreeViewSelector
        Try
            tvs = TryCast(NavigationPane1.SelectedPanel.Controls.Item(0), TreeViewSelector)
        Catch ex As Exception
            tvs = Nothing
        End Try
        Return tvs
    End Function

    ''' <summary>
    ''' Hides the pane's built-in configure menus and collapse.
    ''' </summary>
    Friend Sub NavLoad()
        With NavigationPane1
            .CanCollapse = False
            .ConfigureAddRemoveVisible = False
            .ConfigureItemVisible = False
            .ConfigureNavOptionsVisible = False
            .ConfigureShowHideVisible = False
            .NavigationBar.SummaryLineVisible = True
        End With
    End Sub

    ''' <summary>
    ''' Writes the pane list only in the first instance: one Solution row of name (without the
    ''' read-only suffix), path, description and visibility per button, gzip-compressed XML.
    ''' </summary>
    Friend Sub SavePlugin()
        Try
            If firstInstance Then
                Dim cdb As DataSet = PSP.Components.CodeExpansion.Database.CreateSolutionsDatabase()
                For Each bi As ButtonItem In NavigationPane1.Items
                    Dim tvs As TreeViewSelector = GetPane(bi)
                    If tvs Is Nothing OrElse tvs.FileName = "" Then Continue For
                    Dim Row As DataRow = cdb.Tables("Solution").NewRow
                    Row.Item("Name") = bi.Text.Replace(READ_ONLY_SUFFIX, "").Trim
                    Row.Item("Path") = tvs.FileName
                    Row.Item("Description") = bi.Tooltip
                    Row.Item("Visable") = bi.Visible.ToString
                    cdb.Tables("Solution").Rows.Add(Row)
                Next
                Dim fs As FileStream = File.Open(PaneListFile(), FileMode.Create)
                Dim ds As Stream = New ICSharpCode.SharpZipLib.GZip.GZipOutputStream(fs)
                cdb.WriteXml(ds)
                ds.Close()
                fs.Close()
            End If
        Catch ex As Exception
            MessageBoxEx.Show("Unable to save QuickClick Library : " & ex.Message, "Save QuickClick Library", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the panes saved by SavePlugin. With no saved list (first run), or an empty one, the
    ''' default solution sets are loaded.
    ''' </summary>
    Friend Sub LoadPreviousPanes()
        Me.Cursor = Cursors.WaitCursor
        RaiseEvent eBeginUpdate()
        NavigationPane1.SuspendLayout()
        Try
            Dim cdb As DataSet = PSP.Components.CodeExpansion.Database.CreateSolutionsDatabase()
            Dim listfile As String = PaneListFile()
            If File.Exists(listfile) Then
                ' The whole table is read before any pane loads, because every LoadNewPane call
                ' ends in SavePlugin, which recreates this same file.
                Dim fs As FileStream = File.Open(listfile, FileMode.Open)
                Dim ds As Stream = New ICSharpCode.SharpZipLib.GZip.GZipInputStream(fs)
                cdb.ReadXml(ds)
                ds.Close()
                fs.Close()
            End If

            If cdb.Tables("Solution").Rows.Count = 0 Then
                LoadDefaultPanes()
            Else
                Dim missing As String = ""
                For Each Row As DataRow In cdb.Tables("Solution").Rows
                    Try
                        Dim nname As String = CStr(Row.Item("Name"))
                        Dim npath As String = CStr(Row.Item("Path"))
                        Dim bvisible As Boolean = Row.Item("Visable") Is DBNull.Value OrElse CBool(Row.Item("Visable"))
                        If File.Exists(npath) Then
                            LoadNewPane(npath, nname, nname & vbCrLf & npath, bvisible, False)
                        Else
                            missing &= npath & vbCrLf
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                Next
                If missing <> "" Then MessageBoxEx.Show("The previously loaded Solution Sets could not be found:" & vbCrLf & vbCrLf & missing, "Loading", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            For Each bi As ButtonItem In NavigationPane1.Items
                If bi.Visible Then
                    bi.Checked = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        NavigationPane1.ResumeLayout()
        NavigationPane1.RecalcLayout()
        RaiseEvent eEndUpdate()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Removes every pane (their files stay on disk) and loads the default solution sets again.
    ''' </summary>
    Public Sub RestoreDefaultPanels()
        NavigationPane1.SuspendLayout()
        Dim items As New List(Of BaseItem)
        For Each bi As BaseItem In NavigationPane1.Items
            items.Add(bi)
        Next
        For Each bi As BaseItem In items
            Dim tvs As TreeViewSelector = GetPane(bi)
            If tvs IsNot Nothing Then
                NavigationPane1.Controls.Remove(tvs.Parent)
                tvs.Parent.Dispose()
            End If
            NavigationPane1.Items.Remove(bi)
        Next
        GlobalVars._CurrentSolutionSet = Nothing
        LoadDefaultPanes()
        If NavigationPane1.Items.Count > 0 Then CType(NavigationPane1.Items(0), ButtonItem).Checked = True
        NavigationPane1.ResumeLayout()
        NavigationPane1.RecalcLayout()
        SavePlugin()
    End Sub

    ''' <summary>
    ''' Copies the solution sets shipped in the install folder into the library folder where they
    ''' are missing, then loads every set of the library folder.
    ''' </summary>
    Private Sub LoadDefaultPanes()
        Dim libdir As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.TreeDefinition)
        Dim installdir As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.TreeSchema)
        Try
            If Directory.Exists(installdir) AndAlso Path.GetFullPath(installdir).ToLower <> Path.GetFullPath(libdir).ToLower Then
                If Not Directory.Exists(libdir) Then Directory.CreateDirectory(libdir)
                For Each fi As FileInfo In New DirectoryInfo(installdir).GetFiles("*.*")
                    Dim target As String = Path.Combine(libdir, fi.Name)
                    If Not File.Exists(target) Then fi.CopyTo(target)
                Next
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        If Directory.Exists(libdir) Then
            For Each fi As FileInfo In New DirectoryInfo(libdir).GetFiles("*.xml")
                Dim title As String = Path.GetFileNameWithoutExtension(fi.FullName)
                LoadNewPane(fi.FullName, title, title & vbCrLf & fi.FullName, True, False)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads one solution set file as a new pane. bvisable sets the button's visibility and
    ''' bmessage allows the "already loaded" message. Errors are logged, not raised.
    ''' </summary>
    Friend Sub LoadNewPane(ByVal path As String, ByVal title As String, ByVal description As String, Optional ByVal bvisable As Boolean = True, Optional ByVal bmessage As Boolean = True)
        Try
            If Not File.Exists(path) Then
                MessageBoxEx.Show("File """ & path & """ does not exist.", "Loading Solution Set", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If FindPane(path) IsNot Nothing Then
                If bmessage Then MessageBoxEx.Show("The QuickClick Library '" & title & "' is already loaded.", "File Exists", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim tvs As TreeViewSelector = AddnewPane(title, description)
            tvs.Open(path)
            SetPaneTitle(tvs, path, bvisable)
            SavePlugin()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as LoadNewPane for the script API: a missing or already loaded file, and any
    ''' other error, reach the caller as exceptions.
    ''' </summary>
    Friend Sub LoadNewPaneAPI(ByVal path As String, ByVal title As String, ByVal description As String)
        If Not File.Exists(path) Then
            Throw New Exception("Error loading Solution Set """ & path & """ does not exist.")
        End If
        If FindPane(path) IsNot Nothing Then
            Throw New Exception("File Exists, The QuickClick Library '" & title & "' is already loaded.")
        End If
        Dim tvs As TreeViewSelector = AddnewPane(title, description)
        tvs.OpenAPI(path)
        SetPaneTitle(tvs, path, True)
        SavePlugin()
    End Sub

    ''' <summary>
    ''' Names the pane's button after the loaded set. A pane is read-only when its file has the
    ''' ReadOnly attribute, or in every pane when this is not the first instance.
    ''' </summary>
    Private Sub SetPaneTitle(ByVal tvs As TreeViewSelector, ByVal path As String, ByVal bvisable As Boolean)
        Dim bi As BaseItem = CType(tvs.Parent, NavigationPanePanel).ParentItem
        Dim entry As TreeEntry = TryCast(tvs.TreeView1.Tag, TreeEntry)
        Dim name As String = bi.Text
        Dim desc As String = name
        If entry IsNot Nothing AndAlso entry.Name <> "" Then
            name = entry.Name
            If entry.Description <> "" Then desc = entry.Description Else desc = name
        End If
        If (New FileInfo(path).Attributes And FileAttributes.ReadOnly) <> 0 Or Not firstInstance Then
            bi.Text = name & READ_ONLY_SUFFIX
            tvs.isReadOnly = True
        Else
            bi.Text = name
            tvs.isReadOnly = False
        End If
        bi.Tooltip = desc & vbCrLf & path
        bi.Visible = bvisable
        NavigationPane1.RecalcLayout()
    End Sub

    ''' <summary>
    ''' Creates a button and panel holding an empty library pane joined to the main window, inserts
    ''' it next to the selected button and selects it. Callers fill the pane afterwards.
    ''' </summary>
    Friend Function AddnewPane(ByVal title As String, Optional ByVal description As String = "") As TreeViewSelector
        NavigationPane1.SuspendLayout()
        If description = "" Then description = title
        ' The counter only grows, so "newButton" names stay unique for the life of this control.
        c += 1
        Dim bi As New ButtonItem
        bi.ButtonStyle = eButtonStyle.ImageAndText
        bi.Image = My.Resources.Folder16
        bi.Name = "newButton" & c
        bi.OptionGroup = "navBar"
        bi.Text = title
        bi.Tooltip = description

        Dim np As New NavigationPanePanel
        np.Dock = DockStyle.Fill
        np.ParentItem = bi

        Dim tvs As New TreeViewSelector
        tvs.Dock = DockStyle.Fill
        AddHandler tvs.ExecuteStatement, AddressOf Pane_ExecuteStatement
        AddHandler tvs.ExecuteStatementAndReturn, AddressOf Pane_ExecuteStatementAndReturn
        AddHandler tvs.QueryConsoleText, AddressOf Pane_QueryConsoleText
        AddHandler tvs.QueryScriptPath, AddressOf Pane_QueryScriptPath
        AddHandler tvs.Saved, AddressOf Pane_Saved
        AddHandler tvs.ExecuteAction, AddressOf Pane_ExecuteAction
        AddHandler tvs.LoadNewPane, AddressOf Pane_LoadNewPane
        AddHandler tvs.eEmailSetting, AddressOf Pane_eEmailSetting
        AddHandler tvs.eSetBreakHandler, AddressOf Pane_eSetBreakHandler

        np.Controls.Add(tvs)
        NavigationPane1.Controls.Add(np)

        Dim index As Integer = -1
        If NavigationPane1.SelectedPanel IsNot Nothing Then
            index = NavigationPane1.Items.IndexOf(NavigationPane1.SelectedPanel.ParentItem) + 1
        End If
        If index > 0 AndAlso index < NavigationPane1.Items.Count Then
            NavigationPane1.Items.Insert(index, bi)
        Else
            NavigationPane1.Items.Add(bi)
        End If
        bi.Checked = True

        NavigationPane1.ResumeLayout()
        NavigationPane1.RecalcLayout()
        GlobalVars._CurrentSolutionSet = tvs
        Return tvs
    End Function

    ''' <summary>
    ''' Checks the button whose text matches name once the read-only suffix is removed. It throws
    ''' when none matches.
    ''' </summary>
    Public Sub selectItem(ByVal name As String)
        Dim bfound As Boolean = False
        For Each i As ButtonItem In NavigationPane1.Items
            If i.Text.Replace(READ_ONLY_SUFFIX, "") = name Then
                bfound = True
                i.Checked = True
            End If
        Next
        If Not bfound Then
            Throw New Exception("Solution set not found")
        End If
    End Sub

    ''' <summary>
    ''' Saves the editor's script to the library. With no entry (nodeIndex -1 or no library path)
    ''' it is added to the selected pane; otherwise the entry it was opened from gets the editor's
    ''' text and its solution set is saved.
    ''' </summary>
    Friend Sub InsertScript(ByVal nodeIndex As Integer, ByVal QCPath As String, ByVal nodeFullPath As String, ByVal editor As UserControlEditorBase)
        If nodeIndex = -1 OrElse QCPath = "" Then
            Dim sel As TreeViewSelector = NavSelectedPanel()
            If sel Is Nothing Then
                MessageBoxEx.Show("No QuickClick Library Solution Set is available.", "Insert Script", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf sel.isReadOnly Then
                MessageBoxEx.Show("The solution you are trying to update to is marked as Read-Only. Updates are not allowed.", "Update Library", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                sel.AddCurrentScript()
            End If
            Exit Sub
        End If

        Dim tvs As TreeViewSelector = FindPane(QCPath)
        Dim node As TreeNode = Nothing
        If tvs IsNot Nothing Then node = FindNode(tvs.TreeView1.Nodes, nodeIndex, nodeFullPath)
        If node Is Nothing Then
            Throw New Exception("The library entry """ & nodeFullPath & """ could not be found in " & QCPath & ".")
        End If
        If tvs.isReadOnly Then
            MessageBoxEx.Show("The solution you are trying to update to is marked as Read-Only. Updates are not allowed.", "Update Library", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim entry As TreeEntry = CType(node.Tag, TreeEntry)
        entry.Content = editor.SyntaxEditorMain.Document.Text
        entry.Modified = Now
        tvs.Save()
    End Sub

    ''' <summary>
    ''' Adds the active editor's script to the selected pane under the given name. Errors reach
    ''' the API caller.
    ''' </summary>
    Friend Sub InsertScriptAPI(ByVal name As String)
        Dim sel As TreeViewSelector = NavSelectedPanel()
        If sel Is Nothing Then Throw New Exception("No QuickClick Library Solution Set is available.")
        If sel.isReadOnly Then Throw New Exception("The Solution Set is marked as Read-Only. Updates are not allowed.")
        sel.AddCurrentScriptAPI(name)
    End Sub

    ''' <summary>
    ''' Opens a library entry in an editor, as the entry's Edit command does. The entry is found by
    ''' its solution set path and node path (the recent-documents and reopen lists keep these).
    ''' </summary>
    Friend Sub openEmbedScript(ByVal nodeIndex As Integer, ByVal QCPath As String, ByVal nodeFullPath As String)
        Dim tvs As TreeViewSelector = FindPane(QCPath)
        Dim node As TreeNode = Nothing
        If tvs IsNot Nothing Then node = FindNode(tvs.TreeView1.Nodes, nodeIndex, nodeFullPath)
        If node Is Nothing Then
            MessageBoxEx.Show("The library entry """ & nodeFullPath & """ could not be found in the QuickClick Library.", "Open Script", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        tvs.TreeView1.SelectedNode = node
        tvs.ExecuteCurrentNode(TreeViewSelector.InsertMode.EditorInsert, False, True)
    End Sub

    ''' <summary>
    ''' Returns in code the script of the entry with the given GUID (a shortcut's target), or
    ''' leaves it unchanged when no loaded entry has that GUID. A script file entry gives the file's
    ''' text.
    ''' </summary>
    Friend Sub GetQuickClickCode(ByVal guid As Guid, ByRef code As String)
        For Each bi As ButtonItem In NavigationPane1.Items
            Dim tvs As TreeViewSelector = GetPane(bi)
            If tvs Is Nothing Then Continue For
            Dim entry As TreeEntry = FindEntry(tvs.TreeView1.Nodes, guid)
            If entry IsNot Nothing Then
                If entry.Type = TreeEntry.EntryType.Script Then
                    If File.Exists(entry.Content) Then code = File.ReadAllText(entry.Content)
                Else
                    code = entry.Content
                End If
                Exit Sub
            End If
        Next
    End Sub

    Private Function PaneListFile() As String
        Return Path.Combine(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Settings), PANE_LIST_FILE)
    End Function

    Private Function GetPane(ByVal bi As BaseItem) As TreeViewSelector
        For Each cc As Control In NavigationPane1.Controls
            Dim np As NavigationPanePanel = TryCast(cc, NavigationPanePanel)
            If np IsNot Nothing AndAlso np.ParentItem Is bi AndAlso np.Controls.Count > 0 Then
                Return TryCast(np.Controls(0), TreeViewSelector)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The pane whose solution set file is path, compared without regard to case.
    ''' </summary>
    Private Function FindPane(ByVal path As String) As TreeViewSelector
        For Each cc As Control In NavigationPane1.Controls
            If cc.Controls.Count > 0 AndAlso TypeOf cc.Controls(0) Is TreeViewSelector Then
                Dim tvs As TreeViewSelector = CType(cc.Controls(0), TreeViewSelector)
                Dim root As TreeEntry = TryCast(tvs.TreeView1.Tag, TreeEntry)
                If (root IsNot Nothing AndAlso String.Equals(root.Content, path, StringComparison.OrdinalIgnoreCase)) OrElse _
                   String.Equals(tvs.FileName, path, StringComparison.OrdinalIgnoreCase) Then
                    Return tvs
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The node at nodeFullPath; of several with that path, the one at position nodeIndex.
    ''' </summary>
    Private Function FindNode(ByVal nodes As TreeNodeCollection, ByVal nodeIndex As Integer, ByVal nodeFullPath As String) As TreeNode
        Dim found As New List(Of TreeNode)
        CollectNodes(nodes, nodeFullPath, found)
        For Each n As TreeNode In found
            If n.Index = nodeIndex Then Return n
        Next
        If found.Count > 0 Then Return found(0)
        Return Nothing
    End Function

    Private Sub CollectNodes(ByVal nodes As TreeNodeCollection, ByVal nodeFullPath As String, ByVal found As List(Of TreeNode))
        For Each n As TreeNode In nodes
            If n.FullPath = nodeFullPath Then found.Add(n)
            CollectNodes(n.Nodes, nodeFullPath, found)
        Next
    End Sub

    Private Function FindEntry(ByVal nodes As TreeNodeCollection, ByVal guid As Guid) As TreeEntry
        For Each n As TreeNode In nodes
            Dim entry As TreeEntry = TryCast(n.Tag, TreeEntry)
            If entry IsNot Nothing AndAlso entry.GUID = guid Then Return entry
            entry = FindEntry(n.Nodes, guid)
            If entry IsNot Nothing Then Return entry
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The selected pane becomes the current solution set, and its name is kept as the last opened
    ''' one.
    ''' </summary>
    Private Sub NavigationPane1_PanelChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.PanelChangingEventArgs) Handles NavigationPane1.PanelChanging
        Try
            GlobalVars._CurrentSolutionSet = TryCast(e.NewPanel.Controls.Item(0), TreeViewSelector)
            If e.NewPanel.ParentItem IsNot Nothing Then
                GlobalVars._lastqcAccessed = e.NewPanel.ParentItem.Text.Replace(READ_ONLY_SUFFIX, "")
                UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.LastQCOpened, GlobalVars._lastqcAccessed)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    Private Sub Pane_ExecuteStatement(ByVal code As String, ByVal silent As Boolean, ByVal type As TreeEntry.EntryType, ByVal mode As TreeViewSelector.InsertMode, ByVal language As String, ByVal nodeIndex As Integer, ByVal QCPath As String, ByVal nodeFullPath As String)
        GlobalVars._mainapp.ExecuteStatement(code, silent, type, mode, language, nodeIndex, QCPath, nodeFullPath)
    End Sub

    Private Sub Pane_ExecuteStatementAndReturn(ByVal code As String, ByVal silent As Boolean, ByVal type As TreeEntry.EntryType, ByVal mode As TreeViewSelector.InsertMode, ByVal language As String, ByVal nodeIndex As Integer, ByVal QCPath As String, ByVal nodeFullPath As String)
        GlobalVars._mainapp.ExecuteStatementAndReturn(code, silent, type, mode, language, nodeIndex, QCPath, nodeFullPath)
    End Sub

    Private Sub Pane_QueryConsoleText(ByRef code As String)
        GlobalVars._mainapp.GetConsoleText(code)
    End Sub

    Private Sub Pane_QueryScriptPath(ByRef Editor As UserControlEditorBase, ByRef path As String, ByRef code As String, ByVal getcode As Boolean)
        GlobalVars._mainapp.GetScriptPath(path, code, getcode)
    End Sub

    ''' <summary>
    ''' A pane saved under a new path changes the pane list.
    ''' </summary>
    Private Sub Pane_Saved(ByVal path As String)
        SavePlugin()
    End Sub

    ''' <summary>
    ''' Action 3 (the pane's help button) asks the host to show the library's help page.
    ''' </summary>
    Private Sub Pane_ExecuteAction(ByVal action As Integer)
        Select Case action
            Case 3
                RaiseEvent eUpdateStatus("ShowHelpPage", "PSP/PowerShellPlus Professional Edition/Managing PowerShellPlus/Using Tool Windows/QuickClick Library/QuickClickLibrary.htm")
        End Select
    End Sub

    ''' <summary>
    ''' A solution set file dropped on a pane is loaded as a pane of its own.
    ''' </summary>
    Private Sub Pane_LoadNewPane(ByVal path As String)
        Dim title As String = IO.Path.GetFileNameWithoutExtension(path)
        LoadNewPane(path, title, title & vbCrLf & path)
    End Sub

    Private Sub Pane_eEmailSetting()
        RaiseEvent eUpdateStatus("ShowPSSettings", 6)
    End Sub

    Private Sub Pane_eSetBreakHandler()
        GlobalVars._mainapp.resetBreakHandler()
    End Sub

End Class
