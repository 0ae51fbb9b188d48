' Hosts a navigation pane in which each button owns a panel holding one tree-view control loaded
' from an XML set file, and keeps a list of the open sets on disk. At startup LoadPreviousPanes
' first copies library XML files (with any matching .bin files) from the local base folder to the
' global one, backing up an older global copy when the library brings a newer version. It then
' reads the gzip-compressed list, or builds a default one when there is none. Every pane is
' created by AddnewPane and filled by LoadNewPane, which asks CheckDuplicateFile whether to skip,
' rename or load the file and ends by rewriting the list through SavePlugin. The field bi carries
' the right-clicked button from Buttonhandler to the remove handler, and the counter c keeps
' button names distinct.
Imports System.IO
Imports System.ComponentModel
Imports System.Data
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports System.Xml




Public Class SystemExplorer


    ''' <summary>
    ''' Gates all persistence and editing: SavePlugin writes the list only when this is True, and
    ''' LoadNewPane marks every pane read-only, with a " (Read Only)" title suffix, when it is
    ''' False.
    ''' </summary>
    Public firstInstance As Boolean
    ''' <summary>
    ''' Counts AddnewPane calls and never goes down, so button names such as "newButton1" and
    ''' "newButton2" do not repeat within a session. This matters because the navigation bar's
    ''' container sub-items are looked up by button name.
    ''' </summary>
    Dim c As Integer = 0
    ''' <summary>
    ''' Set by Buttonhandler to the button that was right-clicked and cleared on any other click.
    ''' The remove handler reads it, so removal works only when the context menu was opened through
    ''' Buttonhandler.
    ''' </summary>
    Dim bi As ButtonItem
    ''' <summary>
    ''' Raised with a field name and a value for the host to act on; _ExecuteAction uses it to
    ''' request a help page.
    ''' </summary>
    Friend Event eUpdateStatus(ByVal fieldname As String, ByVal value As Object)
    ''' <summary>
    ''' Raised before a saved list is restored. eEndUpdate is raised on each way out of that
    ''' restore, including when reading the list file throws.
    ''' </summary>
    Friend Event eBeginUpdate()
    Friend Event eEndUpdate()

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Also wired to every pane created by AddnewPane. Only action code 1 is handled, by forwarding
    ''' a "ShowHelpPage" status; any other code is ignored.
    ''' </summary>
    Sub _ExecuteAction(ByVal action As Integer) Handles UserControlSQLExplorer1.ExecuteAction
        Select Case action
            Case 1
                RaiseEvent eUpdateStatus("ShowHelpPage", "PSP/PowerShellPlus Professional Edition/Managing PowerShellPlus/Using Tool Windows/System Explorer/SystemExplorer.htm")
        End Select
    End Sub

    Friend Sub NavRecalcLayout()
        NavigationPane1.RecalcLayout()
    End Sub

    Friend Sub NavResumeLayout()
        NavigationPane1.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Called on exit: writes the pane list once more, so the panes open next time as they are now.
    ''' </summary>
    Public Sub SaveSolution()
        ' Delegates to SavePlugin, so nothing is written unless firstInstance is True.
        SavePlugin()
    End Sub

    ''' <summary>
    ''' Returns Nothing when no panel is selected (the exception from the null access is caught),
    ''' when the selected panel has no controls, or when its first control is of another type.
    ''' </summary>
    Friend Function NavSelectedPanel() As UserControlSystemExplorer
        Dim tvs As UserControlSystemExplorer
        Try
            tvs = TryCast(NavigationPane1.SelectedPanel.Controls.Item(0), UserControlSystemExplorer)
        Catch ex As Exception
            tvs = Nothing
        End Try
        Return tvs
    End Function


    ''' <summary>
    ''' Hides the pane's collapse and configure options and turns on the summary line. Also hooks
    ''' the bar's MouseUp so a right-click on empty bar space opens the no-panel menu; each call
    ''' adds another handler.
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
        AddHandler NavigationPane1.NavigationBar.MouseUp, AddressOf NavigationPane1_MouseUp
    End Sub

    ''' <summary>
    ''' Builds a fresh "Solution" table from the buttons in their current order, so the saved order
    ''' matches the pane order, and hidden panes are kept with Visable set to False. FileMode.Create
    ''' truncates, so each call replaces the whole file. A button that fails is reported and
    ''' skipped, and the remaining rows are still written.
    ''' </summary>
    Friend Sub SavePlugin()
        Try
            If firstInstance Then
                Dim cdb As DataSet = PSP.Components.CodeExpansion.Database.CreateSolutionsDatabase()
                For Each bi As ButtonItem In NavigationPane1.Items
                    Try
                        ' Strips the suffix LoadNewPane adds, so the saved name is the set's own
                        ' name; "Tools (Read Only)" becomes "Tools".
                        Dim npp As String = bi.Text.Replace("(Read Only)", "").Trim
                        Dim desc As String = bi.Tooltip
                        ' The path comes from the pane control's FileName, not from the tooltip;
                        ' it is empty when the button's panel holds no UserControlSystemExplorer.
                        Dim path As String = GetPathFromButton(bi)
                        Dim Row As DataRow = cdb.Tables("Solution").NewRow
                        Row.Item("Name") = npp
                        Row.Item("Path") = path
                        Row.Item("Description") = desc
                        ' Stored as the text "True" or "False"; LoadPreviousPanes compares it with
                        ' True through VB's late-bound conversion.
                        Row.Item("Visable") = bi.Visible.ToString
                        cdb.Tables("Solution").Rows.Add(Row)
                    Catch ex As Exception
                        MessageBoxEx.Show("Error saving tree state to disk: " & ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                    End Try
                Next

                ' The same file that LoadPreviousPanes tests to choose between a fresh start and a
                ' restore.
                Dim settingsfilename As String = Path.Combine(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Settings), "systemexplorer.bin")
                Using fs As FileStream = File.Open(settingsfilename, FileMode.Create)
                    Using ds As Stream = New ICSharpCode.SharpZipLib.GZip.GZipOutputStream(fs)
                        cdb.WriteXml(ds)
                        ' The inner Using closes the gzip stream before the file stream, so its trailer is
                        ' written into the file.
                    End Using
                End Using
            End If
        Catch ex As Exception
            MessageBoxEx.Show("Unable to save System Explorer : " & ex.Message, "Save System Explorer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Takes one of two paths depending on whether the saved list file exists. Without it, the
    ''' library is synchronised, mycomputer.xml is loaded, and every XML in the system-explorer
    ''' folder whose name also appears in the tree-schema folder is loaded. With it, the list is
    ''' read, the library is synchronised, and each row is reloaded. Any error that escapes is
    ''' logged, and the cursor is reset at the end in every case.
    ''' </summary>
    Friend Sub LoadPreviousPanes()

        Me.Cursor = Cursors.WaitCursor
        Dim fileset As String

        Try
            'check for backup plugin library
            Dim bfileset As String = Path.Combine(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Settings), "systemexplorer.bin")
            Dim path2 As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.SystemExplorer)
            ' The Internal subfolders are synchronised first and on both paths: each XML missing
            ' from the global folder is copied there from the local one. An existing global file
            ' is never overwritten.
            Dim internalglobaldir As String = Path.Combine(PermissionCheck.PermissionChecker.globalbase, "SystemExplorer\Internal")
            Dim internallocaldir As String = Path.Combine(PermissionCheck.PermissionChecker.localbase, "SystemExplorer\Internal")
            If Directory.Exists(internallocaldir) Then
                If Not Directory.Exists(internalglobaldir) Then
                    Directory.CreateDirectory(internalglobaldir)
                End If
                Dim di As New DirectoryInfo(internallocaldir)
                ' The extension is matched in any case, as on Windows (SQLExplorer.XML).
                For Each diFile As FileInfo In di.GetFiles().Where(Function(f) f.Extension.ToLower = ".xml")
                    ' Each file has its own Try, so one failed copy is logged and the loop moves
                    ' on to the next file.
                    Try
                        Dim targetFilePath As String = Path.Combine(internalglobaldir, diFile.Name)
                        If Not File.Exists(targetFilePath) Then
                            diFile.CopyTo(targetFilePath)
                            ' Swaps the text after the last dot for "bin":
                            ' "C:\Lib\SQLExplorer.xml" gives "C:\Lib\SQLExplorer.bin". The name
                            ' always has an extension here because only .xml files are listed.
                            Dim binpath1 As String = diFile.FullName.Substring(0, diFile.FullName.LastIndexOf(".")) + ".bin"
                            Dim binpath2 As String = targetFilePath.Substring(0, targetFilePath.LastIndexOf(".")) + ".bin"
                            ' The .bin is copied only when the target has none, so a .bin already
                            ' in the global folder is kept.
                            If Not File.Exists(binpath2) AndAlso File.Exists(binpath1) Then
                                File.Copy(binpath1, binpath2)
                            End If
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & diFile.Name + vbCrLf + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                    End Try

                Next
            End If

            ' Fresh start: no saved list exists yet, so the default panes are built from the
            ' folders.
            If Not File.Exists(bfileset) Then
                Dim globalsyspath As String = Path.Combine(PermissionCheck.PermissionChecker.globalbase, "SystemExplorer")
                Dim localsyspath As String = Path.Combine(PermissionCheck.PermissionChecker.localbase, "SystemExplorer")
                ' The library is copied only when the local base folder exists; a missing
                ' SystemExplorer subfolder makes GetFiles throw, and the outer Catch logs it.
                If Directory.Exists(PermissionCheck.PermissionChecker.localbase) Then

                    Dim di As New DirectoryInfo(localsyspath)
                    For Each diFile As FileInfo In di.GetFiles("*.xml")
                        Try
                            Dim targetFilePath As String = Path.Combine(globalsyspath, diFile.Name)
                            If Not File.Exists(targetFilePath) Then
                                diFile.CopyTo(targetFilePath)
                                Dim binpath1 As String = diFile.FullName.Substring(0, diFile.FullName.LastIndexOf(".")) + ".bin"
                                Dim binpath2 As String = targetFilePath.Substring(0, targetFilePath.LastIndexOf(".")) + ".bin"
                                If Not File.Exists(binpath2) Then
                                    If File.Exists(binpath1) Then
                                        File.Copy(binpath1, binpath2)
                                    End If
                                End If
                            Else
                                ' When the set already exists globally, both copies are opened in
                                ' throwaway controls only to read the Version held in each tree's
                                ' Tag.
                                Dim tvso As New UserControlSystemExplorer
                                Dim tvss As New UserControlSystemExplorer

                                tvso.Open(Path.Combine(localsyspath, diFile.Name))
                                tvss.Open(targetFilePath)

                                ' The global copy is the "installed" argument and the local
                                ' library copy the "library" argument. For example, global "1.0"
                                ' and local "1.2" gives True, so the global file is backed up and
                                ' replaced.
                                If IsOlderVersion(DirectCast(tvss.AdvTreeObject.Tag, SystemExplorerProperties).Version, DirectCast(tvso.AdvTreeObject.Tag, SystemExplorerProperties).Version) Then
                                    ' Puts the old version before ".xml" and lowercases the whole
                                    ' path: "...\Tools.xml" at version "1.0" becomes
                                    ' "...\tools1.0.xml". A name ending in upper-case ".XML" gives
                                    ' -1 from LastIndexOf, Insert then throws, and the per-file
                                    ' Catch logs it.
                                    Dim backupfromlib As String = targetFilePath.Insert(targetFilePath.LastIndexOf(".xml"), DirectCast(tvss.AdvTreeObject.Tag, SystemExplorerProperties).Version.ToLower).ToLower
                                    ' When a backup with that name already exists, nothing is
                                    ' moved or copied, so a given old version is backed up only
                                    ' once and the global file is left as it is.
                                    If Not File.Exists(backupfromlib) Then
                                        MessageBoxEx.Show("A new version of '" + DirectCast(tvss.AdvTreeObject.Tag, SystemExplorerProperties).Name + "' was added to the library." + vbCrLf + "A backup of the older version will be saved to " + backupfromlib + ".", "Loading Libraries", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        ' The old file is moved away first so that CopyTo, which
                                        ' does not overwrite, can put the library copy in its
                                        ' place.
                                        File.Move(targetFilePath, backupfromlib)
                                        diFile.CopyTo(targetFilePath)
                                        Dim binpath1 As String = diFile.FullName.Substring(0, diFile.FullName.LastIndexOf(".")) + ".bin"
                                        Dim binpath2 As String = targetFilePath.Substring(0, targetFilePath.LastIndexOf(".")) + ".bin"
                                        If Not File.Exists(binpath2) AndAlso File.Exists(binpath1) Then
                                            File.Copy(binpath1, binpath2)
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & diFile.Name + vbCrLf + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                    Next
                End If

                'check for saved plugin registry
                CLog.WriteLog("SuspendLayout1")
                ' Suspended so that all the panes added below share one layout pass, which is
                ' resumed after the loop.
                NavigationPane1.SuspendLayout()

                ' In this path mycomputer.xml is always added first: visible, with duplicate
                ' warnings off and bload on. If the file is missing, LoadNewPane shows a message
                ' box.
                fileset = Path.Combine(path2, "mycomputer.xml")
                LoadNewPane(fileset, Path.GetFileNameWithoutExtension(fileset), Path.GetFileNameWithoutExtension(fileset) + vbCrLf + fileset, True, False, True)

                If Directory.Exists(path2) Then
                    Dim di As New DirectoryInfo(path2)

                    For Each diFile As FileInfo In di.GetFiles("*.xml")
                        Try
                            'load system explorer content file
                            If Not diFile.Name.ToLower.Contains("mycomputer.xml") Then
                                ' A set is loaded only when a file of the same name (compared
                                ' case-insensitively) exists in the tree-schema folder; other XML
                                ' files in the folder are ignored. The schema folder is listed
                                ' again for each file.
                                Dim bupdate As Boolean = False
                                Dim path3 As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.TreeSchema)
                                If Directory.Exists(path3) Then
                                    Dim di2 As New DirectoryInfo(path3)
                                    For Each diFile2 As FileInfo In di2.GetFiles("*.xml")
                                        If diFile.Name.ToLower = diFile2.Name.ToLower Then
                                            bupdate = True
                                        End If
                                    Next
                                End If
                                If bupdate Then
                                    ' Rebuilds the path of the file being listed, so it points to
                                    ' the same file as diFile.
                                    Dim newpath As String = Path.Combine(path2, diFile.Name)
                                    LoadNewPane(newpath, Path.GetFileNameWithoutExtension(newpath), Path.GetFileNameWithoutExtension(newpath) + vbCrLf + newpath, True, False, True)
                                End If
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & diFile.Name + vbCrLf + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                    Next


                    ' Checks the first visible button through the container's sub-item with the
                    ' same name, which relies on AddnewPane giving each button a distinct name.
                    Dim bfound As Boolean = False
                    For Each bi As ButtonItem In NavigationPane1.Items
                        If bi.Visible Then
                            bfound = True
                            TryCast(TryCast(bi.ContainerControl.ItemsContainer, NavigationBarContainer).SubItems.Item(bi.Name), ButtonItem).Checked = True
                            Exit For
                        End If
                    Next

                    ' Fallback when no button is visible: the button titled exactly "My Computer"
                    ' is checked.
                    Dim bfound2 As Boolean = False
                    For Each bi As ButtonItem In NavigationPane1.Items
                        If bi.Text = "My Computer" Then
                            bfound2 = True
                            If Not bfound Then
                                bi.Checked = True
                            End If
                        End If
                    Next

                End If
                CLog.WriteLog("ResumeLayout1")
                NavigationPane1.ResumeLayout()
                NavigationPane1.RecalcLayout()
            Else
                ' Restore path. Hosts get eBeginUpdate here; if reading the list fails, eEndUpdate
                ' is raised and the exception is rethrown to the outer Catch, which logs it and
                ' skips the rest of the restore.
                RaiseEvent eBeginUpdate()
                ' CreateSolutionsDatabase supplies the schema and ReadXml fills its "Solution"
                ' table. Columns missing from an older file, such as AutoSave or Visable, read as
                ' DBNull.
                Dim cdb As DataSet = PSP.Components.CodeExpansion.Database.CreateSolutionsDatabase()
                Try
                    Using fs As FileStream = File.Open(bfileset, FileMode.Open)
                        Using ds As Stream = New ICSharpCode.SharpZipLib.GZip.GZipInputStream(fs)
                            cdb.ReadXml(ds)
                        End Using
                    End Using
                Catch
                    RaiseEvent eEndUpdate()
                    Throw
                End Try

                'load Library into saved plugin table if not already there
                Dim globalsyspath As String = Path.Combine(PermissionCheck.PermissionChecker.globalbase, "SystemExplorer")
                Dim localsyspath As String = Path.Combine(PermissionCheck.PermissionChecker.localbase, "SystemExplorer")
                If Directory.Exists(PermissionCheck.PermissionChecker.localbase) Then
                    Dim di As New DirectoryInfo(localsyspath)
                    For Each diFile As FileInfo In di.GetFiles("*.xml")
                        Try
                            Dim targetFilePath As String = Path.Combine(globalsyspath, diFile.Name)
                            If Not File.Exists(targetFilePath) Then
                                diFile.CopyTo(targetFilePath)
                                Dim binpath1 As String = diFile.FullName.Substring(0, diFile.FullName.LastIndexOf(".")) + ".bin"
                                Dim binpath2 As String = targetFilePath.Substring(0, targetFilePath.LastIndexOf(".")) + ".bin"
                                If Not File.Exists(binpath2) AndAlso File.Exists(binpath1) Then
                                    File.Copy(binpath1, binpath2)
                                End If
                                ' LoadNewPane ends with SavePlugin, so the list file is rewritten
                                ' from the panes as they stand at this moment.
                                LoadNewPane(targetFilePath, Path.GetFileNameWithoutExtension(targetFilePath), Path.GetFileNameWithoutExtension(targetFilePath) + vbCrLf + targetFilePath, True, False, True)
                            Else
                                Dim tvso As New UserControlSystemExplorer
                                Dim tvss As New UserControlSystemExplorer
                                tvso.Open(Path.Combine(localsyspath, diFile.Name))
                                tvss.Open(targetFilePath)

                                If IsOlderVersion(DirectCast(tvss.AdvTreeObject.Tag, SystemExplorerProperties).Version, DirectCast(tvso.AdvTreeObject.Tag, SystemExplorerProperties).Version) Then
                                    Dim backupfromlib As String = targetFilePath.Insert(targetFilePath.LastIndexOf(".xml"), DirectCast(tvss.AdvTreeObject.Tag, SystemExplorerProperties).Version.ToLower).ToLower
                                    If Not File.Exists(backupfromlib) Then
                                        MessageBoxEx.Show("A new version of '" + DirectCast(tvss.AdvTreeObject.Tag, SystemExplorerProperties).Name + "' was added to the library." + vbCrLf + "A backup of the older version will be saved to " + vbCrLf + backupfromlib + ".", "Loading Libraries", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        File.Move(targetFilePath, backupfromlib)
                                        diFile.CopyTo(targetFilePath)
                                        Dim binpath1 As String = diFile.FullName.Substring(0, diFile.FullName.LastIndexOf(".")) + ".bin"
                                        Dim binpath2 As String = targetFilePath.Substring(0, targetFilePath.LastIndexOf(".")) + ".bin"
                                        If Not File.Exists(binpath2) AndAlso File.Exists(binpath1) Then
                                            File.Copy(binpath1, binpath2)
                                        End If
                                    End If
                                End If
                            End If

                        Catch ex As Exception
                            CLog.WriteLog("Error :" & diFile.Name + vbCrLf + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                        End Try
                    Next
                End If

                NavigationPane1.SuspendLayout()
                ' An empty list falls back to My Computer alone. This early return must repeat the
                ' layout resume, eEndUpdate and cursor reset that the normal path performs at its
                ' end.
                If cdb.Tables("Solution").Rows.Count = 0 Then 'Default to just loading my computer
                    fileset = Path.Combine(path2, "mycomputer.xml")
                    LoadNewPane(fileset, Path.GetFileNameWithoutExtension(fileset), Path.GetFileNameWithoutExtension(fileset) + vbCrLf + fileset, True, False, True)
                    NavigationPane1.ResumeLayout()
                    NavigationPane1.RecalcLayout()
                    RaiseEvent eEndUpdate()
                    Me.Cursor = Cursors.Default
                    Return
                End If

                ' Paths of sets that no longer exist are collected here and reported together in
                ' one message after the loop.
                Dim bmissing As Boolean = False
                Dim solutionnames As String = ""
                For Each Row As DataRow In cdb.Tables("Solution").Rows
                    Try
                        Dim nname As String = Row.Item("Name")
                        Dim npath As String = Row.Item("Path")

                        ' A row with no AutoSave value (older format) loads from Path only when
                        ' that file exists; a DBNull Visable counts as visible.
                        If Row.Item("AutoSave") Is DBNull.Value Then 'Older version
                            If File.Exists(npath) Then
                                If Row.Item("Visable") Is DBNull.Value Then
                                    LoadNewPane(npath, nname, nname + vbCrLf + npath, True, False, True)
                                Else
                                    ' Works whether the stored value is text or Boolean, because
                                    ' VB converts it late-bound: "False" loads the pane hidden,
                                    ' and "True" loads it shown.
                                    If Row.Item("Visable") = True Then
                                        LoadNewPane(npath, nname, nname + vbCrLf + npath, True, False, True)
                                    Else
                                        LoadNewPane(npath, nname, nname + vbCrLf + npath, False, False, True)
                                    End If
                                End If
                            Else
                                ' A blank path is not reported as missing; such a row is simply
                                ' skipped.
                                If npath.Trim <> "" Then
                                    bmissing = True
                                    solutionnames += npath + vbCrLf
                                End If
                            End If

                        Else 'Version with AutoSave
                            ' A row with an AutoSave value copies the autosave file over Path
                            ' first (overwriting it), so the pane opens with the autosaved
                            ' content. When Path is blank, the autosave file itself is loaded
                            ' instead.
                            Dim nautosave As String = Row.Item("AutoSave")
                            Dim bautosave As Boolean = False
                            'copy autosave file to original
                            If File.Exists(nautosave) AndAlso npath.Trim <> "" Then
                                File.Copy(nautosave, npath, True)
                            End If


                            If File.Exists(npath) Then
                                If Row.Item("Visable") Is DBNull.Value Then
                                    LoadNewPane(npath, nname, nname + vbCrLf + npath, True, False, True)
                                Else
                                    If Row.Item("Visable") = True Then
                                        LoadNewPane(npath, nname, nname + vbCrLf + npath, True, False, True)
                                    Else
                                        LoadNewPane(npath, nname, nname + vbCrLf + npath, False, False, True)
                                    End If
                                End If

                            Else
                                If npath.Trim <> "" Then
                                    bmissing = True
                                    solutionnames += npath + vbCrLf
                                ElseIf File.Exists(nautosave) Then
                                    If Row.Item("Visable") Is DBNull.Value Then
                                        LoadNewPane(nautosave, nname, nname + vbCrLf + nautosave, True, False, True)
                                    Else
                                        If Row.Item("Visable") = True Then
                                            LoadNewPane(nautosave, nname, nname + vbCrLf + nautosave, True, False, True)
                                        Else
                                            LoadNewPane(nautosave, nname, nname + vbCrLf + nautosave, False, False, True)
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    Catch ex As Exception
                        ' Only the failing row is lost: its Path is logged and the remaining rows
                        ' still load.
                        CLog.WriteLog("Error :" & Row.Item("Path") & vbCrLf & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                Next

                ' Selects the first visible pane through the navigation bar's matching sub-item.
                Dim bfound As Boolean = False
                For Each bi As ButtonItem In NavigationPane1.Items
                    If bi.Visible Then
                        bfound = True
                        TryCast(TryCast(bi.ContainerControl.ItemsContainer, NavigationBarContainer).SubItems.Item(bi.Name), ButtonItem).Checked = True
                        Exit For
                    End If
                Next

                Dim bfound2 As Boolean = False
                For Each bi As ButtonItem In NavigationPane1.Items
                    ' Also matches the read-only title that LoadNewPane gives when the file is
                    ' read-only or firstInstance is False.
                    If bi.Text = "My Computer" Or bi.Text = "My Computer (Read Only)" Then
                        bfound2 = True
                        If Not bfound Then
                            bi.Checked = True
                        End If
                    End If
                Next


                ' Ensures a My Computer pane exists even when the saved list had no row for it; it
                ' is added visible.
                If Not bfound2 Then
                    Dim newpath As String = Path.Combine(path2, "mycomputer.xml")

                    LoadNewPane(newpath, Path.GetFileNameWithoutExtension(newpath), Path.GetFileNameWithoutExtension(newpath) + vbCrLf + newpath, True, False, True)

                End If

                ' Only the first row is tested: a list written without Visable also gets the
                ' tree-schema-matched sets from the folder. Sets already open are skipped silently
                ' by CheckDuplicateFile, because warnings are off.
                If cdb.Tables("Solution").Rows(0).Item("Visable") Is DBNull.Value Then
                    If Directory.Exists(path2) Then
                        Dim di As New DirectoryInfo(path2)

                        For Each diFile As FileInfo In di.GetFiles("*.xml")
                            Try
                                'load system explorer content file
                                If Not diFile.Name.ToLower.Contains("mycomputer.xml") Then
                                    Dim bupdate As Boolean = False
                                    Dim path3 As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.TreeSchema)
                                    If Directory.Exists(path3) Then
                                        Dim di2 As New DirectoryInfo(path3)
                                        For Each diFile2 As FileInfo In di2.GetFiles("*.xml")
                                            If diFile.Name.ToLower = diFile2.Name.ToLower Then
                                                bupdate = True
                                            End If
                                        Next
                                    End If
                                    If bupdate Then
                                        Dim newpath As String = Path.Combine(path2, diFile.Name)
                                        LoadNewPane(newpath, Path.GetFileNameWithoutExtension(newpath), Path.GetFileNameWithoutExtension(newpath) + vbCrLf + newpath, True, False, True)
                                    End If
                                End If
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & diFile.Name + vbCrLf + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                            End Try
                        Next

                    End If
                End If

                ' Clears every checked state and then checks the first visible pane again, so the
                ' selection is settled after the extra loads above.
                For Each bi As ButtonItem In NavigationPane1.Items
                    TryCast(TryCast(bi.ContainerControl.ItemsContainer, NavigationBarContainer).SubItems.Item(bi.Name), ButtonItem).Checked = False
                Next

                For Each bi As ButtonItem In NavigationPane1.Items
                    If bi.Visible Then
                        TryCast(TryCast(bi.ContainerControl.ItemsContainer, NavigationBarContainer).SubItems.Item(bi.Name), ButtonItem).Checked = True
                        Exit For
                    End If
                Next


                NavigationPane1.NavigationBarHeight = 0

                ' One message lists every missing path, one per line.
                If bmissing Then MessageBoxEx.Show("The previously loaded System Explorer could not be found:" + vbCrLf + vbCrLf + solutionnames, "Loading", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Try
                    ' Checks the first button last; when the pane has no buttons, Items(0) throws
                    ' and the user is told that the set has no elements.
                    CType(NavigationPane1.Items(0), ButtonItem).Checked = True
                Catch ex As Exception
                    MessageBoxEx.Show("System Explorer Set has no elements defined.", "Loading", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
                NavigationPane1.ResumeLayout()
                NavigationPane1.RecalcLayout()
                RaiseEvent eEndUpdate()
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Loads one set file into a new pane. CheckDuplicateFile decides: 0 skips the load, 1 loads it
    ''' normally, 2 loads it with "(version)" added to its name. AddnewPane checks the new button,
    ''' so SelectedPanel below refers to the new pane. The button title comes from the Name inside
    ''' the file; the title argument remains only when that Name is blank. Errors are logged, not
    ''' raised, and every successful load rewrites the saved list.
    ''' </summary>
    Friend Sub LoadNewPane(ByVal path As String, ByVal title As String, ByVal description As String, Optional ByVal bvisable As Boolean = True, Optional ByVal bmessage As Boolean = True, Optional ByVal bload As Boolean = False)
        Try

            If File.Exists(path) Then
                ' Holds the Integer returned by CheckDuplicateFile; it is compared with 0 and 2
                ' below.
                Dim iResult As Object = CheckDuplicateFile(path, bmessage, bload)
                If iResult = 0 Then
                    Exit Sub
                End If
                NavigationPane1.SuspendLayout()
                Dim fi3 As New FileInfo(path)
                Dim tvs As UserControlSystemExplorer = AddnewPane(title, description)
                AddHandler tvs.eUpdatePane, AddressOf UpdatePane
                tvs.Open(path)
                ' When the file yields no properties or a blank Name, the button keeps the title
                ' and description passed in, and bvisable is not applied.
                If Not DirectCast(tvs.AdvTreeObject.Tag, SystemExplorerProperties) Is Nothing AndAlso DirectCast(tvs.AdvTreeObject.Tag, SystemExplorerProperties).Name.Trim <> "" Then
                    Try
                        Dim sep As SystemExplorerProperties = tvs.AdvTreeObject.Tag
                        Dim description2 As String = sep.Description
                        If iResult = 2 Then
                            ' Code 2 means an open pane with the same name has the same or a newer
                            ' version, so this one is told apart: Name "Tools" with Version "1.0"
                            ' becomes "Tools(1.0)", with no space.
                            sep.Name += "(" + sep.Version + ")"
                        End If
                        If description2 = "" Then
                            description2 = sep.Name
                        End If

                        ' A read-only file attribute, or firstInstance being False, makes the pane
                        ' read-only; Or evaluates both operands, which does not affect the result
                        ' here.
                        If (fi3.Attributes And FileAttributes.ReadOnly) <> 0 Or Not firstInstance Then
                            ' The " (Read Only)" suffix is 12 characters with its leading space;
                            ' SavePlugin and selectItem remove it again.
                            NavigationPane1.SelectedPanel.ParentItem.Text = sep.Name + " (Read Only)"
                            tvs.isReadOnly = True
                        Else
                            NavigationPane1.SelectedPanel.ParentItem.Text = sep.Name
                            tvs.isReadOnly = False
                        End If
                        NavigationPane1.SelectedPanel.ParentItem.Tooltip = description2 + vbCrLf + path
                        NavigationPane1.SelectedPanel.ParentItem.Visible = bvisable
                    Catch ex As Exception
                        CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                    End Try
                End If
                NavigationPane1.ResumeLayout()
                NavigationPane1.RecalcLayout()

                ' The saved list is rewritten after every load, so the pane list on disk always
                ' follows the panes shown.
                SavePlugin()

            Else
                MessageBoxEx.Show("File """ & path & """ does not exist.", "Loading Solution Set", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as LoadNewPane, but the file is opened with OpenAPI and there is no Try: a
    ''' missing file throws, and other errors reach the caller.
    ''' </summary>
    Friend Sub LoadNewPaneAPI(ByVal path As String, ByVal title As String, ByVal description As String, Optional ByVal bvisable As Boolean = True, Optional ByVal bmessage As Boolean = True, Optional ByVal bload As Boolean = False)

        If File.Exists(path) Then
            Dim iResult As Object = CheckDuplicateFile(path, bmessage, bload)
            If iResult = 0 Then
                Exit Sub
            End If
            NavigationPane1.SuspendLayout()
            Dim fi3 As New FileInfo(path)
            Dim tvs As UserControlSystemExplorer = AddnewPane(title, description)
            AddHandler tvs.eUpdatePane, AddressOf UpdatePane
            tvs.OpenAPI(path)
            If Not DirectCast(tvs.AdvTreeObject.Tag, SystemExplorerProperties) Is Nothing AndAlso DirectCast(tvs.AdvTreeObject.Tag, SystemExplorerProperties).Name.Trim <> "" Then
                Dim sep As SystemExplorerProperties = tvs.AdvTreeObject.Tag
                Dim description2 As String = sep.Description
                If iResult = 2 Then
                    sep.Name += "(" + sep.Version + ")"
                End If
                If description2 = "" Then
                    description2 = sep.Name
                End If

                If (fi3.Attributes And FileAttributes.ReadOnly) <> 0 Or Not firstInstance Then
                    NavigationPane1.SelectedPanel.ParentItem.Text = sep.Name + " (Read Only)"
                    tvs.isReadOnly = True
                Else
                    NavigationPane1.SelectedPanel.ParentItem.Text = sep.Name
                    tvs.isReadOnly = False
                End If
                NavigationPane1.SelectedPanel.ParentItem.Tooltip = description2 + vbCrLf + path
                NavigationPane1.SelectedPanel.ParentItem.Visible = bvisable
            End If
            NavigationPane1.ResumeLayout()
            NavigationPane1.RecalcLayout()

            SavePlugin()

        Else
            Throw New Exception("Error loading Plugin """ & path & """ does not exist.")
        End If


    End Sub

    ''' <summary>
    ''' Creates a button, a panel and an empty explorer control and links them through ParentItem.
    ''' The control's Tag starts with properties built from title, description and version "1.0".
    ''' The new button is inserted after the selected one and checked, so it becomes the selected
    ''' panel. Callers such as LoadNewPane depend on that. The control is also published as
    ''' GlobalVars._CurrentPlugin.
    ''' </summary>
    Friend Function AddnewPane(ByRef title As String, Optional ByVal description As String = "") As UserControlSystemExplorer
        NavigationPane1.SuspendLayout()
        If description = "" Then
            description = title
        End If
        c += 1
        Dim bi As New ButtonItem
        bi.ButtonStyle = eButtonStyle.ImageAndText
        ' The DPI test picks the icon size: at 120 DPI the 24-pixel folder is used, and at 96 DPI
        ' the 16-pixel one.
        Dim g As Graphics = Me.CreateGraphics
        If g.DpiX > 96 Then
            bi.Image = My.Resources.Folder24
        Else
            bi.Image = My.Resources.Folder16
        End If
        g.Dispose()
        ' Must be unique, because other methods find the bar's copy of this button by name.
        bi.Name = "newButton" & c
        bi.OptionGroup = "navBar"


        bi.Text = title
        bi.Tooltip = description
        AddHandler bi.MouseUp, AddressOf Buttonhandler

        Dim np As New NavigationPanePanel
        np.AntiAlias = True
        np.Dock = DockStyle.Fill
        np.DockPadding.Left = 1
        np.DockPadding.Right = 1
        np.DockPadding.Top = 1
        np.Location = New System.Drawing.Point(0, 24)
        np.ParentItem = bi
        np.Size = New System.Drawing.Size(184, 214)
        np.Style.Alignment = System.Drawing.StringAlignment.Center
        np.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        np.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        np.Style.BackgroundImagePosition = DevComponents.DotNetBar.eBackgroundImagePosition.Tile
        np.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        np.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        np.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        np.Style.GradientAngle = 90
        np.StyleMouseDown.Alignment = System.Drawing.StringAlignment.Center
        np.StyleMouseOver.Alignment = System.Drawing.StringAlignment.Center


        Dim tvs As New UserControlSystemExplorer
        AddHandler tvs.ExecuteAction, AddressOf _ExecuteAction
        tvs.Dock = DockStyle.Fill
        Dim sep As New SystemExplorerProperties
        sep.Name = title
        sep.Description = description
        sep.Version = "1.0"
        tvs.AdvTreeObject.Tag = sep

        np.Controls.Add(tvs)
        NavigationPane1.Controls.Add(np)


        'Find Index Position Of Last Computer
        Dim index As Integer = -1
        Try
            If Not NavigationPane1.SelectedPanel Is Nothing Then
                index = GetIndex(NavigationPane1.SelectedPanel.ParentItem)
                If index >= 0 Then index += 1

            End If
        Catch ex As Exception

        End Try


        Try
            NavigationPane1.Items.Insert(index, bi)
        Catch ex As Exception
            NavigationPane1.Items.Add(bi)
        End Try

        ' Checking the button switches the pane to the new panel; the option group unchecks the
        ' others.
        bi.Checked = True

        NavigationPane1.ResumeLayout()
        NavigationPane1.RecalcLayout()

        GlobalVars._CurrentPlugin = tvs
        Return tvs
    End Function

    ''' <summary>
    ''' A right-click checks the clicked button, which switches to its panel, records it in bi and
    ''' opens the context menu at the mouse position in this control's coordinates. Any other button
    ''' clears bi, so the remove handler then finds index -1 and does nothing.
    ''' </summary>
    Public Sub Buttonhandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Button = Windows.Forms.MouseButtons.Right Then

            bi = CType(sender, DevComponents.DotNetBar.ButtonItem)
            bi.Checked = True
            Dim clientpoint As Point = Control.MousePosition
            clientpoint = PointToClient(clientpoint)
            Dim tvs As UserControlSystemExplorer = NavigationPane1.SelectedPanel.Controls.Item(0)

            ContextMenuSolutionsTree.Show(Me, clientpoint)
        Else
            bi = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Passes the script to every panel whose control's _curPath matches, compared
    ''' case-insensitively; the loop does not stop at the first match. A panel whose first control
    ''' is not a UserControlSystemExplorer is treated as a UserControlSQLExplorer, and a failed cast
    ''' is logged. An empty path returns without a message.
    ''' </summary>
    Friend Sub InsertScript(ByVal guid As String, ByVal _curPath As String, ByVal code As String)

        If NavigationPane1.Items.Count > 0 Then
            If _curPath = "" Then Exit Sub
            For Each cc As Control In NavigationPane1.Controls
                Try
                    If cc.Controls.Count > 0 Then
                        If TypeOf (cc.Controls.Item(0)) Is UserControlSystemExplorer Then
                            Dim tvs As UserControlSystemExplorer = CType(cc.Controls.Item(0), UserControlSystemExplorer)
                            If tvs._curPath.ToLower = _curPath.ToLower Then
                                If tvs.isReadOnly Then
                                    MessageBoxEx.Show("The solution you are trying to update to is marked as Read-Only. Updates are not allowed.", "Update Library", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    tvs.InsertScript(guid, code)
                                End If

                            End If
                        Else
                            Dim tvs As UserControlSQLExplorer = CType(cc.Controls.Item(0), UserControlSQLExplorer)
                            If tvs._curPath.ToLower = _curPath.ToLower Then
                                If tvs.isReadOnly Then
                                    MessageBoxEx.Show("The solution you are trying to update to is marked as Read-Only. Updates are not allowed.", "Update Library", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    tvs.InsertScript(guid, code)
                                End If

                            End If
                        End If
                    End If
                Catch ex As Exception
                    CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
                End Try
            Next
        Else
            MessageBoxEx.Show("No System Explorer Solution is available.", "Insert Script", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Opens the candidate file in a throwaway control to read its FileName and properties. The
    ''' first pass returns 0 when the same file, compared case-insensitively, is already open. The
    ''' second pass stops at the first open set with the same Name. An open set that is older either
    ''' gets renamed or, in interactive use, is settled by the replace or keep-both dialog. A set
    ''' that is the same or newer gives 2. No name match gives 1.
    ''' </summary>
    Private Function CheckDuplicateFile(ByVal path As String, ByVal showwarning As Boolean, Optional ByVal bload As Boolean = False) As Integer
        Dim tvs As New UserControlSystemExplorer
        tvs.Open(path)
        Dim sep As SystemExplorerProperties = tvs.AdvTreeObject.Tag

        For Each cc As Control In NavigationPane1.Controls
            Try
                If cc.Controls.Count > 0 AndAlso TypeOf (cc.Controls.Item(0)) Is UserControlSystemExplorer Then
                    Dim tempview As UserControlSystemExplorer = cc.Controls.Item(0)
                    Dim tempsep As SystemExplorerProperties = tempview.AdvTreeObject.Tag
                    If tvs.FileName.ToLower = tempview.FileName.ToLower Then
                        If showwarning Then
                            MessageBoxEx.Show("The System Explorer Set '" + tempsep.Name + "' is already loaded.", "Load System Explorer Set", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If
                        Return 0
                    End If
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        Next


        For Each cc As Control In NavigationPane1.Controls
            Try
                If cc.Controls.Count > 0 AndAlso TypeOf (cc.Controls.Item(0)) Is UserControlSystemExplorer Then
                    Dim tempview As UserControlSystemExplorer = cc.Controls.Item(0)
                    Dim tempsep As SystemExplorerProperties = tempview.AdvTreeObject.Tag

                    ' Example with bload True: "Tools" 1.0 is open and the file holds "Tools" 1.2.
                    ' The open pane is renamed "Tools(1.0)" and 1 is returned, so the new file
                    ' loads as "Tools". The call returns 0 instead when a pane named "Tools(1.0)"
                    ' already exists.
                    If tempsep.Name.ToLower = sep.Name.ToLower Then
                        If IsOlderVersion(tempsep.Version, sep.Version) Then
                            If bload Then 'This is used when loading automatically saved plugin
                                ' CheckDuplicatePanelNames compares with the Name stored in each
                                ' other panel's properties, not with the button text, and skips
                                ' the selected panel.
                                If CheckDuplicatePanelNames(tempsep.Name + "(" + tempsep.Version + ")", False) Then 'plugin already loaded
                                    If showwarning Then
                                        MessageBoxEx.Show("The System Explorer Set '" + tempsep.Name + "' is already loaded.", "Load System Explorer Set", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                    End If
                                    Return 0 'don't load
                                Else
                                    CType(cc, NavigationPanePanel).ParentItem.Text = tempsep.Name + "(" + tempsep.Version + ")"
                                    Return 1
                                End If
                            Else
                                Dim f As New dlgCheckDuplicateFile
                                Dim r As System.Windows.Forms.DialogResult = f.ShowDialog()
                                If r = DialogResult.OK Then
                                    If f.iSelectPolicy = 0 Then 'replace
                                        ' Replace: the old button and panel are both removed and
                                        ' disposed. The method returns straight after, so the loop
                                        ' does not continue over the changed Controls collection.
                                        NavigationPane1.Items.Remove(CType(cc, NavigationPanePanel).ParentItem)
                                        NavigationPane1.Controls.Remove(CType(cc, NavigationPanePanel))
                                        cc.Dispose()
                                    Else 'keep both
                                        If CheckDuplicatePanelNames(tempsep.Name + "(" + tempsep.Version + ")", False) Then 'plugin already loaded
                                            If showwarning Then
                                                MessageBoxEx.Show("The System Explorer Set '" + tempsep.Name + "' is already loaded.", "Load System Explorer Set", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                            End If
                                            Return 0 'don't load
                                        Else
                                            CType(cc, NavigationPanePanel).ParentItem.Text = tempsep.Name + "(" + tempsep.Version + ")"
                                        End If
                                    End If
                                Else
                                    ' The dialog was cancelled, so the file is not loaded.
                                    Return 0
                                End If
                                Return 1
                            End If
                        Else
                            Return 2
                        End If
                    End If
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        Next

        Return 1
    End Function

    ''' <summary>
    ''' Compares the trimmed, lowercased name with each panel's stored properties Name. The selected
    ''' panel is left out unless testselected is True, so renaming a set does not clash with itself.
    ''' A panel whose first control is of another type fails the conversion; that is logged and the
    ''' panel is skipped.
    ''' </summary>
    Public Function CheckDuplicatePanelNames(ByVal name As String, ByVal showwarning As Boolean, Optional ByVal testselected As Boolean = False) As Boolean
        For Each cc As Control In NavigationPane1.Controls
            Try
                ' Not binds tighter than Or, so this reads as (not the selected panel) or
                ' testselected.
                If (Not cc Is NavigationPane1.SelectedPanel Or testselected) AndAlso cc.Controls.Count > 0 Then
                    Dim tvs As UserControlSystemExplorer = cc.Controls.Item(0)
                    Dim ptitle As String = CType(tvs.AdvTreeObject.Tag, SystemExplorerProperties).Name.ToLower
                    If ptitle = name.Trim.ToLower Then
                        If showwarning Then
                            MessageBoxEx.Show("The name already exists. Try again and select a unique name.", "Solution Set Name Check", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If
                        Return True
                    End If
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        Next
        Return False
    End Function

    ''' <summary>
    ''' Calls Reset on each panel's first control; a failure in one panel is logged and the rest are
    ''' still reset.
    ''' </summary>
    Public Sub ResetALL()
        For Each cc As Control In NavigationPane1.Controls

            Try
                If cc.Controls.Count > 0 Then
                    Dim tvs As UserControlSystemExplorer = cc.Controls.Item(0)
                    tvs.Reset()
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Finds the position by reference, not by text; returns -1 for a button that is not in Items,
    ''' including Nothing.
    ''' </summary>
    Public Function GetIndex(ByVal i As ButtonItem) As Integer
        Dim j As Integer = 0
        For Each cc As BaseItem In NavigationPane1.Items
            If cc Is i Then
                Return j
            End If
            j += 1
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Compares numerically when both strings parse as System.Version: "1.2" is older than "1.10",
    ''' and "1.0" is older than "1.0.1". When either fails to parse, such as "beta", the lowercased
    ''' strings are compared with VB's string operator instead.
    ''' </summary>
    Private Function IsOlderVersion(ByVal installed As String, ByVal library As String) As Boolean
        Try
            Return New System.Version(installed) < New System.Version(library)
        Catch ex As Exception
            Return installed.ToLower < library.ToLower
        End Try
    End Function

    ''' <summary>
    ''' Raised by a pane after its properties change. It updates the selected panel's button, so it
    ''' relies on the raising pane being the selected one, and it writes the Name without any
    ''' read-only suffix.
    ''' </summary>
    Private Sub UpdatePane(ByVal sep As SystemExplorerProperties, ByVal path As String)

        Try
            Dim bi As ButtonItem = DirectCast(NavigationPane1.SelectedPanel.ParentItem, ButtonItem)
            If Not bi Is Nothing Then
                bi.Text = sep.Name
                bi.Tooltip = sep.Description + vbCrLf + path
            End If
            NavigationPane1.RecalcLayout()
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Finds the panel owned by the button and returns its control's FileName; it returns an empty
    ''' string when there is no such panel or control.
    ''' </summary>
    Private Function GetPathFromButton(ByVal bi As ButtonItem) As String
        Dim path As String = ""
        For Each obj As Control In NavigationPane1.Controls
            If TypeOf (obj) Is NavigationPanePanel AndAlso DirectCast(obj, NavigationPanePanel).ParentItem Is bi Then
                Dim tvs As UserControlSystemExplorer = TryCast(obj.Controls.Item(0), UserControlSystemExplorer)
                If Not tvs Is Nothing Then
                    path = tvs.FileName
                    Exit For
                End If
            End If
        Next
        Return path
    End Function

    ''' <summary>
    ''' Matches the button text exactly, including any " (Read Only)" suffix, and throws "Solution
    ''' not found" when no button matches. The button is removed by position and the panel is found
    ''' through its owner's text. After that the first visible button is checked, or else one titled
    ''' "Getting Started", and the list is saved.
    ''' </summary>
    Public Sub RemovePanelByName(ByVal title As String)
        Dim index As Integer = 0
        Dim bfound As Boolean = False
        For Each bi2 As BaseItem In NavigationPane1.Items
            If bi2.Text = title Then
                bfound = True
                Exit For
            End If
            index += 1
        Next
        If index = -1 Then Exit Sub
        If Not bfound Then
            Throw New Exception("Solution not found")
        End If

        Dim np As NavigationPanePanel = Nothing
        For Each c As Control In NavigationPane1.Controls
            Dim n As NavigationPanePanel = TryCast(c, NavigationPanePanel)
            If Not n Is Nothing Then
                If n.ParentItem.Text = title Then
                    np = n
                    Exit For
                End If
            End If
        Next
        If Not np Is Nothing Then
            CLog.WriteLog("SuspendLayout11")
            NavigationPane1.SuspendLayout()
            NavigationPane1.Items.Remove(index)
            NavigationPane1.Controls.Remove(np)
            np.Dispose()

            'If items still exist, check first visible one
            If NavigationPane1.Items.Count > 0 Then
                Dim bfound2 As Boolean = False
                For Each button As ButtonItem In NavigationPane1.Items
                    If button.Visible Then
                        bfound2 = True
                        button.Checked = True
                        Exit For
                    End If
                Next

                If Not bfound2 Then
                    For Each button As ButtonItem In NavigationPane1.Items
                        If button.Text = "Getting Started" Then
                            button.Checked = True
                        End If
                    Next
                End If
            End If

            CLog.WriteLog("ResumeLayout11")
            NavigationPane1.ResumeLayout()
            NavigationPane1.RecalcLayout()
            SavePlugin()
        End If
    End Sub

    ''' <summary>
    ''' Removes the pane whose button Buttonhandler recorded. After removal it checks the first
    ''' visible button, or else the one titled "My Computer", and rewrites the saved list.
    ''' </summary>
    Private Sub RemoveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Dim index As Integer = GetIndex(bi)
        If index = -1 Then Exit Sub

        Dim np As NavigationPanePanel = Nothing
        For Each c As Control In NavigationPane1.Controls
            Dim n As NavigationPanePanel = TryCast(c, NavigationPanePanel)
            If Not n Is Nothing Then
                If n.ParentItem Is bi Then
                    np = n
                    Exit For
                End If
            End If
        Next
        If Not np Is Nothing Then
            CLog.WriteLog("SuspendLayout11")
            NavigationPane1.SuspendLayout()
            NavigationPane1.Items.Remove(bi)
            NavigationPane1.Controls.Remove(np)
            np.Dispose()

            'If items still exist, check first visible one
            If NavigationPane1.Items.Count > 0 Then
                Dim bfound2 As Boolean = False
                For Each button As ButtonItem In NavigationPane1.Items
                    If button.Visible Then
                        bfound2 = True
                        button.Checked = True
                        Exit For
                    End If
                Next

                If Not bfound2 Then
                    For Each button As ButtonItem In NavigationPane1.Items
                        If button.Text = "My Computer" Then
                            button.Checked = True
                        End If
                    Next
                End If
            End If

            CLog.WriteLog("ResumeLayout11")
            NavigationPane1.ResumeLayout()
            NavigationPane1.RecalcLayout()
            SavePlugin()
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when no panel is selected or its first control is of another type; errors
    ''' are logged instead of raised.
    ''' </summary>
    Private Function GetActiveTVS() As UserControlSystemExplorer
        Dim tvs As UserControlSystemExplorer = Nothing
        If Not NavigationPane1.SelectedPanel Is Nothing Then
            Try
                tvs = TryCast(NavigationPane1.SelectedPanel.Controls.Item(0), UserControlSystemExplorer)
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        End If
        Return tvs
    End Function

    ''' <summary>
    ''' Layout stays suspended while the options dialog is open. The dialog edits the container of
    ''' the first button, and an empty pane makes Items(0) throw, which is logged.
    ''' </summary>
    Private Sub ShowNavPaneOptions()
        Try
            CLog.WriteLog("SuspendLayout12")
            NavigationPane1.SuspendLayout()
            Dim form As New NavPaneOptions
            form.NavBarContainer = TryCast(NavigationPane1.Items(0).ContainerControl.ItemsContainer, NavigationBarContainer)
            form.StartPosition = FormStartPosition.CenterScreen
            Dim dr As DialogResult = form.ShowDialog()
            form.Dispose()
            If dr = Windows.Forms.DialogResult.OK Then
                Dim bfound As Boolean = False
                For Each button As ButtonItem In NavigationPane1.Items
                    If button.Visible Then
                        bfound = True
                        TryCast(TryCast(button.ContainerControl.ItemsContainer, NavigationBarContainer).SubItems.Item(button.Name), ButtonItem).Checked = True
                        Exit For
                    End If
                Next

                If Not bfound Then
                    For Each button As ButtonItem In NavigationPane1.Items
                        If button.Text = "Getting Started" Then
                            button.Checked = True
                        End If
                    Next
                End If
            End If
            CLog.WriteLog("ResumeLayout12")
            NavigationPane1.ResumeLayout()
            NavigationPane1.RecalcLayout()
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Searches depth-first and looks at a node's children before the node itself; it returns the
    ''' first node whose FullPath equals the given text exactly, or Nothing.
    ''' </summary>
    Public Shared Function findnode(ByVal nodes As DevComponents.AdvTree.NodeCollection, _
                ByVal nodeFullPath As String) As DevComponents.AdvTree.Node

        For Each node As DevComponents.AdvTree.Node In nodes
            If node.Nodes.Count > 0 Then
                Dim n As DevComponents.AdvTree.Node = Nothing
                n = findnode(node.Nodes, nodeFullPath)
                If Not n Is Nothing Then
                    Return n
                End If
            End If
            If node.FullPath = nodeFullPath Then
                Return node
            End If

        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' resetBreakHandler runs after the dialog whatever the result. LoadNewPane is called with its
    ''' defaults (warnings on, bload off), so loading a set that is already open shows a message or
    ''' the replace dialog.
    ''' </summary>
    Private Sub LoadPanelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadPanelToolStripMenuItem.Click, FromFileToolStripMenuItem1.Click
        Try
            Dim fileset As String = ""
            With OpenFileDialog1
                .InitialDirectory = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.SystemExplorer)
                .Filter = "XML Document|*.xml"
                .FilterIndex = 0
                .FileName = ""
                Dim dr As DialogResult = .ShowDialog
                GlobalVars._mainapp.resetBreakHandler()
                If dr = Windows.Forms.DialogResult.OK Then
                    fileset = .FileName
                ElseIf dr = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
            End With

            If fileset = "" Then Exit Sub
            LoadNewPane(fileset, Path.GetFileNameWithoutExtension(fileset), Path.GetFileNameWithoutExtension(fileset) + vbCrLf + fileset)

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    Private Sub NavigationPaneOptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavigationPaneOptionsToolStripMenuItem.Click, NavigationPaneOptionsToolStripMenuItem1.Click
        ShowNavPaneOptions()
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        Try
            Dim tvs As UserControlSystemExplorer = GetActiveTVS()
            If tvs Is Nothing Then Exit Sub
            tvs.SaveAs()

            SavePlugin()
            CType(NavigationPane1.SelectedPanel.ParentItem, ButtonItem).Tooltip = DirectCast(tvs.AdvTreeObject.Tag, SystemExplorerProperties).Description + vbCrLf + tvs.FileName
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the 12-character " (Read Only)" suffix before comparing, so callers pass the plain
    ''' set name. Every matching button is checked, and an exception is thrown when none match.
    ''' </summary>
    Public Sub selectItem(ByVal name As String)
        Dim bfound As Boolean = False
        For Each i As DevComponents.DotNetBar.ButtonItem In NavigationPane1.Items
            Dim title As String = i.Text
            If title.EndsWith(" (Read Only)") Then title = title.Substring(0, title.Length - 12)
            If title = name Then
                bfound = True
                i.Checked = True
            End If
        Next
        If Not bfound Then
            Throw New Exception("Solution set not found")
        End If
    End Sub

    ''' <summary>
    ''' Keeps GlobalVars._CurrentPlugin in step with the panel being shown; it becomes Nothing when
    ''' that panel's first control is of another type.
    ''' </summary>
    Private Sub NavigationPane1_PanelChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.PanelChangingEventArgs) Handles NavigationPane1.PanelChanging
        Try
            GlobalVars._CurrentPlugin = TryCast(e.NewPanel.Controls.Item(0), UserControlSystemExplorer)
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' InputBox returns an empty string on cancel, which ends the method. The duplicate check
    ''' includes the selected panel. The configuration dialog writes the new XML file, and its path
    ''' is then loaded as a pane.
    ''' </summary>
    Friend Sub AddNewPanelUI()
        Dim s As String = InputBox("Enter Name for System Explorer Plugin:", "New System Explorer Plugin")
        If s = "" Then Exit Sub
        If CheckDuplicatePanelNames(s, True, True) Then Exit Sub
        Try
            Dim dlg As New FormSystemExplorerConfiguration
            dlg.xmlfilename = ""
            dlg.setup(False, s, "", Nothing)
            If dlg.ShowDialog = DialogResult.OK Then
                If dlg.xmlfilename = "" Then Exit Try
                LoadNewPane(dlg.xmlfilename, Path.GetFileNameWithoutExtension(dlg.xmlfilename), Path.GetFileNameWithoutExtension(dlg.xmlfilename) + vbCrLf + dlg.xmlfilename)
            End If

        Catch ex As Exception
            CLog.WriteLog("Error: " + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub



    ''' <summary>
    ''' Same as AddNewPanelUI without the dialogs: the configuration form writes an empty set to
    ''' path, which is then loaded with the given title and description.
    ''' </summary>
    Friend Sub AddNewPanelAPI(ByVal path As String, ByVal title As String, ByVal description As String)

        If title = "" Then Exit Sub
        If CheckDuplicatePanelNames(title, True, True) Then Exit Sub
        Try
            Dim dlg As New FormSystemExplorerConfiguration
            dlg.xmlfilename = ""
            dlg.setup(False, title, "", Nothing)
            dlg.SaveXML(path)
            LoadNewPane(path, title, description)
        Catch ex As Exception
            CLog.WriteLog("Error: " + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub


    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewToolStripMenuItem.Click, NewToolStripMenuItem.Click
        AddNewPanelUI()
    End Sub

    Private Sub PropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesToolStripMenuItem.Click, PropertiesToolStripMenuItem1.Click
        Try
            Dim tvs As UserControlSystemExplorer = GetActiveTVS()
            If tvs Is Nothing Then Exit Sub
            tvs.EditSystemExplorer()
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Reacts only to right-clicks on the bar itself rather than on a button, and shows the
    ''' no-panel menu at the mouse position.
    ''' </summary>
    Private Sub NavigationPane1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Right AndAlso Not TypeOf (sender) Is ButtonItem Then
            Dim clientpoint As Point = Control.MousePosition
            clientpoint = PointToClient(clientpoint)
            ContextMenuStripNoPanel.Show(Me, clientpoint)
        End If
    End Sub

    Private Sub UserControlSQLExplorer1_FinishSetupSQLDrive() Handles UserControlSQLExplorer1.FinishSetupSQLDrive

    End Sub

End Class
