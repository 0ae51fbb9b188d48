' Searches a chosen folder tree for PowerShell .ps1 and .psm1 files, filters them by file name,
' owner and comma-separated keywords, and shows the matches in a checkable tree that mirrors their
' folder paths. btnSearch_Click validates the input and calls SearchFolder, which passes each file
' to Addfile; Addfile builds a TreeEntry and places it through the recursive addnode. Checking
' nodes keeps selectcount in step, and btnDownload_Click walks the checked leaves with
' GetSelectScript, raising eInsertScript for each one. Hovering a node starts a timer whose tick
' fills and positions a separate tooltip form. All of these share rootnodekey, the key of the
' single root node.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Principal

Public Class GetNetworkScripts
    ''' <summary>
    ''' Raised once per checked script leaf by GetSelectScript, with either the leaf's path relative
    ''' to the root or only its file name, plus the TreeEntry stored in the node's Tag.
    ''' </summary>
    Friend Event eInsertScript(ByVal _scriptname As String, ByVal ShareEntry As TreeEntry)
    Public bSetHandler As Boolean = False
    ''' <summary>
    ''' Converts the Int32 handle back to an IntPtr. It is called with 0 (SW_HIDE) to hide the
    ''' tooltip, and with SW_SHOWNA to show it without activating it, so the tree keeps focus.
    ''' </summary>
    Private Shared Function ShowWindow(ByVal hwnd As Int32, ByVal nCmdShow As Int32) As Int32
        Return CInt(NativeAPI.Native.ShowWindow(New IntPtr(hwnd), nCmdShow))
    End Function
    Private Const SW_SHOWNA As Integer = 8

    ''' <summary>
    ''' Used with SWP_NOACTIVATE and an insert-after handle of 0 (HWND_TOP), so moving and resizing
    ''' the tooltip does not take focus from the form.
    ''' </summary>
    Friend Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
        Return NativeAPI.Native.SetWindowPos(hWnd, hWndInsertAfter, X, Y, cx, cy, uFlags)
    End Function

    Const SWP_NOACTIVATE As Integer = &H10
    Private _qtvisible As Boolean

    ''' <summary>
    ''' Tooltip form, created on the first timer tick that has a node to show. It is then reused and
    ''' only hidden, never recreated.
    ''' </summary>
    Private WithEvents f2 As treeTooltip
    ''' <summary>
    ''' Node under the mouse at the last hover; the timer tick prefers it over the tree's
    ''' SelectedNode.
    ''' </summary>
    Private _actualNode As TreeNode


    ''' <summary>
    ''' When True, SearchFolder returns at its next check and leaves the tree partly filled.
    ''' </summary>
    Private cancelled As Boolean = False
    ''' <summary>
    ''' Number of files added by the current search; zero makes SearchFolder disable the tree.
    ''' </summary>
    Private filecount As Integer
    ''' <summary>
    ''' Trimmed share path without a trailing backslash, for example "\\srv\share\" becomes
    ''' "\\srv\share". It is both the key and the text of the root node, and Addfile strips it from
    ''' file paths to get relative paths.
    ''' </summary>
    Private rootnodekey As String
    ''' <summary>
    ''' Count of checked leaf nodes, kept by TreeViewScript_AfterCheck; the download button is
    ''' enabled only while it is above zero.
    ''' </summary>
    Private selectcount As Integer = 0
    ''' <summary>
    ''' While True, AfterCheck assigns each child's Checked value even when it already matches the
    ''' parent; btnDownload_Click sets it around its reset of the tree.
    ''' </summary>
    Private bForceCheck As Boolean = False


    Private Sub ButtonXBrowseDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXBrowseDir.Click

        bSetHandler = True
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
        ' The message boxes below show the meaning of the TestPathPermission results: 0 is a
        ' missing share, 1 has no write permission and 2 is accepted. The dialog starts at the
        ' current path only when the result is above 0.
        If Me.TextBoxXNetworkShareDir.Text.Trim <> "" And GlobalData.TestPathPermission(Me.TextBoxXNetworkShareDir.Text.Trim) > 0 Then
            FolderBrowserDialog1.SelectedPath = Me.TextBoxXNetworkShareDir.Text.Trim
        Else
            FolderBrowserDialog1.SelectedPath = ""
        End If
        Dim bres As DialogResult = FolderBrowserDialog1.ShowDialog()
        If bres = Windows.Forms.DialogResult.OK Then
            Me.TextBoxXNetworkShareDir.Text = FolderBrowserDialog1.SelectedPath
            If Me.TextBoxXNetworkShareDir.Text.Length > 0 Then
                ' A warning here does not undo the choice; the selected path stays in the text
                ' box.
                Select Case GlobalData.TestPathPermission(Me.TextBoxXNetworkShareDir.Text)
                    Case 0
                        DevComponents.DotNetBar.MessageBoxEx.Show("Share does not exist.", "Get Network Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case 1
                        DevComponents.DotNetBar.MessageBoxEx.Show("Share does not have write permissions.", "Get Network Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case 2

                End Select
            End If
        End If
        btnSearch.Focus()

    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' Only result 0 blocks the search, so a share without write permission can still be
        ' searched.
        If GlobalData.TestPathPermission(Me.TextBoxXNetworkShareDir.Text) = 0 Then
            DevComponents.DotNetBar.MessageBoxEx.Show("Share is invalid.", "Get Network Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        ' Addfile matches keywords by plain substring, so these characters would only ever match
        ' themselves literally.
        If Me.TextBoxXKeyword.Text.Trim.Contains("*") Or Me.TextBoxXKeyword.Text.Trim.Contains("#") Or _
        Me.TextBoxXKeyword.Text.Trim.Contains("?") Then
            DevComponents.DotNetBar.MessageBoxEx.Show("Wildcard characters (*, #, ?) are not supported.", "Keyword Search", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Me.Cursor = Cursors.WaitCursor

        SearchFolder(Me.TextBoxXNetworkShareDir.Text)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub SearchFolder(ByVal path As String)

        ToolStripStatusLabelStatus.Text = path
        TreeViewScript.Enabled = True

        ' Lets the status label repaint and pending UI events run before the long enumeration
        ' starts.
        Application.DoEvents()
        If cancelled Then
            Return
        End If
        Try
            selectcount = 0
            ToolStripStatusLabelSelected.Text = "Selected: " & selectcount.ToString

            Me.TreeViewScript.Nodes.Clear()
            If Me.TextBoxXNetworkShareDir.Text.Trim.EndsWith("\") Then
                rootnodekey = Me.TextBoxXNetworkShareDir.Text.Trim.Substring(0, Me.TextBoxXNetworkShareDir.Text.Trim.Length - 1)
            Else
                rootnodekey = Me.TextBoxXNetworkShareDir.Text.Trim
            End If

            ' Image index 0 is the folder image; every later lookup finds this node through
            ' Nodes.Item(rootnodekey).
            TreeViewScript.Nodes.Add(rootnodekey, rootnodekey, 0)
            filecount = 0


            Dim filter As String = ""

            ' The file name box becomes the base of the search pattern: "Deploy" gives
            ' "Deploy.ps1". GetFiles wildcards typed into that box still work here. An empty box
            ' gives every .ps1 file.
            If Me.TextBoxXFilename.Text.Trim = "" Then
                filter = "*.ps1"
            Else
                filter = Me.TextBoxXFilename.Text.Trim & ".ps1"
            End If

            bForceCheck = False
            selectcount = 0
            Dim files() As String = Nothing
            ' With AllDirectories, one unreadable subfolder makes GetFiles throw for the whole
            ' tree. The Return skips the final count update and leaves only the root node.
            Try
                files = Directory.GetFiles(path, filter, SearchOption.AllDirectories)
            Catch ex As UnauthorizedAccessException
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, ex.Message & vbCrLf & vbCrLf & _
                            "You have supplied a Start Path path that includes directories, subdirectories or files that are not accessible." & vbCrLf & vbCrLf & _
                            "Please retry with another Start Path, relocate your scripts to a Start Path that does not contain access denial issues, or contact your Administrator to get access permissions.", "Search Files", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try

            If files IsNot Nothing Then

                For Each file As String In Directory.GetFiles(path, filter, SearchOption.AllDirectories)
                    Application.DoEvents()
                    If cancelled = True Then
                        Return
                    End If
                    ' A search pattern with a three-character extension also matches longer
                    ' extensions that start with it, so "*.ps1" would also return "x.ps1xml". This
                    ' check drops such files.
                    If Not file.EndsWith(".ps1", StringComparison.OrdinalIgnoreCase) Then
                        Continue For
                    End If
                    Addfile(file)
                Next
            End If

            files = Nothing
            Dim filter2 As String = ""

            ' Second pass for module files; the four-character ".psm1" pattern matches that
            ' extension exactly, so no extension check is needed in this loop.
            If Me.TextBoxXFilename.Text.Trim = "" Then
                filter2 = "*.psm1"
            Else
                filter2 = Me.TextBoxXFilename.Text.Trim & ".psm1"

            End If
            selectcount = 0

            Try
                files = Directory.GetFiles(path, filter2, SearchOption.AllDirectories)
            Catch ex As UnauthorizedAccessException
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, ex.Message & vbCrLf & vbCrLf & _
                            "You have supplied a Start Path path that includes directories, subdirectories or files that are not accessible." & vbCrLf & vbCrLf & _
                            "Please retry with another Start Path, relocate your scripts to a Start Path that does not contain access denial issues, or contact your Administrator to get access permissions.", "Search Files", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
            If files IsNot Nothing Then
                For Each file2004 As String In files
                    Application.DoEvents()
                    If cancelled = True Then
                        Return
                    End If
                    Addfile(file2004)
                Next
            End If

        Catch ex As Exception
            ' Any other failure, such as a missing folder, is logged and shown, and the counts
            ' below still report the files added before it.
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            DevComponents.DotNetBar.MessageBoxEx.Show(Me, ex.Message, "Search Files", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ToolStripStatusLabelStatus.Text = ""
        ToolStripStatusLabelCount.Text = "Found: " & filecount.ToString
        If filecount = 0 Then
            TreeViewScript.Enabled = False
        Else
            TreeViewScript.Nodes.Item(rootnodekey).ExpandAll()
        End If

    End Sub

    ''' <summary>
    ''' Adds one file to the tree if it passes the owner and keyword filters. It counts the file in
    ''' filecount only when the file is actually added.
    ''' </summary>
    Private Sub Addfile(ByVal file As String)
        Dim finfo As System.IO.FileInfo
        ToolStripStatusLabelStatus.Text = file

        ' The owner's user name comes from Mono.Unix and is lower-cased, which makes the owner
        ' comparison below case-insensitive.
        Dim fowner As String = New Mono.Unix.UnixFileInfo(file).OwnerUser.UserName.ToLower

        If Me.TextBoxXOwner.Text.Trim <> "" Then
            Dim ownerkey As String = Me.TextBoxXOwner.Text.Trim.ToLower
            ' "*adm*" keeps owners containing "adm", "*adm" keeps owners ending with it and "adm*"
            ' keeps owners starting with it; without an asterisk the name must match exactly. An
            ' asterisk only in the middle, as in "a*b", fits no branch, so every owner passes.
            If ownerkey.Contains("*") Then
                If ownerkey.StartsWith("*") And ownerkey.EndsWith("*") Then
                    If Not fowner.Contains(ownerkey.Replace("*", "")) Then
                        Return
                    End If
                ElseIf ownerkey.StartsWith("*") Then
                    If Not fowner.EndsWith(ownerkey.Replace("*", "")) Then
                        Return
                    End If
                ElseIf ownerkey.EndsWith("*") Then
                    If Not fowner.StartsWith(ownerkey.Replace("*", "")) Then
                        Return
                    End If
                End If
            ElseIf ownerkey <> fowner Then
                Return
            End If

        End If

        Dim fcontent As String = ""
        Dim encodingtype As Integer = -1
        Dim cownerformat As String = ""

        Try
            ' The file is read with the encoding GlobalData.DetectEncoding reports. A file that
            ' cannot be read is logged and skipped, so it is not counted.
            fcontent = My.Computer.FileSystem.ReadAllText(file, GlobalData.DetectEncoding(file)).Trim
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Return
        End Try


        If Me.TextBoxXKeyword.Text.Trim <> "" Then

            Dim bfound As Boolean = False


            Dim sep() As String = {","}
            ' Keywords are ORed and compared case-insensitively: "get-item, Remove" keeps a file
            ' that contains either one. An entry made only of spaces trims to "", which every file
            ' contains.
            Dim words() As String = Me.TextBoxXKeyword.Text.Trim.Split(sep, System.StringSplitOptions.RemoveEmptyEntries)

            For Each word As String In words
                If fcontent.ToLower.Contains(word.ToLower.Trim) Then
                    bfound = True
                End If
            Next
            If Not bfound Then
                Return
            End If
        End If

        Dim fentry As New TreeEntry
        fentry.Name = ""
        fentry.Content = ""
        fentry.Origin = ""
        fentry.Description = ""

        finfo = New IO.FileInfo(file)

        fentry.Origin = file
        fentry.Content = fcontent
        fentry.Modified = finfo.LastWriteTime
        fentry.Created = finfo.CreationTime
        ' Tags holds the owner name; the same owner and dates also go into the description text
        ' shown in the tooltip.
        fentry.Tags = fowner

        Dim sFormat As String = ""
        sFormat &= "Owner : " & fowner & vbCrLf
        sFormat &= "Modify date : " & finfo.LastWriteTime.ToString & vbCrLf
        sFormat &= "Create date : " & finfo.CreationTime.ToString

        If finfo.IsReadOnly Then
            sFormat &= vbCrLf & "ReadOnly"
        End If

        fentry.Description = sFormat
        ' Stripping the root makes the path relative: "\\srv\share\a\b.ps1" becomes "\a\b.ps1",
        ' which addnode turns into folder "a" holding leaf "b.ps1".
        addnode(file.Replace(rootnodekey, ""), TreeViewScript.Nodes.Item(rootnodekey), fentry)

        filecount = filecount + 1
        ToolStripStatusLabelCount.Text = "Found: " & filecount.ToString
    End Sub


    ''' <summary>
    ''' Splits the path into at most two parts, the first segment and the rest, with empty entries
    ''' dropped. An existing child folder with that key is reused, or a new one with the folder
    ''' image is added, and the method recurses on the rest. The last segment becomes a leaf with
    ''' image 3 whose Tag is the entry. If the split yields nothing, s(0) throws and the catch shows
    ''' the message.
    ''' </summary>
    Sub addnode(ByVal nodedef As String, ByVal parentnode As TreeNode, ByVal tentry As TreeEntry)
        Try
            Dim sep() As String = {"\", "/"}
            Dim s() As String = nodedef.Split(sep, 2, System.StringSplitOptions.RemoveEmptyEntries)
            If s.Length > 1 Then

                ' Find with False searches only direct children by key, and folder nodes are keyed
                ' by their own name, so each folder level is created only once.
                Dim tn() As TreeNode = parentnode.Nodes.Find(s(0).Trim, False)
                If tn.Length > 0 Then
                    addnode(s(1), tn(0), tentry)
                Else
                    addnode(s(1), parentnode.Nodes.Add(s(0).Trim, s(0).Trim, 0), tentry)
                End If
            Else

                Dim nfile As TreeNode = parentnode.Nodes.Add(s(0).Trim, s(0).Trim, 3)
                nfile.SelectedImageIndex = 3
                nfile.Tag = tentry
            End If
        Catch vbe As Exception
            DevComponents.DotNetBar.MessageBoxEx.Show(vbe.Message, "Get Network Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' The search button stays disabled for blank text or text ending in ":", so a bare drive such
    ''' as "C:" cannot be searched.
    ''' </summary>
    Private Sub TextBoxXNetworkShareDir_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxXNetworkShareDir.TextChanged
        Me.btnSearch.Enabled = False

        If Me.TextBoxXNetworkShareDir.Text Is Nothing Then
            Return
        End If
        If Me.TextBoxXNetworkShareDir.Text.Trim = "" Then
            Return
        End If
        If Me.TextBoxXNetworkShareDir.Text.EndsWith(":") Then
            Return
        End If
        Me.btnSearch.Enabled = True

    End Sub

    Private Sub TextBoxXFilename_ButtonCustomClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxXFilename.ButtonCustomClick
        TextBoxXFilename.Text = ""
    End Sub


    Private Sub TextBoxXOwner_ButtonCustomClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxXOwner.ButtonCustomClick
        TextBoxXOwner.Text = ""
    End Sub

    Private Sub TextBoxXKeyword_ButtonCustomClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxXKeyword.ButtonCustomClick
        TextBoxXKeyword.Text = ""
    End Sub

    Private Sub TreeViewScript_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewScript.AfterCheck
        TreeViewScript.SuspendLayout()
        ' Setting a child's Checked raises AfterCheck for that child, so a change on a folder
        ' cascades down to every leaf. Only leaves change selectcount, so it counts checked
        ' leaves, not folders.
        If e.Node.Nodes.Count > 0 Then
            For Each tn As TreeNode In e.Node.Nodes
                If tn.Checked <> e.Node.Checked Then
                    tn.Checked = e.Node.Checked
                End If
                If bForceCheck Then
                    tn.Checked = e.Node.Checked
                End If
            Next
        Else
            If e.Node.Checked Then
                selectcount += 1
            Else
                selectcount -= 1
            End If
            If selectcount > 0 Then
                btnDownload.Enabled = True
            Else
                btnDownload.Enabled = False
            End If

        End If
        ToolStripStatusLabelSelected.Text = "Selected: " & selectcount.ToString
        TreeViewScript.ResumeLayout()

    End Sub

    Private Sub TreeViewScript_NodeMouseHover(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseHoverEventArgs) Handles TreeViewScript.NodeMouseHover
        refreshTooltip(e.Node)
    End Sub

    ''' <summary>
    ''' Hides any visible tooltip and restarts a 300 ms timer, so the tooltip appears only after the
    ''' mouse rests on a node.
    ''' </summary>
    Public Sub refreshTooltip(ByVal node As TreeNode)
        HideTooltip()
        _actualNode = node
        TimerTooltip.Interval = 300
        TimerTooltip.Enabled = True
    End Sub

    Public Sub HideTooltip()
        If Tooltipglobals.linkclicked = True Then
            Tooltipglobals.linkclicked = False
        End If
        TimerTooltip.Enabled = False
        If f2 IsNot Nothing Then
            Call ShowWindow(f2.Handle.ToInt32, 0)
            _qtvisible = False
        End If
    End Sub

    ''' <summary>
    ''' The timer is one-shot: the first thing the tick does is disable it, and refreshTooltip
    ''' re-arms it.
    ''' </summary>
    Private Sub TimerTooltip_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerTooltip.Tick
        Dim bOnLeft As Boolean = False
        Dim squeeze As Integer = -1
        Dim spaceleft As Integer = -1
        TimerTooltip.Enabled = False

        If TreeViewScript.SelectedNode Is Nothing And _actualNode Is Nothing Then
            If f2 IsNot Nothing Then
                Call ShowWindow(f2.Handle.ToInt32, 0)
                _qtvisible = False
            End If
            Return
        End If
        If f2 Is Nothing Then
            f2 = New treeTooltip()
        End If

        Dim anode As TreeNode
        If _actualNode Is Nothing Then
            anode = TreeViewScript.SelectedNode
        Else
            anode = _actualNode
        End If

        Try

            If anode.Text = "" Then
                Call ShowWindow(f2.Handle.ToInt32, 0)
                _qtvisible = False

                Return
            End If

            Dim screen As System.Drawing.Rectangle = SystemInformation.VirtualScreen
            Dim width As Int32 = screen.Width
            Dim ctlPos As Point = TreeViewScript.PointToScreen(New Point(TreeViewScript.Left, TreeViewScript.Top))

            spaceleft = ctlPos.X
            ' squeeze is the screen space to the right of the tree and spaceleft the space to its
            ' left.
            squeeze = width - (ctlPos.X + TreeViewScript.Width)
            bOnLeft = (spaceleft > squeeze)

            Dim aX As Integer = 0
            Dim pos As Point = New Point(aX, anode.Bounds.Top)
            Dim tt As String = ""
            Dim tentry As TreeEntry
            tentry = anode.Tag
            ' Folder nodes carry no TreeEntry, so hovering them shows nothing; refreshTooltip has
            ' already hidden the previous tooltip.
            If tentry Is Nothing Then

                Return
            End If


            ' The text is escaped before it goes into the markup, so script content containing "<"
            ' or "&" is shown literally instead of being read as tags.
            tt = ActiproSoftware.SyntaxEditor.IntelliPrompt.EscapeMarkupText(tentry.Origin) & "<br/><span style=""color:DarkGray"">" & ActiproSoftware.SyntaxEditor.IntelliPrompt.EscapeMarkupText(tentry.Description) & "</span>"
            tt &= "<br/><br/><span style=""font-family:Courier New;color:Green"">" & ActiproSoftware.SyntaxEditor.IntelliPrompt.EscapeMarkupText(tentry.Content) & "</span>"

            ' The tooltip width is the larger free side, capped at 600 px. For example, on a 1920
            ' px screen with the tree at X 100 and 400 px wide, squeeze is 1420, spaceleft is 100,
            ' and the cap gives 600.
            Dim maxdim As Integer = Math.Max(squeeze, spaceleft)
            If maxdim > 600 Then
                maxdim = 600
            End If
            f2.MarkupLabel1.MaxWidth = maxdim

            f2.MarkupLabel1.Text = tt
            ' Places the tooltip 15 px right of the node's text at the node's top, in tree
            ' coordinates, before converting the point to screen coordinates.
            pos.X = pos.X + (anode.Bounds.Right + 15)
            pos = TreeViewScript.PointToScreen(pos)


            SetWindowPos(f2.Handle, CType(0, IntPtr), pos.X, pos.Y, f2.MarkupLabel1.GetPreferredSize.Width + 2, f2.MarkupLabel1.GetPreferredSize.Height, SWP_NOACTIVATE)

            Call ShowWindow(f2.Handle.ToInt32, SW_SHOWNA)
            _qtvisible = True
        Catch vbe As Exception
            CLog.WriteLog("Error :" & vbe.Message & vbCrLf & vbe.Source & vbCrLf & vbe.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' The tooltip stays open when the mouse leaves the tree onto the tooltip form itself; leaving
    ''' anywhere else hides it.
    ''' </summary>
    Private Sub TreeViewScript_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeViewScript.MouseLeave
        Dim mPos As Point = Control.MousePosition
        Dim fpPos As Point
        If f2 Is Nothing Then
            Return
        End If
        fpPos = f2.Location

        If (mPos.Y >= fpPos.Y And mPos.Y <= (fpPos.Y + f2.Height) And _
                 (mPos.X >= fpPos.X) And mPos.X <= (fpPos.X + f2.Width)) Then
            Return
        End If

        HideTooltip()
    End Sub

    Private Sub TreeViewScript_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeViewScript.Leave
        HideTooltip()
    End Sub


    ''' <summary>
    ''' Recurses through folder nodes and raises eInsertScript for each checked leaf. When the
    ''' leaf's folder is also checked, the name is the path relative to the root, for example
    ''' "\a\b.ps1"; otherwise it is only the node name, "b.ps1".
    ''' </summary>
    Public Sub GetSelectScript(ByVal anode As TreeNode)

        If anode Is Nothing Then
            Return
        ElseIf anode.Nodes.Count = 0 Then
            Return
        End If
        For Each tn As TreeNode In anode.Nodes
            If tn.Nodes.Count > 0 Then
                GetSelectScript(tn)
            ElseIf tn.Checked Then
                'Get file
                If tn.Parent.Checked Then
                    RaiseEvent eInsertScript(tn.FullPath.Replace(TreeViewScript.Nodes.Item(rootnodekey).FullPath, ""), tn.Tag)
                Else
                    RaiseEvent eInsertScript(tn.Name, tn.Tag)
                End If
            End If
        Next

    End Sub


    Private Sub btnDownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDownload.Click
        ' The events must be raised before the tree is unchecked below, because GetSelectScript
        ' reads the checked state.
        GetSelectScript(TreeViewScript.Nodes.Item(rootnodekey))
        bForceCheck = True
        ' Unchecking the root cascades through AfterCheck to every node. selectcount is then set
        ' to zero regardless of what the cascade left.
        TreeViewScript.Nodes.Item(rootnodekey).Checked = False
        btnDownload.Enabled = False
        selectcount = 0
        ToolStripStatusLabelSelected.Text = "Selected: " & selectcount.ToString
        bForceCheck = False

        If chkCloseOnDownload.Checked Then

            Me.Close()
        End If

    End Sub

End Class
