' Keeps the recent-files list of eleven slots, stores it as XML, and handles the editor tab
' strip's mouse, context-menu and file-drop events. Each slot pairs document button "ButDoc"&i in
' QItemContainer13 with lock button i-1 in ItemContainer21. The document button's Tag holds a full
' path or an embedded-script key, and the lock button's Tag is "locked" or empty. InitRecents
' fills the slots from _recentsfile, and AddToRecent shifts the unlocked entries. Adding, clearing
' and the load error path all finish through SaveRecents, which rebuilds the scratch table
' CommonTools.recents from the buttons and writes it back.
Imports System
Imports System.IO
Imports ActiproSoftware.SyntaxEditor
Imports System.Xml
Imports System.Threading
Imports System.EventArgs
Imports System.Management.Automation
Imports ActiproSoftware.Shared
Imports DevComponents
Imports DevComponents.DotNetBar
Imports PSP.GlobalData
Imports PSP.CTabTypes

Partial Class PSPlusApp
    Inherits Office2007RibbonForm

    ''' <summary>
    ''' Builds an empty "recents" table with path and lock columns, loads _recentsfile into it if
    ''' the file exists, drops rows whose file is gone, then maps row k to slot k+1.
    ''' </summary>
    Public Sub InitRecents()
        Try
            ' Stays Nothing when the file is missing, so the pruning loop runs from -1 to 0 and
            ' never iterates, and every slot is hidden below.
            Dim recentitems As DataRowCollection = Nothing
            CommonTools.recents = CommonTools.CreateUniversalDatabase("recents", {"path", "lock"})
            If File.Exists(_recentsfile) Then
                CommonTools.recents.ReadXml(_recentsfile)
                recentitems = CommonTools.recents.Tables("recents").Rows
            End If
            'delete non existent files
            For i As Integer = If(recentitems Is Nothing, -1, recentitems.Count - 1) To 0 Step -1
                ' Walking from the last row to the first lets Remove drop a row without shifting
                ' any row still to be visited.
                Dim dr As DataRow = recentitems(i)
                Dim recent As String = dr("path")
                ' Embedded-script keys name no file on disk, so they are kept without an existence
                ' check.
                If Not recent.Contains("EmbedScript\.EMS.\") Then
                    ' Bare names stored by SaveRecents are resolved against the public app folder
                    ' before the existence test.
                    If Not File.Exists(RecentPath(recent)) Then
                        recentitems.Remove(dr)
                    End If
                End If
            Next
            ' Records stored path strings already placed in a slot, so a later row with the same
            ' string does not fill another button.
            Dim filedist As New Dictionary(Of String, Boolean)
            ' Slot i uses the named button "ButDoc"&i but the zero-based lock button i-1; row i-1
            ' feeds slot i.
            For i As Integer = 1 To 11
                Dim btn1, btn2 As DevComponents.DotNetBar.ButtonItem
                btn1 = QItemContainer13.SubItems("ButDoc" & i)
                btn2 = ItemContainer21.SubItems(i - 1)
                If recentitems Is Nothing Then
                    btn1.Visible = False
                    btn2.Visible = False
                Else
                    ' With three rows, slots 1 to 3 are filled and slots 4 to 11 take the Else
                    ' branch and are hidden.
                    If recentitems.Count >= i Then
                        Dim dr As DataRow = recentitems(i - 1)
                        Dim recent As String = dr("path")
                        If recent.Contains("EmbedScript\.EMS.\") Then
                            btn1.Tag = recent
                            ' The "&" before the slot number makes it the menu mnemonic.
                            ' Ampersands in the name are doubled so they show literally, and the
                            ' two-character text \n becomes \\n.
                            btn1.Text = "&" & i & "   " & Path.GetFileName(recent).Trim.Replace("\n", "\\n").Replace("&", "&&")
                            If recent.Contains("EmbedScript\.EMS.\") Then
                                ' The tooltip is segment 3 of the key split on "\.EMS.\", the same
                                ' segment ButDoc_Click passes as the last argument to
                                ' openEmbedScript.
                                btn1.Tooltip = (recent.Split(New String() {"\.EMS.\"}, StringSplitOptions.None)(3)).Replace("\n", "\\n").Replace("&", "&&")
                            Else
                                btn1.Tooltip = recent.Replace("\n", "\\n").Replace("&", "&&")

                            End If
                            btn1.Visible = True
                            btn2.Visible = True
                            ' Any non-null lock value marks the slot locked; SaveRecents writes
                            ' "1" for locked slots and leaves the column null otherwise.
                            If dr("lock") IsNot DBNull.Value Then
                                btn2.Image = ImageList1.Images("lock")
                                btn2.Tag = "locked"
                            End If
                        Else
                            ' Files are checked again here because the pruning pass skipped
                            ' embedded keys only, and RecentPath gives the full path to test.
                            If File.Exists(RecentPath(recent)) Then
                                If Not filedist.ContainsKey(recent) Then
                                    filedist.Add(recent, True)
                                    ' The Tag receives the resolved full path, which SaveRecents
                                    ' shortens again if it lies under the public app folder.
                                    recent = RecentPath(recent)
                                    btn1.Text = "&" & i & "   " & Path.GetFileName(recent).Replace("\n", "\\n").Replace("&", "&&")
                                    btn1.Tag = recent
                                    btn1.Tooltip = recent.Replace("\n", "\\n").Replace("&", "&&")
                                    btn1.Enabled = True
                                    btn2.Visible = True
                                    If dr("lock") IsNot DBNull.Value Then
                                        btn2.Image = ImageList1.Images("lock")
                                        btn2.Tag = "locked"
                                    End If
                                End If
                            End If
                        End If
                    Else
                        btn1.Visible = False
                        btn2.Visible = False
                    End If
                End If
            Next
        Catch Ex As Exception
            ' On any load error every slot is hidden, and SaveRecents runs on each pass, rewriting
            ' the file from the buttons' current tags.
            For i As Integer = 1 To 11
                Dim btn1, btn2 As DevComponents.DotNetBar.ButtonItem
                btn1 = QItemContainer13.SubItems("ButDoc" & i)
                btn2 = ItemContainer21.SubItems(i - 1)
                btn1.Visible = False
                btn2.Visible = False
                SaveRecents()
            Next

        Finally
            ' The scratch table is released whether loading succeeded or not; SaveRecents creates
            ' its own.
            CommonTools.recents = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' A bare file name is one that SaveRecents stored relative to the public app folder.
    ''' Example: "a.ps1" becomes Path.Combine(public_appfolder, "a.ps1"); other paths stay.
    ''' </summary>
    Private Shared Function RecentPath(ByVal recent As String) As String
        If Path.GetFileName(recent) = recent Then Return Path.Combine(CommonTools.public_appfolder, recent)
        Return recent
    End Function
    ''' <summary>
    ''' Rebuilds the table from slots 1 to 11 in order and overwrites _recentsfile, so slot order on
    ''' screen becomes row order on the next load. Errors are swallowed and leave no message.
    ''' </summary>
    Public Sub SaveRecents()
        Try
            CommonTools.recents = CommonTools.CreateUniversalDatabase("recents", {"path", "lock"})
            For i As Integer = 1 To 11
                Dim btn1 As DevComponents.DotNetBar.ButtonItem
                Dim btn2 As DevComponents.DotNetBar.ButtonItem
                btn1 = QItemContainer13.SubItems("ButDoc" & i)
                btn2 = ItemContainer21.SubItems(i - 1)
                ' Slots whose Tag is empty, such as those emptied by ButtonItemClear_Click,
                ' produce no row.
                If btn1.Tag <> "" Then
                    Dim recent As String = btn1.Tag
                    Dim dr As DataRow = CommonTools.recents.Tables("recents").NewRow
                    ' The prefix test ignores case. For example, with the public folder C:\P, the
                    ' tag C:\P\a.ps1 is stored as "a.ps1", and RecentPath turns it back into
                    ' C:\P\a.ps1.
                    If recent.ToLower.StartsWith(CommonTools.public_appfolder.ToLower) Then
                        dr("path") = Path.GetFileName(recent)
                    Else
                        dr("path") = recent
                    End If
                    ' A non-empty lock Tag is stored as "1"; an empty one leaves the lock column
                    ' null.
                    If btn2.Tag = "" Then
                    Else
                        dr("lock") = "1"
                    End If
                    CommonTools.recents.Tables("recents").Rows.Add(dr)
                End If
            Next
            CommonTools.recents.WriteXml(_recentsfile)
        Catch Exception As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Puts a path at the top of the unlocked entries, pushes the older unlocked entries down, then
    ''' saves and refreshes the start page's list.
    ''' </summary>
    Public Sub AddToRecent(ByVal path As String)
        If path Is Nothing Then
            Return
        End If
        If path = "" Then
            Return
        End If
        If path.Contains("EmbedScript\.EMS.\") Then
            ' Embedded keys whose segment 2 begins with "{" are never added.
            If path.Split(New String() {"\.EMS.\"}, StringSplitOptions.None)(2).StartsWith("{") Then Return
        End If

        Try
            ' A case-insensitive match against any visible slot's Tag ends the call with no
            ' reordering and no save.
            For i As Integer = 1 To 11
                Dim btn1 As DevComponents.DotNetBar.ButtonItem
                btn1 = QItemContainer13.SubItems("ButDoc" & i)
                If btn1.Visible Then
                    If btn1.Tag.ToString.ToLower = path.ToLower Then
                        Return
                    End If
                End If
            Next
            ' Carries a value down the slots: each unlocked slot takes the carried path and hands
            ' its old Tag on, and locked slots keep their place. Example: with A locked, then B
            ' and C, adding N gives A, N, B, and C is carried on to slot 4. The value carried out
            ' of slot 11 is dropped.
            Dim recst As String = ""
            For i As Integer = 1 To 11
                Dim btn1, btn3 As DevComponents.DotNetBar.ButtonItem
                btn1 = QItemContainer13.SubItems("ButDoc" & i)
                btn3 = ItemContainer21.SubItems(i - 1)
                If btn3.Tag = "" Then
                    recst = btn1.Tag
                    ' Once the carried value is empty, the slot is hidden instead of filled, while
                    ' its old Tag is still carried on.
                    If path <> "" Then

                        btn1.Tag = path
                        btn1.Text = "&" & i & "   " & IO.Path.GetFileName(path).Trim.Replace("\n", "\\n").Replace("&", "&&")
                        If path.Contains("EmbedScript\.EMS.\") Then
                            btn1.Tooltip = (path.Split(New String() {"\.EMS.\"}, StringSplitOptions.None)(3)).Replace("\n", "\\n").Replace("&", "&&")
                        Else
                            btn1.Tooltip = path.Replace("\n", "\\n").Replace("&", "&&")
                        End If
                        btn1.Visible = True
                        btn3.Visible = True
                    Else
                        btn1.Visible = False
                        btn3.Visible = False
                    End If
                    path = recst
                End If
            Next
            ' The start page reads _recentsfile, so the file must be written before it is
            ' refreshed.
            SaveRecents()
            UserControlStartPage1.InitRecents(_recentsfile)

        Catch Exception As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Moves the locked entries to the front in their current order and empties every other slot.
    ''' Example: locked slots 2 and 5 become slots 1 and 2, and slots 3 to 11 are cleared.
    ''' </summary>
    Private Sub ButtonItemClear_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemClear.Click
        Dim count As Integer = 0
        Dim btn1, btn1next, btn3, btn3next As DevComponents.DotNetBar.ButtonItem
        For i As Integer = 1 To 11
            btn1 = QItemContainer13.SubItems("ButDoc" & i)
            btn3 = ItemContainer21.SubItems(i - 1)
            If btn3.Tag = "locked" Then
                count += 1
                ' The count-th locked entry goes to slot count, which is never after slot i, so no
                ' entry is overwritten before it is copied.
                btn1next = QItemContainer13.SubItems("ButDoc" & count)
                btn3next = ItemContainer21.SubItems(count - 1)
                btn1next.Tag = btn1.Tag
                ' The text is rebuilt from the Tag's file name without the ampersand doubling used
                ' elsewhere.
                btn1next.Text = "&" & count & "   " & Path.GetFileName(btn1.Tag).Trim
                btn1next.Tooltip = btn1.Tooltip
                btn1next.Visible = True
                btn3next.Visible = True
                btn3next.Image = ImageList1.Images("lock")
                btn3next.Tag = "locked"
            End If
        Next
        ' Emptying Tag, Text and Tooltip makes SaveRecents skip these slots; the lock image
        ' returns to gray.
        For i As Integer = count + 1 To 11
            btn1 = QItemContainer13.SubItems("ButDoc" & i)
            btn3 = ItemContainer21.SubItems(i - 1)
            btn1.Visible = False
            btn1.Text = ""
            btn1.Tag = ""
            btn1.Tooltip = ""
            btn3.Visible = False
            btn3.Image = ImageList1.Images("lockgray")
            btn3.Tag = ""
        Next
        SaveRecents()
        UserControlStartPage1.InitRecents(_recentsfile)

    End Sub
    ''' <summary>
    ''' Toggles a slot's lock between "" and "locked" together with its image. Only the in-memory
    ''' Tag changes; the file records it at the next SaveRecents.
    ''' </summary>
    Private Sub Lockbut_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lockbut1.MouseDown, lockbut2.MouseDown, lockbut3.MouseDown, lockBut4.MouseDown, lockBut5.MouseDown, lockBut6.MouseDown, lockBut7.MouseDown, LockBut8.MouseDown, LockBut9.MouseDown, LockBut10.MouseDown, LockBut11.MouseDown
        Dim but As DevComponents.DotNetBar.ButtonItem = sender
        If but.Tag = "" Then
            but.Image = ImageList1.Images("lock")
            but.Tag = "locked"
        Else
            but.Image = ImageList1.Images("lockgray")
            but.Tag = ""
        End If
    End Sub
    ''' <summary>
    ''' Embedded keys are split on "\.EMS.\": segment 1 must parse as an integer, or Integer.Parse
    ''' throws, and segments 2 and 3 are passed as they are. Any other Tag is opened as a file path.
    ''' </summary>
    Private Sub ButDoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButDoc1.Click, ButDoc2.Click, ButDoc3.Click, ButDoc4.Click, ButDoc5.Click, ButDoc6.Click, ButDoc7.Click, ButDoc8.Click, ButDoc9.Click, ButDoc10.Click, ButDoc11.Click
        If sender.tag.ToString.Contains("EmbedScript\.EMS.\") Then
            Dim tagtext As String = sender.tag.ToString
            Dim eval As String()
            eval = tagtext.Split(New String() {"\.EMS.\"}, StringSplitOptions.None)
            QuickClickLibrary.openEmbedScript(Integer.Parse(eval(1)), eval(2), eval(3))

        Else
            OpenFile(sender.tag)
        End If
    End Sub
    ''' <summary>
    ''' On right click, the tab under the pointer is selected and the context menu's items are shown
    ''' or hidden by the tab's name. Middle click closes the tab, and left click refreshes
    ''' bookmarks. The new-tab placeholder is ignored for both right and middle clicks.
    ''' </summary>
    Private Sub tab_click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim tab As TabItem = _tabStrip.HitTest(e.X, e.Y)
            If tab IsNot Nothing Then
                If tab.Name = "DockContainerItemNewTab" Then
                    Return
                End If
                _tabStrip.SelectedTab = tab
                ' The console tab can't be closed or saved, so only "close all except console"
                ' stays visible.
                If tab.Name = "DockContainerItemConsole" Then
                    SaveToolStripMenuItem.Visible = False
                    CloseToolStripMenuItem.Visible = False
                    CloseAllButThisAndTheConsoleToolStripMenuItem.Visible = False
                    CloseAllExceptForConsoleToolStripMenuItem.Visible = True
                    ToolStripSeparator2.Visible = False
                    FullFilenameToClipboardToolStripMenuItem.Visible = False
                    OpenContainingFolderToolStripMenuItem.Visible = False
                    ReloadFromDiskToolStripMenuItem.Visible = False
                ElseIf tab.Name = "DockContainerItemGettingStarted" Then
                    SaveToolStripMenuItem.Visible = False
                    CloseAllButThisAndTheConsoleToolStripMenuItem.Visible = True
                    CloseAllExceptForConsoleToolStripMenuItem.Visible = True
                    CloseToolStripMenuItem.Visible = True
                    ToolStripSeparator2.Visible = False
                    FullFilenameToClipboardToolStripMenuItem.Visible = False
                    OpenContainingFolderToolStripMenuItem.Visible = False
                    ReloadFromDiskToolStripMenuItem.Visible = False
                ElseIf tab.Name = "DockContainerItemWeb" Then
                    SaveToolStripMenuItem.Visible = False
                    CloseAllButThisAndTheConsoleToolStripMenuItem.Visible = True
                    CloseAllExceptForConsoleToolStripMenuItem.Visible = True
                    CloseToolStripMenuItem.Visible = True
                    ToolStripSeparator2.Visible = False
                    FullFilenameToClipboardToolStripMenuItem.Visible = False
                    OpenContainingFolderToolStripMenuItem.Visible = False
                    ReloadFromDiskToolStripMenuItem.Visible = False
                Else
                    SaveToolStripMenuItem.Visible = True
                    CloseAllButThisAndTheConsoleToolStripMenuItem.Visible = True
                    CloseAllExceptForConsoleToolStripMenuItem.Visible = True
                    CloseToolStripMenuItem.Visible = True
                    ToolStripSeparator2.Visible = True
                    FullFilenameToClipboardToolStripMenuItem.Visible = True
                    OpenContainingFolderToolStripMenuItem.Visible = True
                    ReloadFromDiskToolStripMenuItem.Visible = True
                    ' A document with no file name has no folder to open and nothing to reload
                    ' from disk.
                    If _activeEdit.Document.Filename = "" Then
                        OpenContainingFolderToolStripMenuItem.Enabled = False
                        ReloadFromDiskToolStripMenuItem.Enabled = False
                    Else
                        ' Documents flagged by CheckQuickClick also get the folder and reload
                        ' items disabled.
                        If GlobalData.CheckQuickClick(_ActiveEditor.SyntaxEditorMain) Then
                            OpenContainingFolderToolStripMenuItem.Enabled = False
                            ReloadFromDiskToolStripMenuItem.Enabled = False
                        Else
                            OpenContainingFolderToolStripMenuItem.Enabled = True
                            ReloadFromDiskToolStripMenuItem.Enabled = True
                        End If
                    End If
                End If
                ' The menu opens at the click point, in tab-strip coordinates.
                ContextMenuStripTab.Show(_tabStrip, e.X, e.Y)
            End If
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Bookmarks are refreshed only when that panel is set to follow the current editor.
            If UserControlBookmark1.CheckBoxItemCurrentEditor.Checked Then
                UserControlBookmark1.RefreshBookmarkInfo()
            End If
            If UserControlBreakpoint1.CheckBoxItemCurrentEditor.Checked Then
            End If
        End If
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            Dim tab As TabItem = _tabStrip.HitTest(e.X, e.Y)
            If tab IsNot Nothing Then
                If tab.Name = "DockContainerItemNewTab" Then
                    Return
                End If
                ' The tab must be selected first, because closing acts on BarMainApp's selected
                ' dock item.
                _tabStrip.SelectedTab = tab
                If tab.Name = "DockContainerItemConsole" Then
                    Return
                End If
                BarMainApp.CloseDockTab(BarMainApp.SelectedDockContainerItem)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The copy cursor is shown only when the drag carries file paths.
    ''' </summary>
    Private Sub tab_DragOver(ByVal sender As Object, ByVal e As DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub tab_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs)
        ' Every drag starts with Move, and DragOver then narrows it to Copy or None.
        e.Effect = DragDropEffects.Move
    End Sub
    Private Sub tab_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
            For Each file As String In files
                ' The listed extensions have empty Case bodies, so control leaves the Select and
                ' reaches OpenFile. Any other extension hits Case Else and is skipped.
                Select Case Path.GetExtension(file).ToLower
                    Case ".ps1"
                    Case ".psm1"
                    Case ".psd1"
                    Case ".xml"
                    Case ".ps1xml"
                    Case ".vb"
                    Case ".cs"
                    Case ".htm"
                    Case ".html"
                    Case ".vbs"
                    Case ".txt"
                    Case ".bat"
                    Case ".cmd"
                    Case ".snippet"
                    Case ".sql"
                    Case Else
                        Continue For
                End Select
                OpenFile(file)
            Next
        End If
        e.Effect = DragDropEffects.None  'return effect to none
    End Sub
    ''' <summary>
    ''' The tab-strip handlers are attached only here, when the bar receives its TabStrip, so
    ''' right-click menus and file drops work only after this runs.
    ''' </summary>
    Private Sub BarMainApp_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles BarMainApp.ControlAdded
        Try
            If TypeOf e.Control Is TabStrip Then
                _tabStrip = e.Control
                _tabStrip.CloseButtonOnTabsVisible = False
                AddHandler e.Control.MouseClick, AddressOf tab_click
                AddHandler (_tabStrip).DragEnter, AddressOf tab_DragEnter
                AddHandler (_tabStrip).DragOver, AddressOf tab_DragOver
                AddHandler (_tabStrip).DragDrop, AddressOf tab_DragDrop
                _tabStrip.AllowDrop = True
                ' The close-button settings and images take effect on each tab once the handlers
                ' are attached.
                _tabStrip.CloseButtonOnTabsVisible = True
                _tabStrip.CloseButtonPosition = DevComponents.DotNetBar.eTabCloseButtonPosition.Right
                _tabStrip.CloseButtonVisible = True
                _tabStrip.CloseButtonOnTabsAlwaysDisplayed = False
                _tabStrip.TabCloseButtonHot = Me.ImageList1.Images("redwhitex")
                _tabStrip.TabCloseButtonNormal = Me.ImageList1.Images("greyx")
            ElseIf TypeOf e.Control Is PanelDockContainer Then
                ' Keeps the new-tab item last on the bar. Example: with items A, newtab, B, the
                ' count is 3 but newtab's index+1 is 2, so newtab moves to the end.
                If Me.newtab IsNot Nothing Then
                    Dim bar1 As Bar = sender
                    If bar1.Items.Count <> bar1.Items.IndexOf(newtab) + 1 Then
                        bar1.Items.Remove(Me.newtab)
                        bar1.Items.Add(Me.newtab)
                        bar1.RecalcLayout()
                    End If

                End If
            End If
        Catch ex As Exception
            ' Errors are written to the log rather than raised, so a failed setup leaves the bar
            ' as it was.
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

    End Sub
End Class
