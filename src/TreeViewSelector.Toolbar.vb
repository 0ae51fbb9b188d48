' Handles the library tree's toolbar and menu commands: uploading, publishing, downloading and
' running the selected entry, searching the tree, and clearing a blocked mark. Several commands
' read the TreeEntry held in the selected node's Tag. For one-liners and embedded scripts they
' write its Content to a randomly named .ps1 file in the cache folder; for linked scripts they
' copy the file named by Content there instead. Search progress is shared through the searchFound
' and endSearch fields, which each search entry point resets before calling the recursive
' SearchTree. A TreeView subclass that skips background erasing and a serialization binder that
' matches assemblies by simple name complete the file.
Option Strict Off
Option Explicit On
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.IO

Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports System.Runtime.Serialization.Formatters

Partial Friend Class TreeViewSelector
    Inherits System.Windows.Forms.UserControl

    Friend Delegate Sub ExecuteActionEventHandler(ByVal action As Integer)
    Friend Delegate Sub ExecuteCodeEventHandler(ByVal code As String, ByVal type As TreeEntry.EntryType)
    ''' <summary>
    ''' Carries the statement with its insert mode, language, the node's index and full path, and
    ''' the entry's path in the library.
    ''' </summary>
    Friend Delegate Sub ExecuteStatementAndReturnEventHandler(ByVal code As String, ByVal silent As Boolean, ByVal type As TreeEntry.EntryType, ByVal mode As TreeViewSelector.InsertMode, ByVal language As String, ByVal nodeIndex As Integer, ByVal QCPath As String, ByVal nodeFullPath As String)
    Friend Delegate Sub ExecuteStatementEventHandler(ByVal code As String, ByVal silent As Boolean, ByVal type As TreeEntry.EntryType, ByVal mode As TreeViewSelector.InsertMode, ByVal language As String, ByVal nodeIndex As Integer, ByVal QCPath As String, ByVal nodeFullPath As String)

    ''' <summary>
    ''' Chooses whether code is run in the console, placed in the console, or placed in the editor;
    ''' each handler in this file passes ConsoleExecute.
    ''' </summary>
    Friend Enum InsertMode As Integer
        ConsoleExecute = 0
        ConsoleInsert = 1
        EditorInsert = 2
    End Enum

    Friend Delegate Sub LoadNewPaneEventHandler(ByVal path As String)
    ''' <summary>
    ''' The handler fills code by reference, so the caller reads the console text back after raising
    ''' the event.
    ''' </summary>
    Friend Delegate Sub QueryConsoleTextEventHandler(ByRef code As String)
    Friend Delegate Sub QueryScriptPathEventHandler(ByRef Editor As UserControlEditorBase, ByRef path As String, ByRef code As String, ByVal getcode As Boolean)
    Friend Delegate Sub SavedEventHandler(ByVal path As String)
    Friend Delegate Sub eEmailSettingEventHandler()
    Friend Delegate Sub eSetBreakHandlerEventHandler()

    ''' <summary>
    ''' Only the three script-bearing entry types are uploaded; any other node type does nothing.
    ''' The wizard gets a cache copy rather than the library entry's own file. Any exception,
    ''' including one from having no selected node, is shown in a message box rather than logged.
    ''' </summary>
    Private Sub SubmitScriptToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubmitScriptToolStripMenuItem.Click
        Try

            Dim entry As TreeEntry = CType(Me.TreeView1.SelectedNode.Tag, TreeEntry)


            If entry.Type = TreeEntry.EntryType.OneLiner Or _
                entry.Type = TreeEntry.EntryType.EmbeddedScript Or _
                entry.Type = TreeEntry.EntryType.Script Then
                ' GetRandomFileName gives a name such as abcd1234.xyz, and ChangeExtension
                ' replaces its extension, so the result is the cache folder plus abcd1234.ps1.
                Dim filepath As String = IO.Path.ChangeExtension(IO.Path.Combine(_cachefolder, IO.Path.GetRandomFileName), "ps1")

                'DO RETRIEVE SCRIPT TO CACHE FOR EMBEDDED AND ONELINER.
                If entry.Type = TreeEntry.EntryType.OneLiner Or _
                    entry.Type = TreeEntry.EntryType.EmbeddedScript Then

                    ' The False argument makes the writer create or overwrite the file instead of
                    ' appending to it.
                    Dim streamwriter As System.IO.TextWriter = New IO.StreamWriter(filepath, False, GlobalData.DetectEncoding(filepath))
                    streamwriter.Write(entry.Content)
                    streamwriter.Close()

                End If

                ' For a linked script Content holds the source file path; the copy does not
                ' overwrite, so it throws if the random target already exists.
                If entry.Type = TreeEntry.EntryType.Script Then

                    'We copy the file to a temp location to be uploaded
                    IO.File.Copy(entry.Content, filepath)


                End If


                Dim wizard As New CommunityScripts.WizardUpload
                wizard.filepath = filepath
                wizard.UploadUserName = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.UploadUserName)
                wizard.UploadKey = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.UploadKey)
                ' ShowDialog blocks until the wizard closes. The name and key are then written
                ' back however it was closed, so whatever the user left in the wizard is kept for
                ' the next upload.
                wizard.ShowDialog()
                UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.UploadUserName, wizard.UploadUserName)
                UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.UploadKey, wizard.UploadKey)

            End If

        Catch ex As Exception
            ' Message, source and stack trace are joined on separate lines for the error box.
            Dim myerror As String = "Error :" & ex.Message & vbCrLf & ex.Source & _
            vbCrLf & ex.StackTrace

            MessageBoxEx.Show(myerror, "Unable to Submit Script", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Only a bare Enter starts a search; Enter with a modifier key gives a different KeyData and
    ''' is ignored. Errors are logged, not shown.
    ''' </summary>
    Private Sub ToolStripTextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox1.KeyDown
        If e.KeyData = Keys.Enter Then
            Try

                ' Both fields must be reset before each search. searchFound counts hits for the
                ' not-found message, and endSearch stops the recursion once the user declines to
                ' continue.
                searchFound = 0
                endSearch = False
                ' An empty box starts no search and shows no message.
                If ToolStripTextBox1.Text <> "" Then
                    ' The phrase is lower-cased once here, and SearchTree lower-cases each field
                    ' it compares, so matching ignores case.
                    SearchTree(ToolStripTextBox1.Text.ToLower, TreeView1.Nodes)

                    If searchFound = 0 Then
                        MessageBoxEx.Show("Cannot find '" & Me.ToolStripTextBox1.Text & "'", "QuickClick Library Find", MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
                    End If

                End If

            Catch ex As Exception
                Dim myerror As String = "Error :" & ex.Message & vbCrLf & ex.Source & _
                 vbCrLf & ex.StackTrace
                CLog.WriteLog(myerror)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Does the same as pressing Enter in the search box.
    ''' </summary>
    Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click

        Try

            searchFound = 0
            endSearch = False
            If ToolStripTextBox1.Text <> "" Then
                SearchTree(ToolStripTextBox1.Text.ToLower, TreeView1.Nodes)

                If searchFound = 0 Then
                    MessageBoxEx.Show("Cannot find '" & Me.ToolStripTextBox1.Text & "'", "QuickClick Library Find", MessageBoxButtons.OK, _
                        MessageBoxIcon.Information)


                End If

            End If

        Catch ex As Exception
            Dim myerror As String = "Error :" & ex.Message & vbCrLf & ex.Source & _
             vbCrLf & ex.StackTrace
            CLog.WriteLog(myerror)
        End Try


    End Sub
    ''' <summary>
    ''' Walks the tree depth first, testing each node before its children and its children before
    ''' later siblings. On a hit the node is revealed and selected, and the user is asked whether to
    ''' go on. For example, with root A holding children B and C, answering No at a hit on B ends
    ''' the search without looking at C.
    ''' </summary>
    Private Sub SearchTree(ByVal SearchPhase As String, ByVal nodes As TreeNodeCollection)

        For Each paNode As TreeNode In nodes
            ' The test below reads Content and Tags from the result, so each node walked must
            ' carry a TreeEntry with both set.
            Dim entry As TreeEntry = TryCast(paNode.Tag, TreeEntry)

            'search thru the node content, the name of the node itself, and the tags of the node.
            If entry.Content.ToLower.Contains(SearchPhase) Or paNode.Text.ToLower.Contains(SearchPhase) Or entry.Tags.ToLower.Contains(SearchPhase) Then
                searchFound += 1
                ' MessageBoxEx returns a DialogResult, which converts implicitly under Option
                ' Strict Off; No is 7 in both enums, so the comparison below matches a No click.
                Dim ask As MsgBoxResult
                paNode.EnsureVisible()
                Me.TreeView1.SelectedNode = paNode

                ask = MessageBoxEx.Show("Do you like to continue searching the tree?", "Search", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If ask = MsgBoxResult.No Then
                    endSearch = True
                End If
            End If


            ' Children are searched only while the user still wants to continue.
            If paNode.Nodes.Count > 0 AndAlso Not endSearch Then
                ' The phrase is read again from the search box for each deeper level.
                SearchTree(ToolStripTextBox1.Text.ToLower, paNode.Nodes)
            End If

            ' Checked after the recursive call too, so a No given deep in a subtree also ends the
            ' loop at every level above it.
            If endSearch Then Exit Sub
        Next

    End Sub

    ''' <summary>
    ''' Runs the selected entry remotely in console execute mode, as the toolbar Remote button does.
    ''' </summary>
    Private Sub ExecuteRemoteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteRemoteToolStripMenuItem.Click
        ExecuteRemoteCurrentNode(InsertMode.ConsoleExecute, False)
    End Sub

    Private Sub ToolStripButtonLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonLocal.Click

        ExecuteCurrentNode(InsertMode.ConsoleExecute, False, True)

    End Sub


    Private Sub ToolStripButtonRemote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonRemote.Click
        ExecuteRemoteCurrentNode(InsertMode.ConsoleExecute, False)
    End Sub


    Private Sub ToolStripMenuItemEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemEmail.Click
        EmailCurrentNode(InsertMode.ConsoleExecute, False)
    End Sub

    ''' <summary>
    ''' Opens the network-share browser preset to the default share, and scripts picked there reach
    ''' InsertScriptShare through eInsertScript. bSetHandler is set True before the modal dialog and
    ''' read again after it closes; eSetBreakHandler is raised only if it is still True.
    ''' </summary>
    Private Sub ToolStripButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click

        Dim frmGetFile As New GetNetworkScripts
        AddHandler frmGetFile.eInsertScript, AddressOf InsertScriptShare

        If frmGetFile Is Nothing OrElse frmGetFile.IsDisposed Then
            frmGetFile = New GetNetworkScripts
            AddHandler frmGetFile.eInsertScript, AddressOf InsertScriptShare

        End If

        frmGetFile.TextBoxXNetworkShareDir.Text = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.DefaultNetworkShare)

        frmGetFile.bSetHandler = True
        frmGetFile.ShowDialog()
        If frmGetFile.bSetHandler = True Then RaiseEvent eSetBreakHandler()

    End Sub

    ''' <summary>
    ''' Same browser as the toolbar button, but without the bSetHandler round trip, so
    ''' eSetBreakHandler is never raised here.
    ''' </summary>
    Private Sub ToolStripMenuItemGetShareScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemGetShareScript.Click

        Dim frmGetFile As New GetNetworkScripts
        AddHandler frmGetFile.eInsertScript, AddressOf InsertScriptShare

        If frmGetFile Is Nothing OrElse frmGetFile.IsDisposed Then
            frmGetFile = New GetNetworkScripts
            AddHandler frmGetFile.eInsertScript, AddressOf InsertScriptShare

        End If

        frmGetFile.TextBoxXNetworkShareDir.Text = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.DefaultNetworkShare)

        frmGetFile.ShowDialog()

    End Sub


    Private Sub ToolStripMenuItemDownloadCommunityScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDownloadCommunityScript.Click, ToolStripButton1.Click
        ' The gallery's scripts are fetched into the cache and listed in the Get Scripts window;
        ' those taken there are added to the library as downloaded scripts, blocked until trusted.
        If Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DoNotAskDownloadScript) AndAlso DevComponents.DotNetBar.MessageBoxEx.Show("Community scripts are written by other users and are not checked. Downloaded scripts are added to the library blocked: review a script and unblock it before you run it.", "Download Community Scripts", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) <> DialogResult.OK Then Return
        ' The title is the menu text with trailing dots removed, so a text ending in "Scripts..."
        ' gives a title ending in "Scripts".
        Dim frmGetFile As New GetNetworkScripts With {.Text = ToolStripMenuItemDownloadCommunityScript.Text.TrimEnd("."c)}
        ' Inserts only the picked entry's content under the given name, rather than going through
        ' InsertScriptShare.
        AddHandler frmGetFile.eInsertScript, Sub(name, entry) InsertScript(name, entry.Content)
        ' Clicking search once the window is shown lists the fetched scripts without a user click.
        AddHandler frmGetFile.Shown, Sub() frmGetFile.btnSearch.PerformClick()
        ' FetchScripts runs before the window opens, using a Community subfolder of the cache
        ' folder, and its return value becomes the directory the window searches.
        frmGetFile.TextBoxXNetworkShareDir.Text = CommunityScripts.MediaGalleryHelper.FetchScripts(Path.Combine(GlobalVars._cachefolder, "Community"))
        frmGetFile.ShowDialog()
    End Sub

    ''' <summary>
    ''' Publishing works on a cache copy in tempfilepath, which is deleted at the end whether the
    ''' user published, cancelled or hit an error inside the inner Try. Errors in the inner steps
    ''' are shown to the user, while a failure of the final cleanup is only logged.
    ''' </summary>
    Private Sub PublishNetworkToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PublishNetworkToolStripMenuItem.Click, ToolStripButton5.Click
        'If QC is an embedded script, then we will allow to save as to ps1 or psm1 extension
        'If QC is a script link, we will save in the extension type it currently points to.
        'If QC is oneliner, we will save only as ps1 
        'Regardless which extension, after user select desired path and entering name, the file will then save into the Network Share path.
        Try

            ' Used as the dialog's DefaultExt, which is appended when the typed name has no
            ' extension.
            Dim networkfileExt As String = ".ps1"

            Dim exts() As String = Split("*.ps1", "|")

            Dim isfilepathExisting As Boolean = False

            Dim tempfilepath As String = IO.Path.ChangeExtension(IO.Path.Combine(_cachefolder, IO.Path.GetRandomFileName), "ps1")

            Try

                Dim entry As TreeEntry = CType(Me.TreeView1.SelectedNode.Tag, TreeEntry)

                ' The node's full path is passed to dlgFileOption when the target file already
                ' exists.
                Dim qcpath As String = Me.TreeView1.SelectedNode.FullPath

                If entry.Type = TreeEntry.EntryType.EmbeddedScript Or _
                    entry.Type = TreeEntry.EntryType.Script Or _
                    entry.Type = TreeEntry.EntryType.OneLiner Then


                    If entry.Type = TreeEntry.EntryType.EmbeddedScript Or _
                        entry.Type = TreeEntry.EntryType.OneLiner Then

                        Dim streamwriter As System.IO.TextWriter = New IO.StreamWriter(tempfilepath, False, GlobalData.DetectEncoding(tempfilepath))
                        streamwriter.Write(entry.Content)
                        streamwriter.Close()

                    End If

                    If entry.Type = TreeEntry.EntryType.Script Then

                        'We copy the file to a temp location to be uploaded
                        IO.File.Copy(entry.Content, tempfilepath)

                    End If

                    With Me.SaveFileDialog1
                        .AddExtension = True
                        .CheckPathExists = True
                        .Filter = "All Supported Files|*.ps1;*.psm1|PowerShell Script|*.ps1|PowerShell Module|*.psm1"
                        .DefaultExt = networkfileExt

                        ' FilterIndex counts from 1, so 2 preselects the script-only filter rather
                        ' than All Supported Files.
                        .FilterIndex = 2
                        ' Overwrite prompting is off because an existing target is handed to
                        ' dlgFileOption below instead.
                        .OverwritePrompt = False
                        .RestoreDirectory = True
                        .InitialDirectory = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.DefaultNetworkShare)

                        .ShowHelp = False
                        .Title = "Publish Shared Script"
                        .ValidateNames = True
                        ' The entry's name seeds the file name shown in the dialog.
                        .FileName = entry.Name

                        ' Start the dialog and display it to the user
                        If .ShowDialog = DialogResult.OK Then
                            Try
                                Dim outputfilepath As String = SaveFileDialog1.FileName
                                Dim outputfilepathDir As String = IO.Path.GetDirectoryName(outputfilepath)

                                ' Write access is checked on the target directory before any copy;
                                ' without it the user gets a message and nothing is written.
                                If PermissionCheck.PermissionChecker.hasWritePermission(outputfilepathDir) Then


                                    ' An existing file is never overwritten directly: the temp
                                    ' copy, the target path and the node's path go to
                                    ' dlgFileOption.
                                    If IO.File.Exists(outputfilepath) Then

                                        Dim dlgOptions As New dlgFileOption
                                        dlgOptions.Setupdialog(tempfilepath, outputfilepath, qcpath)

                                        dlgOptions.ShowDialog()

                                    Else

                                        Try
                                            ' The copy does not overwrite; if a file appears at
                                            ' the target between the check and the copy, the
                                            ' exception is reported in a message box.
                                            IO.File.Copy(tempfilepath, outputfilepath)
                                        Catch ex As Exception

                                            Dim thisError As String = "Error :" & ex.Message & vbCrLf & ex.Source & _
                                            vbCrLf & ex.StackTrace

                                            MessageBoxEx.Show(thisError, "Unable to Publish Script", _
                                                            MessageBoxButtons.OK, MessageBoxIcon.Error)

                                        End Try

                                    End If

                                Else
                                    MessageBoxEx.Show("User did not have write access to directory " & outputfilepathDir & ". Please check with your system administrator for access right.", "Unable to Publish Script", MessageBoxButtons.OK, MessageBoxIcon.Error)

                                End If

                            Catch ex As Exception
                                Dim myerror As String = "Error :" & ex.Message & vbCrLf & ex.Source & _
                                vbCrLf & ex.StackTrace
                                CLog.WriteLog(myerror)
                            End Try

                        End If

                    End With


                End If

            Catch ex As Exception

                Dim myerror As String = "Error :" & ex.Message & vbCrLf & ex.Source & _
                vbCrLf & ex.StackTrace

                MessageBoxEx.Show(myerror, "Unable to Publish Script", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try

            ' Removes the cache copy on every path through the block above, including cancel and
            ' handled errors.
            If IO.File.Exists(tempfilepath) Then
                IO.File.Delete(tempfilepath)

            End If
        Catch ex As Exception
            Dim myerror As String = "Error :" & ex.Message & vbCrLf & ex.Source & _
            vbCrLf & ex.StackTrace
            CLog.WriteLog(myerror)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the blocked mark from the selected entry, restores its icon and saves the library.
    ''' "*BLOCKED" is 8 characters, so Substring(0, Length - 8) removes exactly that suffix: tags
    ''' "net*BLOCKED" become "net". Tags without the suffix are left as they are, so running this
    ''' again changes nothing further.
    ''' </summary>
    Private Sub TrustAssuranceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrustAssuranceToolStripMenuItem.Click



        Dim strMessage As String = ""

        Try
            Dim entry As TreeEntry = CType(Me.TreeView1.SelectedNode.Tag, TreeEntry)

            If entry.Tags.EndsWith("*BLOCKED") Then
                entry.Tags = entry.Tags.Substring(0, entry.Tags.Length - 8)

            End If


            If entry.Type = TreeEntry.EntryType.EmbeddedScript Then
                ' Embedded scripts get image index 3 and linked scripts index 2; one-liners and
                ' other types keep their current icon.
                Me.TreeView1.SelectedNode.ImageIndex = 3
                Me.TreeView1.SelectedNode.SelectedImageIndex = 3

            End If

            If entry.Type = TreeEntry.EntryType.Script Then


                Me.TreeView1.SelectedNode.ImageIndex = 2
                Me.TreeView1.SelectedNode.SelectedImageIndex = 2


            End If
            ' The Tag is assigned again and Save called so the cleared mark is written out with
            ' the library.
            Me.TreeView1.SelectedNode.Tag = entry
            Save()

        Catch ex As Exception
            Dim myerror As String = "Error :" & ex.Message & vbCrLf & ex.Source & _
            vbCrLf & ex.StackTrace
            CLog.WriteLog(myerror)
        End Try


    End Sub

End Class

''' <summary>
''' A TreeView whose window procedure answers the erase-background message itself. Setting Result to
''' zero without calling the base procedure skips the erase, so the control is only painted by its
''' normal repaint.
''' </summary>
<DoNotObfuscate()> Friend Class FFTV
    Inherits TreeView
    Protected Overloads Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' Suppress background erase to remove flicker on resize/maximize/restore.
        If m.Msg = WM_ERASEBKGND Then
            m.Result = IntPtr.Zero
        Else
            MyBase.WndProc(m)
        End If

    End Sub

    ''' <summary>
    ''' 0x14 is the Win32 message number for erasing a window's background.
    ''' </summary>
    Private Const WM_ERASEBKGND As Integer = &H14
End Class

''' <summary>
''' Resolves types during binary deserialization by comparing only the simple assembly name, the
''' text before the first comma, with the assemblies already loaded. A stored name such as "App,
''' Culture=neutral" therefore matches any loaded assembly whose full name starts with "App,",
''' whatever its other attributes. Returns Nothing when no loaded assembly matches.
''' </summary>
Class MyBinder
    Inherits SerializationBinder
    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        Dim typeToDeserialize As Type = Nothing
        ' The text before the first comma is the assembly's simple name.
        Dim sAssemblyName As String = assemblyName.Split(",")(0)
        ' Get  all the assemblies
        Dim _AssemblyArray As System.Reflection.Assembly() = AppDomain.CurrentDomain.GetAssemblies()
        Dim _Assembly As System.Reflection.Assembly
        For Each _Assembly In _AssemblyArray
            ' The first loaded assembly with the same simple name wins, and the loop stops there
            ' even if GetType finds no type in it.
            If sAssemblyName = _Assembly.FullName.Split(",")(0) Then
                typeToDeserialize = _Assembly.GetType(typeName)
                Exit For
            End If
        Next
        Return typeToDeserialize
    End Function


End Class
