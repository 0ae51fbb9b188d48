' A find-and-replace dialog with three tabs: find in the current editor view, replace, and list
' every match across documents or files in the main window's find-results panel. Each action first
' copies the controls into the shared FindReplaceOptions object through
' UpdateFindReplaceOptionsFromUI, then passes that object to the editor's find/replace engine.
' Single finds and replaces run on the editor given to the form. Searches over several documents
' or a folder copy or load each one into a temporary SyntaxEditor and run FindAll there. The three
' find boxes mirror each other's text, three history lists feed the drop-downs, and closing only
' hides the form, so options and history last between uses.
Imports System.IO
Imports System.ComponentModel
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Products.SyntaxEditor
Imports TracerX
Imports DevComponents.DotNetBar
Imports ActiproSoftware.WinUICore

Namespace Components.Editor.EditorBaseControl
''' <summary>
''' The tab logic keys on the captions "Find", "Replace" and "Find in Files". Renaming a caption
''' stops the Select Case branches for option reading, history, focus and menu placement from
''' matching, and those steps are then skipped.
''' </summary>
Public Class FindReplaceForm2
    ''' <summary>
    ''' _options is the object the caller passed in, changed in place by every action, so the caller
    ''' sees the last settings used. _syntaxEditor may be Nothing; each single-editor action checks
    ''' for that and then does nothing.
    ''' </summary>
    Private _options As FindReplaceOptions, _syntaxEditor As SyntaxEditor
    ''' <summary>
    ''' Search history, newest first, with no exact duplicates. UpdateCombos fills it, and it is
    ''' copied into all three find drop-downs. OnClosing hides the form rather than closing it, so
    ''' the history lasts as long as the form instance.
    ''' </summary>
    Private searchlist As New List(Of String)
    ''' <summary>
    ''' Replace history, newest first, shown only in cbReplace1.
    ''' </summary>
    Private replacelist As New List(Of String)
    ''' <summary>
    ''' Start-folder history for Find in Files, shown in txtStartPath.
    ''' </summary>
    Private pathlist As New List(Of String)

    ''' <summary>Occurs when there is a status change.</summary>
    <Category("Action"), Description("Occurs when there is a status change.")> _
    Public Event StatusChanged As FindReplaceStatusChangeEventHandler

    ''' <summary>
    ''' options must not be Nothing, but syntaxEditor may be. startup picks the tab shown first. The
    ''' drop-down items must be added before UpdateUIFromFindReplaceOptions runs, because that
    ''' method sets searchTypeDropDownList.SelectedIndex.
    ''' </summary>
    Public Sub New(ByVal syntaxEditor As SyntaxEditor, ByVal options As FindReplaceOptions, ByVal startup As UserControlEditorBase.FindReplaceStartup)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Verify the options are not null
        If options Is Nothing Then Throw New ArgumentNullException("options")

        ' Save the passed items
        Me._syntaxEditor = syntaxEditor
        Me._options = options

        ' Any other startup value leaves the designer's default tab selected. OnActivated can
        ' still change the selection when no editors are open.
        Select Case startup
            Case UserControlEditorBase.FindReplaceStartup.Find
                tabControl.SelectedTab = tabFind
            Case UserControlEditorBase.FindReplaceStartup.Replace
                tabControl.SelectedTab = tabReplace
            Case UserControlEditorBase.FindReplaceStartup.FindInFiles
                tabControl.SelectedTab = tabFindInFiles
        End Select

        ' Initialize the search types
        searchTypeDropDownList.Items.AddRange(New Object() { _
         AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_SearchTypeDropDownList_Item_RegularExpressions"), _
         AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_SearchTypeDropDownList_Item_Wildcards")})
        ' Index 0 means regular expressions and 1 means wildcards. UpdateFindReplaceOptionsFromUI,
        ' UpdateUIFromFindReplaceOptions and findInsertButton_Click all depend on this order.
        searchTypeDropDownList.SelectedIndex = 0

        ' Update the user interface from the current options
        UpdateUIFromFindReplaceOptions()

    End Sub

    ''' <summary>
    ''' Picks a start folder for Find in Files. The choice is written to txtStartPath only when the
    ''' dialog returns OK.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        'You can specify more description text and even set a starting                  
        'folder path here, if desired                     
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
        FolderBrowserDialog1.Description = "Select a starting directory for Find in Files."
        FolderBrowserDialog1.ShowNewFolderButton = False
        ' The current path becomes the dialog's starting folder only when it is non-blank and
        ' GlobalData.TestPathPermission returns more than 0; otherwise the dialog opens with no
        ' folder preselected. VB's And evaluates both sides, so TestPathPermission is called even
        ' for a blank path.
        If txtStartPath.Text.Trim <> "" And GlobalData.TestPathPermission(txtStartPath.Text.Trim) > 0 Then
            FolderBrowserDialog1.SelectedPath = txtStartPath.Text.Trim
        Else
            FolderBrowserDialog1.SelectedPath = ""
        End If

        Dim dlgResult As DialogResult = FolderBrowserDialog1.ShowDialog()
        If dlgResult = Windows.Forms.DialogResult.OK Then
            ' Assigning the text raises txtStartPath_TextChanged, which decides again whether Find
            ' All can be enabled.
            txtStartPath.Text = FolderBrowserDialog1.SelectedPath
            If txtStartPath.Text.Length > 0 Then
                ' Only a result of 0 produces a message. Every other result is accepted silently,
                ' and the path stays in the box either way.
                Select Case GlobalData.TestPathPermission(txtStartPath.Text)
                    Case 0
                        MessageBoxEx.Show(Me, "Directory does not exist.", "Find in Files", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case 1
                    Case 2
                    Case Else
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches only the active editor, but through the same list-based path as the all-documents
    ''' search. The document's name is collected, and FindInOpenFiles lists every match in the
    ''' find-results panel.
    ''' </summary>
    Private Sub cmdFindInCurrentDoc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFindInCurrentDoc.Click
        Dim UserControlEditor As UserControlEditorBase = Nothing
        Dim files As New List(Of String)
        Try
            UpdateFindReplaceOptionsFromUI()
            If Not Me.SyntaxEditor Is Nothing Then
                ' The name comes from the main window's active editor, not from Me.SyntaxEditor,
                ' which is only checked for Nothing. An unsaved document has an empty Filename, so
                ' the selected dock tab's caption is used as its name.
                Dim cFile As String = GlobalVars._mainapp._ActiveEditor.SyntaxEditorMain.Document.Filename
                If cFile = "" Then
                    cFile = GlobalVars._mainapp._activeBar.SelectedDockContainerItem.Text
                End If
                files.Add(cFile)
                ' FindInOpenFiles hides this form when it finishes, whether or not anything
                ' matched.
                FindInOpenFiles(files)
            End If
        Catch exc As Exception
            MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Error_Message") + vbCrLf + exc.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <inheritdoc/>
    Private Sub findButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles findButton2.Click, findButton1.Click

        ' if searchType or match case are checked dont update the combos
        If searchTypeCheckBox.Checked Or matchCaseCheckBox.Checked Then
        Else
            ' In regular-expression or match-case mode the find drop-downs are kept as a single
            ' blank item with autocomplete off, so the history is not loaded into them from here.
            UpdateCombos()
        End If
        ' DoTheFind reads the controls into Options itself, so no separate update is needed first.
        DoTheFind()

    End Sub


    ''' <inheritdoc/>
    Private Sub cmdReplace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles replaceButton.Click

        Try

            ' Update the options object from the user interface
            UpdateFindReplaceOptionsFromUI()

            ' With no editor attached, the click is ignored without a message.
            If Not Me.SyntaxEditor Is Nothing Then

                ' Fire the initial status changed event
                Me.OnStatusChanged(New FindReplaceStatusChangeEventArgs(FindReplaceStatusChangeType.Replace, Me.Options))

                ' Replace and get the result set
                Dim resultSet As FindReplaceResultSet = Me.SyntaxEditor.SelectedView.FindReplace.Replace(Me.Options)

                ' See if we have gone pas the end of the document
                '  (research would occur while they search dialog is open)
                If resultSet.PastDocumentEnd Then
                    ' This event is raised whatever the result count, so it can come with a match
                    ' or with one of the messages below.
                    Me.OnStatusChanged(New FindReplaceStatusChangeEventArgs(FindReplaceStatusChangeType.PastDocumentEnd, Me.Options))
                End If

                ' Check if not found
                If resultSet.Count = 0 Then

                    ' Check if we've gone past the search start offset, it's different wrapping case)
                    If resultSet.PastSearchStartOffset Then
                        ' Two messages separate a search that wrapped back past its starting point
                        ' from a plain miss.
                        MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_PastSearchStartOffset_Message"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_NotFound_Message"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If

            End If

        Catch exc As Exception
            MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Error_Message") + vbCrLf + exc.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <inheritdoc/>
    Private Sub cmdReplaceAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReplaceAll.Click

        ' Unlike the single Replace, ReplaceAll raises no StatusChanged events and reports the
        ' count directly.
        Try

            ' Update the options object from the user interface
            UpdateFindReplaceOptionsFromUI()

            ' Check if there is a syntax editor set
            If Not Me.SyntaxEditor Is Nothing Then

                ' Replace and get the result set
                Dim resultSet As FindReplaceResultSet = Me.SyntaxEditor.SelectedView.FindReplace.ReplaceAll(Me.Options)

                ' Check if not found
                If resultSet.Count = 0 Then
                    MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_NotFound_Message"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' The count is placed before the resource text; for example, 3 replacements
                    ' show "3 " followed by the occurrences-replaced message.
                    MessageBoxEx.Show(Me, resultSet.Count & " " & AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_OccurrencesReplaced_Message"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch exc As Exception
            MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Error_Message") + vbCrLf + exc.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <inheritdoc/>
    Private Sub searchTypeCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles searchTypeCheckBox.CheckedChanged

        ' Handle the insert button enabling
        findInsertButton1.Enabled = searchTypeCheckBox.Checked
        ' All three insert buttons follow the same checkbox, so pattern tokens can be inserted
        ' from any tab.
        findInsertButton2.Enabled = searchTypeCheckBox.Checked
        findInsertButton3.Enabled = searchTypeCheckBox.Checked

        ' Handle the search-type drop-down-list
        searchTypeDropDownList.Enabled = searchTypeCheckBox.Checked

        ' Either option switches the find boxes out of history mode. The history lists are not
        ' changed, so unchecking both options restores them in the Else branch.
        If searchTypeCheckBox.Checked Or matchCaseCheckBox.Checked Then
            cbFind1.AutoCompleteMode = AutoCompleteMode.None
            cbFind2.AutoCompleteMode = AutoCompleteMode.None
            cbFind3.AutoCompleteMode = AutoCompleteMode.None
            cbFind1.AutoCompleteSource = AutoCompleteSource.None
            cbFind2.AutoCompleteSource = AutoCompleteSource.None
            cbFind3.AutoCompleteSource = AutoCompleteSource.None
            ' Each find box is reset to one blank item, which hides the history while it stays
            ' stored in searchlist.
            cbFind1.Items.Clear()
            cbFind1.Items.Add("")
            cbFind2.Items.Clear()
            cbFind2.Items.Add("")
            cbFind3.Items.Clear()
            cbFind3.Items.Add("")
        Else
            cbFind1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cbFind2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cbFind3.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cbFind1.AutoCompleteSource = AutoCompleteSource.ListItems
            cbFind2.AutoCompleteSource = AutoCompleteSource.ListItems
            cbFind3.AutoCompleteSource = AutoCompleteSource.ListItems
            cbFind1.Items.Clear()
            cbFind1.Items.AddRange(searchlist.ToArray)
            cbFind2.Items.Clear()
            cbFind2.Items.AddRange(searchlist.ToArray)
            cbFind3.Items.Clear()
            cbFind3.Items.AddRange(searchlist.ToArray)
            ' Restoring history also refills the replace and start-path boxes, which the Checked
            ' branch leaves as they are.
            cbReplace1.Items.Clear()
            cbReplace1.Items.AddRange(replacelist.ToArray)
            txtStartPath.Items.Clear()
            txtStartPath.Items.AddRange(pathlist.ToArray)
        End If

    End Sub

    ''' <inheritdoc/>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        ' Close the form
        Me.Close()

    End Sub

    ''' <summary>
    ''' Replaces in every editor docked in BarMainApp. It works on each document rather than on a
    ''' view and reports one total.
    ''' </summary>
    Private Sub cmdReplaceInAllOpenDocs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdReplaceInAllOpenDocs.Click
        Dim UserControlEditor As UserControlEditorBase
        Try

            ' Update the options object from the user interface
            UpdateFindReplaceOptionsFromUI()

            ' Check if there is a syntax editor set
            If Not Me.SyntaxEditor Is Nothing Then
                Dim count As Integer = 0
                ' Each dock item must host a Panel. Any other control type makes DirectCast throw;
                ' that is caught below and shown as an error, after the documents already
                ' processed have been changed.
                For Each dockItem As DockContainerItem In GlobalVars._mainapp.BarMainApp.Items
                    Dim panel As Panel = DirectCast(dockItem.Control, Panel)
                    If panel.Controls.Count > 0 Then
                        ' Only the panel's first child is examined. TryCast gives Nothing for
                        ' anything that is not an editor, so such tabs are skipped.
                        UserControlEditor = TryCast(panel.Controls(0), UserControlEditorBase)
                    Else
                        UserControlEditor = Nothing
                    End If
                    If Not UserControlEditor Is Nothing Then
                        Dim resultSet As FindReplaceResultSet = UserControlEditor.SyntaxEditorMain.Document.FindReplace.ReplaceAll(Me.Options)

                        ' Counts are summed across documents; for example, 2 replacements in one
                        ' file and 5 in another report 7.
                        count += resultSet.Count
                    End If
                Next
                ' Check if not found
                If count = 0 Then
                    MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_NotFound_Message"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBoxEx.Show(Me, count & " " & AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_OccurrencesReplaced_Message"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch exc As Exception
            MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Error_Message") + vbCrLf + exc.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Collects a name for every open editor in BarMainApp and passes the list to FindInOpenFiles.
    ''' </summary>
    Private Sub cmdFindInAllOpenedDocs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFindInAllOpenedDocs.Click
        Dim UserControlEditor As UserControlEditorBase
        Dim files As New List(Of String)
        Try
            UpdateFindReplaceOptionsFromUI()
            If Not Me.SyntaxEditor Is Nothing Then
                For Each dockItem As DockContainerItem In GlobalVars._mainapp.BarMainApp.Items
                    Dim panel As Panel = DirectCast(dockItem.Control, Panel)
                    If panel.Controls.Count > 0 Then
                        UserControlEditor = TryCast(panel.Controls(0), UserControlEditorBase)
                    Else
                        UserControlEditor = Nothing
                    End If
                    If Not UserControlEditor Is Nothing Then
                        Dim cFile As String = UserControlEditor.SyntaxEditorMain.Document.Filename
                        ' Unsaved documents fall back to dockItem.ToString. FindInOpenFiles uses
                        ' the same fallback when matching names back to editors, so the two agree.
                        If cFile = "" Then
                            cFile = dockItem.ToString
                        End If
                        files.Add(cFile)
                    End If
                Next
            End If
            ' With no editors open, the form stays visible and nothing is searched.
            If files.Count > 0 Then
                FindInOpenFiles(files)
            End If
        Catch exc As Exception
            MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Error_Message") + vbCrLf + exc.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FindReplaceForm2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F3 repeats the find only when the Replace tab's Find button is enabled, which
        ' cbFind2_TextChanged ties to a non-empty find text. The mirrored boxes keep cbFind2 in
        ' step with the other tabs.
        Select Case e.KeyCode
            Case Keys.F3 ' Find Next
                If findButton2.Enabled Then
                    UpdateCombos()
                    DoTheFind()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Updates the find replace options from the user interface.
    ''' </summary>
    Private Sub UpdateFindReplaceOptionsFromUI()
        ' The find text is read from whichever tab is showing, though the TextChanged handlers
        ' normally keep all three boxes equal. A caption that matches none of the cases leaves
        ' FindText unchanged.
        Select Case tabControl.SelectedTab.Text
            Case "Find"
                Me.Options.FindText = cbFind1.Text
            Case "Replace"
                Me.Options.FindText = cbFind2.Text
            Case "Find in Files"
                Me.Options.FindText = cbFind3.Text
        End Select

        ' The replace text and the check boxes are copied on every tab, so a plain find also
        ' carries the Replace tab's text and the shared options.
        Me.Options.ReplaceText = cbReplace1.Text
        Me.Options.MatchCase = matchCaseCheckBox.Checked
        Me.Options.MatchWholeWord = matchWholeWordCheckBox.Checked
        Me.Options.SearchHiddenText = searchHiddenTextCheckBox.Checked
        Me.Options.SearchInSelection = searchInSelectionCheckBox.Checked
        Me.Options.SearchUp = searchUpCheckBox.Checked
        ' An unchecked pattern box gives Normal. A checked box gives RegularExpression at index 0
        ' and Wildcard at index 1; for example, checked with index 1 gives Wildcard. IIf returns
        ' Object, hence the CType back to the enum.
        Me.Options.SearchType = CType(IIf(Not searchTypeCheckBox.Checked, FindReplaceSearchType.Normal, IIf(searchTypeDropDownList.SelectedIndex = 0, FindReplaceSearchType.RegularExpression, FindReplaceSearchType.Wildcard)), FindReplaceSearchType)
    End Sub

    ''' <summary>
    ''' Updates the user interface from the find replace options.
    ''' </summary>
    Private Sub UpdateUIFromFindReplaceOptions()

        ' Only cbFind2 is set here; its TextChanged handler copies the text into cbFind1 and
        ' cbFind3.
        cbFind2.Text = Me.Options.FindText
        cbReplace1.Text = Me.Options.ReplaceText
        matchCaseCheckBox.Checked = Me.Options.MatchCase
        matchWholeWordCheckBox.Checked = Me.Options.MatchWholeWord
        searchUpCheckBox.Checked = Me.Options.SearchUp
        searchHiddenTextCheckBox.Checked = Me.Options.SearchHiddenText
        searchInSelectionCheckBox.Checked = Me.Options.SearchInSelection
        ' The checkbox is set before the drop-down index. Its CheckedChanged handler enables the
        ' drop-down and resets the find-box items.
        searchTypeCheckBox.Checked = (Me.Options.SearchType <> FindReplaceSearchType.Normal)
        ' Normal and RegularExpression both select index 0, so turning the pattern box on after a
        ' Normal search starts with regular expressions.
        searchTypeDropDownList.SelectedIndex = CInt(IIf(Me.Options.SearchType <> FindReplaceSearchType.Wildcard, 0, 1))

    End Sub

    Private Sub txtStartPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartPath.TextChanged
        UpdateFindAllButton()
    End Sub

    ''' <summary>
    ''' Searches files on disk. It lists the files under the start folder, loads each into a hidden
    ''' SyntaxEditor, and writes one find-results row per match. It checks the results panel's
    ''' Cancelled flag between files and between matches. It ends by showing the results panel and
    ''' hiding this form, even after an error.
    ''' </summary>
    Private Sub cmdFindAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFindAll.Click
        Dim lineNumber As String = ""
        Dim matchFiles() As String = Nothing
        Dim searchwhat As String = ""
        Dim File As String = ""
        Dim matches As Integer = 0
        Dim str As String = ""
        Dim occurance As Integer = 0
        Dim first As Boolean = False
        Try
            UpdateCombos()
            UpdateFindReplaceOptionsFromUI()
            ' The temporary editor is disposed by Using. Its document is reloaded for every file,
            ' so results from different files never mix.
            Using se As New SyntaxEditor()
            If Not se Is Nothing Then
                ' The text is trimmed, so spaces around a pasted path do not stop it from
                ' resolving.
                If Directory.Exists(txtStartPath.Text.Trim) = False Then
                    Throw New ArgumentException("Directory does not exist.")
                Else
                    ' get the files to search
                    matchFiles = GetMatchingFiles(txtStartPath.Text.Trim)
                    ' turn on stop button
                    GlobalVars._mainapp.UserControlFindResults1.ButtonItemStop.Enabled = True
                    ' Cancelled is reset before the loops, so a stop left over from an earlier
                    ' search does not end this one at once.
                    GlobalVars._mainapp.UserControlFindResults1.Cancelled = False
                End If
                ' The header row records the query, for example " Find all 'Dim', Subfolders,
                ' Filters = *.vb".
                searchwhat = " Find all '" + cbFind3.Text.Trim + "'"
                If chkInAllSubfolders.Checked Then searchwhat = searchwhat + ", Subfolders"
                If Not cbFilters.Text = "" Then searchwhat = searchwhat + ", Filters = " + cbFilters.Text
                str = ""
                'clear list view
                With GlobalVars._mainapp.UserControlFindResults1.lstFindResults
                    .Items.Clear()
                    ' Layout is suspended while rows are added and resumed after the summary row.
                    .SuspendLayout()
                    .Items.Add(searchwhat)
                    ' Match everyting and use RE's to match extension if wildcards are not supported by GetMatchingFiles()
                    If cbFilters.Text = "*.*" Then
                        ' With the filter "*.*", only these extensions are searched. BinarySearch
                        ' needs the array in sorted order, so a new extension must go in its
                        ' sorted place or lookups can miss it. An empty filter box is not "*.*",
                        ' so it takes the Else branch and searches every listed file.
                        Dim extlist As String() = {".bat", ".cmd", ".cs", ".htm", ".ps1", ".ps1xml", ".psd1", ".psm1", ".snippet", ".sql", ".txt", ".vb", ".vbs", ".xml"}
                        Dim extensions As New List(Of String)(extlist)
                        For Each File In matchFiles
                            ' DoEvents lets the results panel handle a Stop click, which sets
                            ' Cancelled, while this loop runs on the UI thread.
                            Application.DoEvents()
                            ' The extension is lowercased before the lookup, so "Main.VB" matches
                            ' ".vb".
                            If extensions.BinarySearch(Path.GetExtension(File).ToLower) >= 0 Then
                                ' Exit For in the inner match loop leaves only that loop. This
                                ' check is what stops the file loop, at the next file.
                                If GlobalVars._mainapp.UserControlFindResults1.Cancelled Then Exit For
                                LabelXFilename.Text = File
                                ' Each file is read with the encoding GlobalData.DetectEncoding
                                ' reports for it, replacing the previous file's text.
                                se.Document.LoadFile(File, GlobalData.DetectEncoding(File))
                                Dim resultset As ActiproSoftware.SyntaxEditor.FindReplaceResultSet = se.Document.FindReplace.FindAll(Options)
                                If resultset.Count > 0 Then
                                    For Each fr As ActiproSoftware.SyntaxEditor.FindReplaceResult In resultset
                                        Application.DoEvents()
                                        If GlobalVars._mainapp.UserControlFindResults1.Cancelled Then Exit For
                                        ' Offsets are converted to a zero-based line and shown
                                        ' one-based: a match in Lines(4) appears as "(5)", and
                                        ' FindResultItem.Line is 5.
                                        Dim pos As DocumentPosition = se.Document.OffsetToPosition(fr.StartOffset)
                                        Dim l As DocumentLine = se.Document.Lines(pos.Line)
                                        Dim ls As String = l.Text()
                                        ' The row text is three spaces, the path, the one-based
                                        ' line in parentheses, a colon and the whole line's text.
                                        ' Two matches on one line produce two rows.
                                        Dim item As New ListViewItem(New String() {"   " + File + "(" + (pos.Line + 1).ToString() + "):" + ls})
                                        Dim fi As FindResultItem = New FindResultItem()
                                        fi.FileName = File
                                        fi.Line = pos.Line + 1
                                        fi.StartOffset = fr.StartOffset
                                        fi.EndOffset = fr.EndOffset
                                        ' SavedFile marks a result read from disk; FindInOpenFiles
                                        ' tags its rows OpenFile instead. The row's Tag carries
                                        ' the path and offsets for the results panel.
                                        fi.Type = FindResultItem.ResultType.SavedFile
                                        item.Tag = fi
                                        .Items.Add(item)
                                        matches = matches + 1
                                    Next fr
                                End If
                            End If
                        Next
                    Else
                        ' For any other filter, GetMatchingFiles has already applied the pattern,
                        ' so every listed file is searched.
                        For Each File In matchFiles
                            Application.DoEvents()
                            If GlobalVars._mainapp.UserControlFindResults1.Cancelled Then Exit For
                            LabelXFilename.Text = File
                            se.Document.LoadFile(File, GlobalData.DetectEncoding(File))
                            Dim resultset As ActiproSoftware.SyntaxEditor.FindReplaceResultSet = se.Document.FindReplace.FindAll(Options)
                            If resultset.Count > 0 Then
                                For Each fr As ActiproSoftware.SyntaxEditor.FindReplaceResult In resultset
                                    Application.DoEvents()
                                    If GlobalVars._mainapp.UserControlFindResults1.Cancelled Then Exit For
                                    Dim pos As DocumentPosition = se.Document.OffsetToPosition(fr.StartOffset)
                                    Dim l As DocumentLine = se.Document.Lines(pos.Line)
                                    Dim ls As String = l.Text()
                                    Dim item As New ListViewItem(New String() {"   " + File + "(" + (pos.Line + 1).ToString() + "):" + ls})
                                    Dim fi As FindResultItem = New FindResultItem()
                                    fi.FileName = File
                                    fi.Line = pos.Line + 1
                                    fi.StartOffset = fr.StartOffset
                                    fi.EndOffset = fr.EndOffset
                                    fi.Type = FindResultItem.ResultType.SavedFile
                                    item.Tag = fi
                                    .Items.Add(item)
                                    matches = matches + 1
                                Next fr
                            End If
                        Next
                    End If
                    ' "Matching Lines" is the number of match rows, not the number of distinct
                    ' lines.
                    str = "   Matching Lines: " + matches.ToString
                    .Items.Add(str)
                    ' The single column is sized to the list's width minus 4 pixels.
                    .Columns(0).Width = .Width - 4
                    .Refresh()
                    .ResumeLayout()
                    ' The list always holds the header and summary rows, so more than 2 items
                    ' means at least one match.
                    If .Items.Count > 2 Then
                        GlobalVars._mainapp.UserControlFindResults1.ButtonItemClearAll.Enabled = True
                    Else
                        GlobalVars._mainapp.UserControlFindResults1.ButtonItemClearAll.Enabled = False
                    End If
                End With
                ' These resets are inside the Try, so they run only when the search completes
                ' without an exception.
                GlobalVars._mainapp.UserControlFindResults1.ButtonItemStop.Enabled = False
                LabelXFilename.Text = ""
            End If
            End Using
        Catch exc As Exception
            CLog.WriteLog("Error :" + exc.Message + vbCrLf + exc.Source + vbCrLf + exc.StackTrace)
            MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Error_Message") + vbCrLf + exc.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' These run after the Try, so the results panel is shown and the form hidden even when the
        ' search failed.
        GlobalVars._mainapp.ButtonItemFindResultsView.Checked = True
        GlobalVars._mainapp.ToggleBar(GlobalVars._mainapp.UserControlFindResults1, GlobalVars._mainapp.ButtonItemFindResultsView.Checked)
        ' OnClosing cancels the close, so this only hides the form.
        Me.Close()
    End Sub

    ' FindInOpenFiles - Find in open files specified in files.
    Private Sub FindInOpenFiles(ByVal files As List(Of String))
        ' Searches open documents by name. Each name is matched against the tabs of the main
        ' window's active bar, the matching editor's current text is copied into a hidden
        ' SyntaxEditor, and FindAll runs on that copy. Results go to the same find-results panel
        ' as folder searches, tagged OpenFile.
        Dim lineNumber As String = ""
        Dim file As String = ""
        Dim matchedfile As String = ""
        Dim searchWhat As String = ""
        Dim matches As Integer = 0
        Dim str As String = ""
        Dim occurance As Integer = 0
        Dim first As Boolean = False
        Try
            UpdateCombos()
            UpdateFindReplaceOptionsFromUI()
            ' Searching a copy of the text leaves the open editors' selections and carets as they
            ' were.
            Using se As New SyntaxEditor()
            If Not se Is Nothing Then
                ' turn on stop button
                GlobalVars._mainapp.UserControlFindResults1.ButtonItemStop.Enabled = True
                GlobalVars._mainapp.UserControlFindResults1.Cancelled = False
                ' The header uses cbFind1, which mirrors the other find boxes.
                searchWhat = " Find all '" + cbFind1.Text.Trim + "'"
                str = ""
                'clear list view
                With GlobalVars._mainapp.UserControlFindResults1.lstFindResults
                    .Items.Clear()
                    .SuspendLayout()
                    .Items.Add(searchWhat)
                    For Each file In files
                        Application.DoEvents()
                        If GlobalVars._mainapp.UserControlFindResults1.Cancelled Then Exit For
                        LabelXFilename.Text = file
                        ' A name matches an editor's Filename, or the tab's ToString for an
                        ' unsaved document; these are the same keys the callers collect. The loop
                        ' stops at the first match, so two tabs with the same name resolve to the
                        ' first one.
                        For Each bi As BaseItem In GlobalVars._mainapp._activeBar.Items
                            If TryCast(bi, DockContainerItem).Control.Controls.Count > 0 Then
                                If TypeOf TryCast(bi, DockContainerItem).Control.Controls(0) Is UserControlEditorBase Then
                                    Dim uctrl As UserControlEditorBase = DirectCast(TryCast(bi, DockContainerItem).Control.Controls(0), UserControlEditorBase)
                                    matchedfile = uctrl.SyntaxEditorMain.Document.Filename
                                    If matchedfile = "" Then matchedfile = bi.ToString
                                    If file = matchedfile Then
                                        se.Document.Text = uctrl.SyntaxEditorMain.Document.Text
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        ' FindAll runs over the whole copied text with the current Options.
                        Dim resultset As ActiproSoftware.SyntaxEditor.FindReplaceResultSet = se.Document.FindReplace.FindAll(Options)
                        If resultset.Count > 0 Then
                            For Each fr As ActiproSoftware.SyntaxEditor.FindReplaceResult In resultset
                                Application.DoEvents()
                                If GlobalVars._mainapp.UserControlFindResults1.Cancelled Then Exit For
                                Dim pos As DocumentPosition = se.Document.OffsetToPosition(fr.StartOffset)
                                Dim l As DocumentLine = se.Document.Lines(pos.Line)
                                Dim ls As String = l.Text()
                                Dim item As New ListViewItem(New String() {"   " + file + "(" + (pos.Line + 1).ToString() + "):" + ls})
                                Dim fi As FindResultItem = New FindResultItem()
                                fi.FileName = file
                                fi.Line = pos.Line + 1
                                fi.StartOffset = fr.StartOffset
                                fi.EndOffset = fr.EndOffset
                                ' OpenFile separates these rows from the SavedFile rows of a
                                ' folder search.
                                fi.Type = FindResultItem.ResultType.OpenFile
                                item.Tag = fi
                                .Items.Add(item)
                                matches = matches + 1
                            Next fr
                        End If
                    Next
                    ' As in cmdFindAll_Click, the total counts match rows.
                    str = "   Matching Lines: " + matches.ToString
                    .Items.Add(str)
                    .Columns(0).Width = .Width - 4
                    .Refresh()
                    .ResumeLayout()
                    ' The header and summary are always present, so more than 2 items means a
                    ' match was listed.
                    If .Items.Count > 2 Then
                        GlobalVars._mainapp.UserControlFindResults1.ButtonItemClearAll.Enabled = True
                    Else
                        GlobalVars._mainapp.UserControlFindResults1.ButtonItemClearAll.Enabled = False
                    End If
                End With
                GlobalVars._mainapp.UserControlFindResults1.ButtonItemStop.Enabled = False
                LabelXFilename.Text = ""
            End If
            End Using
        Catch exc As Exception
            CLog.WriteLog("Error :" + exc.Message + vbCrLf + exc.Source + vbCrLf + exc.StackTrace)
            MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Error_Message") + vbCrLf + exc.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Runs after the Try for every caller, so even a failed search shows the results panel and
        ' hides the form.
        GlobalVars._mainapp.ButtonItemFindResultsView.Checked = True
        GlobalVars._mainapp.ToggleBar(GlobalVars._mainapp.UserControlFindResults1, GlobalVars._mainapp.ButtonItemFindResultsView.Checked)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lists the files to search under path, using the filter box and the sub-folder check box. An
    ''' empty filter becomes "*.*". An access error is logged and shown to the user, and the
    ''' result is Nothing. Any other error is logged and thrown again.
    ''' </summary>
    Private Function GetMatchingFiles(ByVal path As String) As String()
        ' Stays Nothing when the access error is caught.
        Dim result As String() = Nothing
        Dim str As String = ""
        Application.DoEvents()
        Try
            str = cbFilters.Text
            If str = "" Then str = "*.*"
            Try
                ' AllDirectories lists the whole tree under path; TopDirectoryOnly lists only the
                ' folder's own files.
                If chkInAllSubfolders.Checked Then
                    result = System.IO.Directory.GetFiles(path, str, IO.SearchOption.AllDirectories)
                Else
                    result = System.IO.Directory.GetFiles(path, str, IO.SearchOption.TopDirectoryOnly)
                End If
            Catch exc1 As UnauthorizedAccessException
                ' One inaccessible folder anywhere in the tree ends the whole listing, because
                ' GetFiles throws rather than skipping it.
                CLog.WriteLog("Error :" + exc1.Message + vbCrLf + exc1.Source + vbCrLf + exc1.StackTrace)
                MessageBoxEx.Show(Me, exc1.Message + vbCrLf + vbCrLf + "You have supplied a directory path that includes directories, subdirectories or files that are not accessible." _
                                  + vbCrLf + vbCrLf + _
                                  "Please retry with another directory path that does not contain access denial issues, or contact your Administrator to get access permissions.", "Search Files", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch exc As Exception
            CLog.WriteLog("Error :" + exc.Message + vbCrLf + exc.Source + vbCrLf + exc.StackTrace)
            ' Throw with no argument rethrows with the original stack; cmdFindAll_Click catches it
            ' and reports it.
            Throw
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Does the find.
    ''' </summary>
    Private Sub DoTheFind()

        ' Runs a single find on the attached editor's selected view. It raises StatusChanged first
        ' and shows a message only when nothing was found.
        Try

            ' Update the options object from the user interface
            UpdateFindReplaceOptionsFromUI()

            ' Check if there is a syntax editor set
            If Not Me.SyntaxEditor Is Nothing Then

                ' Fire the initial status changed event
                Me.OnStatusChanged(New FindReplaceStatusChangeEventArgs(FindReplaceStatusChangeType.Find, Me.Options))

                ' Find and get the result set
                Dim resultSet As FindReplaceResultSet = Me.SyntaxEditor.SelectedView.FindReplace.Find(Me.Options)

                ' See if we have gone pas the end of the document
                '  (research would occur while they search dialog is open)
                If resultSet.PastDocumentEnd Then
                    Me.OnStatusChanged(New FindReplaceStatusChangeEventArgs(FindReplaceStatusChangeType.PastDocumentEnd, Me.Options))
                End If

                ' Check if not found
                If resultSet.Count = 0 Then

                    ' Check if we've gone past the search start offset, it's different wrapping case)
                    If resultSet.PastSearchStartOffset Then
                        MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_PastSearchStartOffset_Message"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_NotFound_Message"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If

            End If

        Catch exc As Exception
            MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Error_Message") + vbCrLf + exc.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Adds the current tab's find, replace and path texts to the history lists. A value is added
    ''' only when it is non-blank after trimming and not already present by exact comparison; new
    ''' values go to the front. For example, with searchlist {"foo","bar"}, searching "baz" gives
    ''' {"baz","foo","bar"}, while searching "bar" again leaves the order unchanged.
    ''' </summary>
    Private Sub UpdateCombos()
        Try
            ' Get text from combo boxes
            Dim fnd As String = ""
            Dim rpl As String = ""
            Dim path As String = ""
            ' Only the Replace tab supplies replace text and only Find in Files supplies a path.
            ' The other tabs leave those values blank, so nothing is added for them.
            Select Case tabControl.SelectedTab.Text
                Case "Find"
                    fnd = cbFind1.Text.Trim
                Case "Replace"
                    fnd = cbFind2.Text.Trim
                    rpl = cbReplace1.Text.Trim
                Case "Find in Files"
                    fnd = cbFind3.Text.Trim
                    path = txtStartPath.Text.Trim
            End Select
            Dim vc As Boolean = False
            Dim rc As Boolean = False
            Dim pc As Boolean = False
            For Each iter As String In searchlist
                If iter = fnd Then vc = True
            Next
            For Each iter As String In replacelist
                If iter = rpl Then rc = True
            Next
            For Each iter As String In pathlist
                If iter = path Then pc = True
            Next
            ' Each drop-down is rebuilt from the whole list, so its items stay newest first.
            If fnd <> "" And Not vc Then
                searchlist.Insert(0, fnd)
                cbFind1.Items.Clear()
                cbFind1.Items.AddRange(searchlist.ToArray)
                cbFind2.Items.Clear()
                cbFind2.Items.AddRange(searchlist.ToArray)
                cbFind3.Items.Clear()
                cbFind3.Items.AddRange(searchlist.ToArray)
            End If
            If rpl <> "" And Not rc Then
                replacelist.Insert(0, rpl)
                cbReplace1.Items.Clear()
                cbReplace1.Items.AddRange(replacelist.ToArray)
            End If
            If path <> "" And Not pc Then
                pathlist.Insert(0, path)
                txtStartPath.Items.Clear()
                txtStartPath.Items.AddRange(pathlist.ToArray)
            End If
        Catch excp As Exception
            ' Failures are only logged, so a history problem never stops the search that follows.
            CLog.WriteLog("Error :" + excp.Message + vbCrLf + excp.Source + vbCrLf + excp.StackTrace)
        End Try
    End Sub

    ''' <summary>Hides the passed tab page.</summary>
    ''' <param name="tp">The <c>TabPage</c> to hide.</param>
    Private Sub HideTabPage(ByVal tp As DevComponents.DotNetBar.TabItem)
        ' The TabItem is still referenced by its form field, so ShowTabPage can put it back later.
        If tabControl.Tabs.Contains(tp) = True Then
            tabControl.Tabs.Remove(tp)
        End If
    End Sub

    ''' <summary>Shows the passed tab page at the end of the TabControls
    ''' TabPageCollection or at the passed index.</summary>
    ''' <param name="tp">The <c>TabPage</c> to show</param>
    Private Sub ShowTabPage(ByVal tp As DevComponents.DotNetBar.TabItem)
        ' Tab is added to the end of the TabPageCollection.
        ShowTabPage(tp, tabControl.Tabs.Count)
    End Sub


    ''' <summary>Shows the passed tab page at the end of the TabControls
    ''' TabPageCollection or at the passed index.</summary>
    ''' <param name="tp">The <c>TabPage</c> to show</param>
    ''' <param name="index">The position of the <c>TabPage</c> in the TabControls
    ''' TabPageCollection.</param>
    Private Sub ShowTabPage(ByVal tp As DevComponents.DotNetBar.TabItem, ByVal index As Integer)
        ' Add tab only if tabControl.Contains(tp) = False
        If Not tabControl.Tabs.Contains(tp) Then InsertTabPage(tp, index)
    End Sub


    ''' <summary>Inserts the passed tab page at the passed index.</summary>
    ''' <param name="tabpage">The <c>TabPage</c> to insert.</param>
    ''' <param name="index">The position to insert the <c>TabPage</c> at.</param>
    Private Sub InsertTabPage(ByVal tabpage As DevComponents.DotNetBar.TabItem, ByVal index As Integer)
        ' Add the Tab to the end of the TabPageCollection
        If index < 0 Or index > tabControl.Tabs.Count Then Throw New ArgumentException("Index out of Range.")
        ' The tab is first appended, then moved left one swap at a time. For example, tabs [Find
        ' in Files] with ShowTabPage(tabFind, 0) become [Find in Files, Find] and then [Find, Find
        ' in Files].
        tabControl.Tabs.Add(tabpage)

        ' An index equal to the last position means the append already placed the tab there, so no
        ' swaps occur.
        If index < tabControl.Tabs.Count - 1 Then
            ' Then swap the it with the Tab that is currently at that
            ' Index until it reaches the Index.
            While tabControl.Tabs.IndexOf(tabpage) <> index
                SwapTabPages(tabpage, tabControl.Tabs(tabControl.Tabs.IndexOf(tabpage) - 1))
            End While
        End If

        ' Inserting always selects the new tab, so showing tabs again also changes the selected
        ' tab.
        tabControl.SelectedTab = tabpage
    End Sub

    ''' <summary>Swaps the positions of the passed tab pages within the TabControls
    ''' TabPageCollection.</summary>
    ''' <param name="tp1">The <c>TabPage</c> who's position is to be swapped with
    ''' <paramref name="tp2"/>. This parameter must be present in the TabControls
    ''' TabPageCollection.</param>
    ''' <param name="tp2">The <c>TabPage</c> who's position is to be swapped with
    ''' <paramref name="tp1"/>. This parameter must be present in the TabControls
    ''' TabPageCollection.</param>
    ''' <exception cref="System.ArgumentException"><paramref name="tp1"/> or 
    ''' <paramref name="tp2"/> is not in the TabControls TabPageCollection. The
    ''' TabPageCollection cannot contain the same TabPage more than once.</exception>
    Private Sub SwapTabPages(ByVal tp1 As DevComponents.DotNetBar.TabItem, ByVal tp2 As DevComponents.DotNetBar.TabItem)
        'TabPages must exist in the TabPageCollection
        If Not tabControl.Tabs.Contains(tp1) Or Not tabControl.Tabs.Contains(tp2) Then _
          Throw New ArgumentException("TabPages must be in the TabControls TabPageCollection.")

        ' Both indexes are read before either assignment. Reading tp2's index after the first
        ' assignment would find tp2 at tp1's old position.
        Dim tp1index As Integer = tabControl.Tabs.IndexOf(tp1)
        Dim tp2index As Integer = tabControl.Tabs.IndexOf(tp2)
        tabControl.Tabs(tp1index) = tp2
        tabControl.Tabs(tp2index) = tp1
    End Sub

    Private Sub UpdateFindAllButton()
        ' Both the start path and the Find in Files text must be non-empty; for example, a path
        ' with an empty find text keeps Find All disabled.
        If txtStartPath.Text = "" Or cbFind3.Text = "" Then
            cmdFindAll.Enabled = False
        Else
            cmdFindAll.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Each time the dialog is activated, it counts the open editors in BarMainApp. With none, only
    ''' Find in Files remains; otherwise Find and Replace are restored at positions 0 and 1. Focus
    ''' then goes to the find box of whichever tab ends up selected.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' Call base
        MyBase.OnActivated(e)
        Dim UserControlEditor As UserControlEditorBase
        Dim activeEditors As Integer = 0
        ' With no attached editor the count stays 0, so Find and Replace are hidden even if
        ' editors are open.
        If Not Me.SyntaxEditor Is Nothing Then
            For Each dockItem As DockContainerItem In GlobalVars._mainapp.BarMainApp.Items
                Dim panel As Panel = DirectCast(dockItem.Control, Panel)
                If panel.Controls.Count > 0 Then
                    UserControlEditor = TryCast(panel.Controls(0), UserControlEditorBase)
                Else
                    UserControlEditor = Nothing
                End If
                If Not UserControlEditor Is Nothing Then
                    activeEditors += 1
                End If
            Next
        End If


        ' Find in Files is selected before the other tabs are removed, so the selection is never
        ' left on a removed tab.
        If activeEditors = 0 Then
            Me.tabControl.SelectedTab = Me.tabFindInFiles
            HideTabPage(Me.tabFind)
            HideTabPage(Me.tabReplace)
        Else
            ' ShowTabPage does nothing for a tab already present. When both tabs were hidden, the
            ' order goes from [Find in Files] to [Find, Find in Files] to [Find, Replace, Find in
            ' Files], and InsertTabPage leaves Replace selected.
            ShowTabPage(Me.tabFind, 0)
            ShowTabPage(Me.tabReplace, 1)
        End If

        ' SelectedTab.Text must match one of the captions below for a find box to get focus.
        Me.tabControl.SelectedPanel.Focus()
        Select Case tabControl.SelectedTab.Text
            Case "Find"
                ' Select all the text in the find drop-down
                Me.cbFind1.SelectAll()
                Me.cbFind1.Select()
            Case "Replace"
                ' Select all the text in the find drop-down
                Me.cbFind2.SelectAll()
                Me.cbFind2.Select()
            Case "Find in Files"
                ' Select all the text in the find drop-down
                Me.cbFind3.SelectAll()
                Me.cbFind3.Select()
        End Select
    End Sub

    ''' <inheritdoc/>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Raise a close event
        Me.OnStatusChanged(New FindReplaceStatusChangeEventArgs(FindReplaceStatusChangeType.Ready, Me.Options))

        ' Call the base
        MyBase.OnClosing(e)

        ' Cancel the close
        e.Cancel = True

        ' Activate the owner
        If Not Me.Owner Is Nothing Then Me.Owner.Activate()

        ' Just hide it
        Me.Hide()
    End Sub

    ''' <summary>Raises the <c>StatusChanged</c> event.</summary>
    ''' <param name="e">A <b>FindReplaceStatusChangeEventArgs</b> that contains the event data.</param>
    ''' <remarks>You must call this method to raise the <c>StatusChanged</c> event (even when inheriting).</remarks>
    Protected Overridable Sub OnStatusChanged(ByVal e As FindReplaceStatusChangeEventArgs)

        ' Raise the event
        RaiseEvent StatusChanged(Me, e)

        ' Set the appropriate focus
        Select Case tabControl.SelectedTab.Text
            ' Focus returns to the current tab's find box after every event, so typing can
            ' continue there.
            Case "Find"
                Me.cbFind1.Select()
            Case "Replace"
                Me.cbFind2.Select()
            Case "Find in Files"
                Me.cbFind3.Select()
        End Select

    End Sub

    ''' <summary>Gets or sets the options.</summary>
    ''' <value>The options.</value>
    Public Property Options() As FindReplaceOptions
        Get
            Return _options
        End Get
        Set(ByVal Value As FindReplaceOptions)
            ' Setting Options also refreshes every control from the new object, which runs the
            ' find-box and checkbox change handlers.
            If Value Is Nothing Then Throw New ArgumentNullException("Options")
            _options = Value
            Me.UpdateUIFromFindReplaceOptions()
        End Set
    End Property

    ''' <summary>Gets or sets the syntax editor.</summary>
    ''' <value>The syntax editor.</value>
    Public Property SyntaxEditor() As SyntaxEditor
        Get
            Return _syntaxEditor
        End Get
        Set(ByVal value As SyntaxEditor)
            ' There is no Nothing check here; the action handlers test for Nothing and skip
            ' single-editor work.
            _syntaxEditor = value
        End Set
    End Property

    ' Find buttons next events
    Private Sub cbFind1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFind1.TextChanged
        ' The three find boxes mirror one another. Setting a box to the text it already holds
        ' raises no TextChanged, so the handlers stop after one round instead of looping.
        Try
            ' match all finds
            cbFind2.Text = cbFind1.Text
            cbFind3.Text = cbFind1.Text

            ' enable buttons
            findButton1.Enabled = (cbFind1.Text.Length > 0)
            ' The Find tab's buttons all depend on cbFind1 being non-empty.
            cmdFindInCurrentDoc.Enabled = findButton1.Enabled
            cmdFindInAllOpenedDocs.Enabled = findButton1.Enabled
        Catch exc As Exception
            MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Error_Message") + vbCrLf + exc.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub cbFind2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFind2.TextChanged
        Try
            ' match all finds
            cbFind1.Text = cbFind2.Text
            cbFind3.Text = cbFind2.Text

            ' enable buttons
            findButton2.Enabled = (cbFind2.Text.Length > 0)
            ' The Replace-tab buttons, and the F3 shortcut through findButton2.Enabled, depend on
            ' cbFind2 being non-empty.
            replaceButton.Enabled = findButton2.Enabled
            cmdReplaceAll.Enabled = findButton2.Enabled
            cmdReplaceInAllOpenDocs.Enabled = findButton2.Enabled
        Catch exc As Exception
            MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Error_Message") + vbCrLf + exc.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub cbFind3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFind3.TextChanged
        Try
            ' match all finds
            cbFind1.Text = cbFind3.Text
            cbFind2.Text = cbFind3.Text

            ' Find All also needs a start path, so its state is worked out by UpdateFindAllButton
            ' rather than from this box's length alone.
            UpdateFindAllButton()
        Catch exc As Exception
            MessageBoxEx.Show(Me, AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Error_Message") + vbCrLf + exc.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The menu lists regular-expression tokens when the drop-down is at index 0 and wildcard
    ''' tokens otherwise, whether or not the pattern checkbox is on. Each item stores its token as
    ''' the last argument, and menuItem_Click reads it back from Tag.
    ''' </summary>
    Private Sub findInsertButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles findInsertButton1.Click, findInsertButton2.Click, findInsertButton3.Click
        ' Create the context menu
        Dim menu As OwnerDrawContextMenu = New OwnerDrawContextMenu()

        ' Check if the search type is regular expressions
        If searchTypeDropDownList.SelectedIndex = 0 Then

            ' Add the regular expression insert items
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_SingleCharacter"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "."))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_ZeroOrMore"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "*"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_OneOrMore"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "+"))
            ' A "-" item acts as a separator.
            menu.MenuItems.Add(New OwnerDrawMenuItem("-"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_BeginningOfLine"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "^"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_EndOfLine"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "$"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_WordBoundary"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "\b"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_Whitespace"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "\s"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_LineBreak"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "\n"))
            menu.MenuItems.Add(New OwnerDrawMenuItem("-"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_OneCharacterInSet"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "[ ]"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_OneCharacterNotInSet"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "[^ ]"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_Or"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "|"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_CharacterEscape"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "\"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_RegularExpression_Group"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "( )"))

        Else

            ' Add the wildcard insert items
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Wildcard_ZeroOrMore"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "*"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Wildcard_AnySingleCharacter"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "?"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Wildcard_AnySingleDigit"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "#"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Wildcard_OneCharacterInSet"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "[ ]"))
            menu.MenuItems.Add(New OwnerDrawMenuItem(AssemblyInfo.Instance.Resources.GetString("FindReplaceForm_Wildcard_OneCharacterNotInSet"), -1, AddressOf Me.menuItem_Click, Shortcut.None, "[! ]"))

        End If

        ' Show the menu
        Select Case tabControl.SelectedTab.Text
            ' The menu opens at the top-right corner of the insert button on the visible tab.
            Case "Find"
                menu.Show(findInsertButton1, New System.Drawing.Point(findInsertButton1.ClientRectangle.Right, findInsertButton1.ClientRectangle.Top))
            Case "Replace"
                menu.Show(findInsertButton2, New System.Drawing.Point(findInsertButton2.ClientRectangle.Right, findInsertButton2.ClientRectangle.Top))
            Case "Find in Files"
                menu.Show(findInsertButton3, New System.Drawing.Point(findInsertButton3.ClientRectangle.Right, findInsertButton3.ClientRectangle.Top))
        End Select
    End Sub

    ''' <summary>
    ''' The token replaces the selected text of cbFind2; cbFind2_TextChanged then copies the result
    ''' into cbFind1 and cbFind3.
    ''' </summary>
    Private Sub menuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Set the selected text
        Me.cbFind2.SelectedText = DirectCast(sender, OwnerDrawMenuItem).Tag.ToString()
    End Sub

    Private Sub cbFind1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbFind1.KeyDown, cbFind2.KeyDown
        ' Enter in the Find or Replace find box records history and runs a single find.
        If e.KeyCode = Keys.Enter Then
            UpdateCombos()
            Call Me.DoTheFind()
        End If
    End Sub

    Private Sub cbFind3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbFind3.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter in the Find in Files box runs the whole folder search, which hides the form
            ' when it is done.
            Call cmdFindAll_Click(sender, e)
        End If
    End Sub

    Private Sub tabControl_SelectedTabChanged(ByVal sender As System.Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangedEventArgs) Handles tabControl.SelectedTabChanged
        ' Like OnActivated, this keys on the tab caption.
        Select Case e.NewTab.Text
            Case "Find"
                ' Select all the text in the find drop-down
                Me.cbFind1.SelectAll()
                Me.cbFind1.Select()
            Case "Replace"
                ' Select all the text in the find drop-down
                Me.cbFind2.SelectAll()
                Me.cbFind2.Select()
            Case "Find in Files"
                ' Select all the text in the find drop-down
                Me.cbFind3.SelectAll()
                Me.cbFind3.Select()
        End Select
    End Sub

    Private Sub matchCaseCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles matchCaseCheckBox.CheckedChanged
        ' Works like searchTypeCheckBox_CheckedChanged, but also blanks cbReplace1 and turns off
        ' its autocomplete. The Else branch refills cbReplace1 without restoring its autocomplete
        ' mode.
        If searchTypeCheckBox.Checked Or matchCaseCheckBox.Checked Then
            cbFind1.AutoCompleteMode = AutoCompleteMode.None
            cbFind2.AutoCompleteMode = AutoCompleteMode.None
            cbFind3.AutoCompleteMode = AutoCompleteMode.None
            cbFind1.AutoCompleteSource = AutoCompleteSource.None
            cbFind2.AutoCompleteSource = AutoCompleteSource.None
            cbFind3.AutoCompleteSource = AutoCompleteSource.None
            cbReplace1.AutoCompleteMode = AutoCompleteMode.None
            cbReplace1.AutoCompleteSource = AutoCompleteSource.None
            cbFind1.Items.Clear()
            cbFind1.Items.Add("")
            cbFind2.Items.Clear()
            cbFind2.Items.Add("")
            cbFind3.Items.Clear()
            cbFind3.Items.Add("")
            cbReplace1.Items.Clear()
            cbReplace1.Items.Add("")
        Else
            cbFind1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cbFind2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cbFind3.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cbFind1.AutoCompleteSource = AutoCompleteSource.ListItems
            cbFind2.AutoCompleteSource = AutoCompleteSource.ListItems
            cbFind3.AutoCompleteSource = AutoCompleteSource.ListItems
            cbFind1.Items.Clear()
            cbFind1.Items.AddRange(searchlist.ToArray)
            cbFind2.Items.Clear()
            cbFind2.Items.AddRange(searchlist.ToArray)
            cbFind3.Items.Clear()
            cbFind3.Items.AddRange(searchlist.ToArray)
            cbReplace1.Items.Clear()
            cbReplace1.Items.AddRange(replacelist.ToArray)
            txtStartPath.Items.Clear()
            txtStartPath.Items.AddRange(pathlist.ToArray)
        End If
    End Sub

    ''' <summary>
    ''' TextUpdate follows the user's edits to cbFind3, so Find All is recomputed on typing as well
    ''' as on the text changes handled by cbFind3_TextChanged.
    ''' </summary>
    Private Sub cbFind3_TextUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFind3.TextUpdate
        UpdateFindAllButton()
    End Sub

End Class
End Namespace
