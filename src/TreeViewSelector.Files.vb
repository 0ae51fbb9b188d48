' Saves the tree to a file, shows a hover tooltip for tree nodes, and turns an embedded script
' entry into an external script file. Save serializes the tree and, unless exporting, records the
' current path and raises Saved. The tooltip timer builds markup from the node's TreeEntry
' according to its type, then sizes and places the tooltip window beside the tree, on the left
' when the tooltip does not fit on the right and there is more room on the left. ExbedEntry writes
' embedded content to disk, using save dialogs when needed, makes the entry an external Script
' that points at the written file, saves the tree, and moves editor database rows to the new file
' name. SaveFile, the two dialog helpers, ReadTextFile and RemoveBlankLines are shared by these
' paths.
Imports DevComponents.DotNetBar
Imports System.Xml
Imports System.Text
Imports System.DirectoryServices
Imports System.Data.DataRow
Imports ActiproSoftware.SyntaxEditor
Imports System.Runtime.InteropServices

' ReSharper disable once CheckNamespace
Partial Class TreeViewSelector
    Inherits UserControl

    ''' <summary>
    ''' A read-only target only produces a notice here; SerializeTreeView is still called, and any
    ''' exception it throws is logged by the catch below.
    ''' </summary>
    Friend Sub Save(path As String, Optional exporting As Boolean = False)
        Try
            Dim f As IO.FileInfo = New IO.FileInfo(path)
            If f.Exists Then
                If f.IsReadOnly Then
                    MessageBoxEx.Show("Solution Set file [" & path & "] is marked read only. Unable to save it.", "Read only", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            SerializeTreeView(TreeView1, path, exporting)
            ' An export writes a copy without rebinding the control, so _curPath keeps pointing at
            ' the working file and no Saved event is raised.
            If Not exporting Then
                _curPath = path
                ' The event text is the parent navigation item's caption, a newline, then the
                ' path. If Parent is not a NavigationPanePanel, the cast throws and the catch logs
                ' it after _curPath has already changed.
                RaiseEvent Saved(CType(Parent, NavigationPanePanel).ParentItem.Text & vbNewLine & _curPath)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace) ' handle exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the folder that holds the executable, not the executable's own path.
    ''' </summary>
    Friend Overloads Function GetXMLPath() As String
        Return IO.Path.GetDirectoryName(Application.ExecutablePath)
    End Function

    ''' <summary>
    ''' The timer is one-shot: it disables itself first, so each start produces at most one tooltip
    ''' update. _actualNode takes precedence over the selected node when both are set.
    ''' </summary>
    Private Sub TimerTooltip_Tick(sender As Object, e As EventArgs) Handles TimerTooltip.Tick
        Dim isWider As Boolean = False
        Dim leftb As Integer = -1
        Dim rightb As Integer = -1

        TimerTooltip.Enabled = False

        ' With no node to describe, any existing tooltip window is hidden and _qtvisible is
        ' cleared so the rest of the control sees it as closed.
        If TreeView1.SelectedNode Is Nothing AndAlso (_actualNode Is Nothing) Then
            If f2 IsNot Nothing Then
                ShowWindow(f2.Handle, 0)
                _qtvisible = False
            End If
            Exit Sub
        End If

        ' The tooltip window is created on first use and reused by every later tick.
        If f2 Is Nothing Then f2 = New treeTooltip

        Dim n As TreeNode
        If _actualNode Is Nothing Then
            n = TreeView1.SelectedNode
        Else
            n = _actualNode
        End If

        Try
            If n.Text = "" Then
                ShowWindow(f2.Handle, 0)
                _qtvisible = False
                Exit Sub
            End If

            ' leftb is the space from the left edge of the virtual screen to the tree, and rightb
            ' is the space past its right edge. For example, screen width 1920, tree at x 1500 and
            ' width 300 give leftb 1500 and rightb 120.
            Dim screenW = SystemInformation.VirtualScreen.Width
            Dim p = TreeView1.PointToScreen(New Point(TreeView1.Left, TreeView1.Top))
            leftb = p.X
            rightb = screenW - (p.X + TreeView1.Width)

            isWider = leftb > rightb

            ' Y starts at the node's top in tree client coordinates and is converted to screen
            ' coordinates only after X is chosen below.
            Dim pos = New Point(0, n.Bounds.Top)
            Dim markup = ""

            ' A Tag of another type makes DirectCast throw, which the outer catch logs. A Nothing
            ' tag is replaced by a default entry so the Select still runs.
            Dim entry = DirectCast(n.Tag, TreeEntry)

            If entry Is Nothing Then
                entry = New TreeEntry
            End If

            Select Case entry.Type
                Case TreeEntry.EntryType.Folder
                    ' User text is escaped so markup characters in descriptions are shown
                    ' literally instead of being parsed by the label.
                    If Not entry.Description = "" Then
                        markup = IntelliPrompt.EscapeMarkupText(entry.Description)
                    Else
                        markup = "<span style=""color: green;"">This container has no description.</span>"
                    End If
                Case TreeEntry.EntryType.OneLiner
                    ' One-liner content is pipe-separated; each segment goes on its own line with
                    ' the pipe kept at the end of the previous line, so "a|b" becomes "a|<br/>b".
                    Dim lines = entry.Content.Split("|"c)
                    Dim preview = ""
                    Dim pipe = ""
                    For Each l In lines
                        preview &= pipe & IntelliPrompt.EscapeMarkupText(l)
                        pipe = "|<br/>"
                    Next
                    Dim shortcut = ""
                    If Not entry.Shortcut = "" Then
                        shortcut = "Shortcut: <b>" & IntelliPrompt.EscapeMarkupText(entry.Shortcut) & "</b><br/>"
                    End If

                    Dim txt As String
                    If Not entry.Description = "" Then
                        txt = IntelliPrompt.EscapeMarkupText(entry.Description)
                        markup = shortcut & txt & "<br/><span style=""font-family:Courier New;color:Green"">" & preview & "</span>"
                    Else
                        markup = shortcut & "One-Liner:<br/><span style=""font-family:Courier New;color:Green"">" & preview & "</span>"
                    End If
                Case TreeEntry.EntryType.Script
                    Dim preview = ""
                    Dim sigStatus = -1
                    Dim sigSt = ""
                    Dim redf = ""
                    If entry.Tags.EndsWith("*BLOCKED") Then redf = "<br/><span style=""color:Red"">Script is blocked. Unblock using the Context Menu or Properties dialog.</span><br/>"
                    Try
                        ' For a Script entry, Content holds a file path. A missing file leaves the
                        ' preview empty while the path is still shown below.
                        If IO.File.Exists(entry.Content) Then
                            preview = My.Computer.FileSystem.ReadAllText(entry.Content, Encoding.UTF8).Trim
                        End If
                        ' The signature marker is found case-insensitively. Only a match after
                        ' index 0 is cut, and the cut also drops the character just before the
                        ' marker: a marker at index 50 keeps the first 49 characters. Only this
                        ' branch adds the signed note.
                        sigStatus = preview.ToLower.IndexOf("# SIG # Begin signature block".ToLower)
                        If sigStatus > 0 Then
                            preview = preview.Substring(0, sigStatus - 1)
                            sigSt = "<br/><span style=""color:Blue"">File is digitally signed.</span>"
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace) ' handle exception
                    End Try
                    ' Trailing line breaks are stripped before the 3000-character cap, so the
                    ' limit counts visible text. Longer previews get "..." appended.
                    preview = RemoveBlankLines(preview)
                    If preview.Length > 3000 Then
                        preview = preview.Substring(0, 3000) & "..."
                    End If
                    Dim shortcut = ""
                    If Not entry.Shortcut = "" Then
                        shortcut = "Shortcut: <b>" & IntelliPrompt.EscapeMarkupText(entry.Shortcut) & "</b><br/>"
                    End If
                    If Not entry.Description = "" Then
                        markup = redf & shortcut & IntelliPrompt.EscapeMarkupText(entry.Description) & "<br/><span style=""color:DarkGray"">" & IntelliPrompt.EscapeMarkupText(entry.Content) & "</span><br/><br/><span style=""font-family:Courier New;color:Green"">" & IntelliPrompt.EscapeMarkupText(preview) & "</span>" & sigSt
                    Else
                        markup = redf & shortcut & "External Script:<br/><span style=""color:DarkGray"">" & IntelliPrompt.EscapeMarkupText(entry.Content) & "</span><br/><br/><span style=""font-family:Courier New;color:Green"">" & IntelliPrompt.EscapeMarkupText(preview) & "</span>" & sigSt
                    End If
                ' For an embedded script, Content is the script text itself. The signature is cut
                ' the same way, but no signed note or shortcut line is added.
                Case TreeEntry.EntryType.EmbeddedScript
                    Dim sigStatus = -1
                    Dim preview = entry.Content.Trim
                    Dim redf = ""
                    If entry.Tags.EndsWith("*BLOCKED") Then redf = "<br/><span style=""color:Red"">Script is blocked. Unblock using the Context Menu or Properties dialog.</span><br/>"
                    Try
                        sigStatus = preview.ToLower.IndexOf("# SIG # Begin signature block".ToLower)
                        If sigStatus > 0 Then
                            preview = preview.Substring(0, sigStatus - 1)
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace) ' handle exception
                    End Try
                    preview = RemoveBlankLines(preview)
                    If preview.Length > 3000 Then
                        preview = preview.Substring(0, 3000) & "..."
                    End If
                    If Not entry.Description = "" Then
                        markup = redf & IntelliPrompt.EscapeMarkupText(entry.Description) & "<br/><span style=""font-family:Courier New;color:Green"">" & IntelliPrompt.EscapeMarkupText(preview) & "</span>"
                    Else
                        markup = redf & "Embedded Script:<br/><span style=""font-family:Courier New;color:Green"">" & IntelliPrompt.EscapeMarkupText(preview) & "</span>"
                    End If
            End Select

            ' The label may be as wide as the larger side gap, but a gap over 2000 pixels is
            ' reduced to 600. For example, leftb 2500 and rightb 100 give 600.
            Dim mw = Math.Max(rightb, leftb)
            If mw > 2000 Then mw = 600

            f2.MarkupLabel1.MaxWidth = mw
            f2.MarkupLabel1.Text = markup
            ' The preferred size is read after MaxWidth and Text are set, so it reflects the
            ' wrapped markup.
            Dim d2 = f2.MarkupLabel1.GetPreferredSize()

            ' Fix for small screens

            If d2.Width > rightb AndAlso leftb > rightb Then
                ' Left placement starts 30 pixels left of the node, then shifts the window left by
                ' its full width plus 10, so its right edge sits just before the node.
                pos.X += n.Bounds.Left - 30
                pos = TreeView1.PointToScreen(pos)
                SetWindowPos(f2.Handle, IntPtr.Zero, pos.X - f2.MarkupLabel1.GetPreferredSize().Width - 10, pos.Y, f2.MarkupLabel1.GetPreferredSize().Width + 2, f2.MarkupLabel1.GetPreferredSize().Height, &H10)
            Else
                ' Right placement puts the window's left edge 15 pixels past the node's right
                ' edge. The window width is the label's preferred width plus 2.
                pos.X += n.Bounds.Right + 15
                pos = TreeView1.PointToScreen(pos)
                SetWindowPos(f2.Handle, IntPtr.Zero, pos.X, pos.Y, f2.MarkupLabel1.GetPreferredSize().Width + 2, f2.MarkupLabel1.GetPreferredSize().Height, &H10)
            End If

            ShowWindow(f2.Handle, 8)
            _qtvisible = True
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace) ' handle exception
        End Try
    End Sub

    ''' <summary>
    ''' Only trailing line breaks are removed; blank lines inside the text stay. The first loop
    ''' strips CRLF pairs and the second strips any leftover lone CR or LF, so "x" &amp; vbLf &amp;
    ''' vbLf becomes "x".
    ''' </summary>
    Private Function RemoveBlankLines(ByVal text As String) As String
        While text.EndsWith(vbNewLine)
            Try
                text = text.Substring(0, text.Length - 2)
            Catch ex As Exception
                Exit While
            End Try
        End While
        Do While text.EndsWith(vbCr) OrElse text.EndsWith(vbLf)
            Try
                text = text.Substring(0, text.Length - 1)
            Catch ex As Exception
                Exit Do
            End Try
        Loop
        Return text
    End Function


    ''' <summary>
    ''' The encoding comes from GlobalData.DetectEncoding. Any failure yields an empty string, so a
    ''' caller comparing file text against non-empty content treats an unreadable file as different.
    ''' </summary>
    Private Function ReadTextFile(path As String) As String
        Dim result As String = ""
        Try
            Dim sr As IO.StreamReader = FileIO.FileSystem.OpenTextFileReader(path, GlobalData.DetectEncoding(path))
            result = sr.ReadToEnd()
            sr.Close()
        Catch ex2 As Exception
            CLog.WriteLog("Error :" & ex2.Message & vbNewLine & ex2.Source & vbNewLine & ex2.StackTrace) ' handle exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns True only when an embedded script has been written to disk, converted to an external
    ''' Script entry, and its editor rows have been rekeyed. Every other outcome, including
    ''' cancelled dialogs, returns False.
    ''' </summary>
    Public Function ExbedEntry() As Boolean
        Try
            Dim icon As Integer = 2

            Try
                If Not TreeView1.SelectedNode Is Nothing Then
                    Dim entry As TreeEntry = DirectCast(TreeView1.SelectedNode.Tag, TreeEntry)
                    icon = 5

                    Dim path As String = ""
                    Dim filter As String = ""
                    Dim lang As String = ""

                    ' The language picks the dialog filter, the default extension and the node
                    ' icon: ".vbs" gives 9, ".ps1" or an empty language gives 5, and any other
                    ' language gives 14 with no default extension.
                    Select Case entry.Language.ToLower
                        Case ".vbs"
                            lang = ".vbs"
                            filter = "All Supported Files|*.ps1;*.vbs|VBScript Script|*.vbs"
                            icon = 9
                        Case "", ".ps1"
                            lang = ".ps1"
                            filter = "All Supported Files|*.ps1;*.vbs|PowerShell Script|*.ps1"
                        Case Else
                            lang = ""
                            filter = "All Files|*.*"
                            icon = 14
                    End Select

                    If entry.Type = TreeEntry.EntryType.EmbeddedScript Then

                        ' An entry with no recorded Origin always asks for a location, using the
                        ' entry name as the default file name.
                        If entry.Origin = "" Then
                            path = AskForPathSave("Save As", filter, entry.Name, lang)
                            If path = "" Then Return False
                            If Not SaveFile(path, entry.Content) Then Return False
                        Else
                            If IO.File.Exists(entry.Origin) Then
                                path = entry.Origin
                                ' If the file on disk already matches the embedded content,
                                ' nothing is written; path stays at Origin and the conversion
                                ' still happens. Otherwise the options dialog decides:
                                ' RadioButton1 writes to Origin (or asks for a new path if it is
                                ' read-only), RadioButton2 asks for a new path, and with neither
                                ' checked nothing is written but the conversion still proceeds.
                                If ReadTextFile(entry.Origin) <> entry.Content Then
                                    Dim dlg As New dlgOverwriteOptions()
                                    Dim ss = dlg.ShowDialog
                                    If ss = DialogResult.Cancel Then
                                        ' Exit Function returns the default False, so a cancel
                                        ' leaves the entry embedded and unchanged.
                                        Exit Function
                                    End If
                                    If dlg.RadioButton1.Checked Then
                                        Dim f As IO.FileInfo = New IO.FileInfo(path)
                                        If f.IsReadOnly Then
                                            MessageBoxEx.Show(path & " is mark as read only, cannot be overwritten.", "Readonly", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            path = AskForPathSave("Save As", filter, "", lang)
                                            If path.Trim = "" Then Exit Function
                                            If Not SaveFile(path, entry.Content) Then Return False
                                        Else
                                            If Not SaveFile(path, entry.Content) Then Return False
                                        End If
                                    ElseIf dlg.RadioButton2.Checked Then
                                        path = AskForPathSave("Save As", filter, "", lang)
                                        If path.Trim = "" Then Exit Function
                                        If Not SaveFile(path, entry.Content) Then Return False
                                    End If
                                End If
                            Else
                                ' When Origin no longer exists but its folder does, the file is
                                ' recreated there without a prompt. Otherwise the user is asked.
                                path = entry.Origin
                                If IO.Directory.Exists(IO.Path.GetDirectoryName(path)) Then
                                    If Not SaveFile(path, entry.Content) Then Return False
                                Else
                                    path = AskForPathSave("Save As", filter, entry.Name, lang)
                                    If path = "" Then Return False
                                    If Not SaveFile(path, entry.Content) Then Return False
                                End If
                            End If
                        End If

                        If path = "" Then
                            Return False
                        End If


                        'Convert the script to external script
                        entry.Type = TreeEntry.EntryType.Script
                        ' The old embedded text must be copied to the tooltip before Content is
                        ' overwritten with the file path on the next line.
                        TreeView1.SelectedNode.ToolTipText = entry.Content
                        entry.Content = path
                        TreeView1.SelectedNode.ImageIndex = icon
                        TreeView1.SelectedNode.SelectedImageIndex = icon
                        ' The tree is saved after the type, content and icon changes, so the file
                        ' records the entry as an external script.
                        Save()
                        TreeView1.SelectedNode.Tag = entry


                        ' The editor data of an embedded script is keyed as "~" & FileName & the
                        ' node's full path. Matching rows are rekeyed to the written path so the
                        ' data follows the script.
                        Dim tname As String = "~" & FileName & TreeView1.SelectedNode.FullPath
                        ' SaveFile takes its path ByRef, so path here is the file actually
                        ' written, even when a failed write led to a different location.
                        Dim backupFilename As String = path

                        Dim ds As DataSet = PSP.Components.CodeExpansion.Database.GetEditorDatabase()
                        ' Single quotes are doubled because the name is placed inside a quoted
                        ' DataTable filter literal.
                        Dim rows() As DataRow = ds.Tables("Editor").Select("Document_Filename = '" & tname.Replace("'", "''") & "'")
                        If rows.Length > 0 Then
                            ' Select returns a fixed array, so rows can be removed from the table
                            ' inside this loop. Each row is re-added as a copy whose
                            ' Document_Filename has tname replaced by the new path; because the
                            ' filter matches the whole name, the result is exactly the path.
                            For Each row As DataRow In rows
                                Dim rown As DataRow = ds.Tables("Editor").NewRow()
                                rown("Type") = row("Type")
                                rown("Document_Filename") = row("Document_Filename").ToString.Replace(tname, backupFilename)
                                rown("StartOff") = row("StartOff")
                                rown("Endoff") = row("Endoff")
                                rown("ParseData") = row("ParseData")
                                rown("Line") = row("Line")
                                rown("Text") = row("Text")
                                ds.Tables("Editor").Rows.Add(rown)
                                ds.Tables("Editor").Rows.Remove(row)
                            Next
                        End If

                        Return True

                    End If
                End If
            Catch ex As Exception
                ' Both catch blocks log the exception and return False, so callers only ever see a
                ' Boolean.
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace) ' handle exception
                Return False
            End Try
            Return False
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace) ' handle exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' The encoding for the write comes from GlobalData.DetectEncoding for the target path. If
    ''' writing fails, the user is asked for another file and the write is retried recursively until
    ''' it succeeds or the dialog is cancelled; the chosen path flows back to the caller through
    ''' ByRef.
    ''' </summary>
    Private Function SaveFile(ByRef path As String, content As String) As Boolean
        Try
            Dim tsw As IO.TextWriter = New IO.StreamWriter(path, False, GlobalData.DetectEncoding(path))
            tsw.Write(content)
            tsw.Close()
        Catch ex As Exception
            path = AskForPath("Save As")
            If path = "" Then Return False
            Return SaveFile(path, content)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Uses the open-file dialog, so the fallback in SaveFile lets the user pick an existing file.
    ''' The filter defaults to XML documents, and a cancel returns an empty string.
    ''' </summary>
    Private Function AskForPath(title As String, Optional filter As String = "XML Document|*.xml") As String

        With OpenFileDialog1
            .Title = title
            .FileName = ""
            .Filter = filter
            .FilterIndex = 0
            Dim result = .ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                Return .FileName
            End If
        End With
        Return ""
    End Function

    ''' <summary>
    ''' AddExtension appends defaultext when the user types no extension, and OverwritePrompt makes
    ''' the dialog confirm replacing an existing file. An empty string means the dialog was
    ''' cancelled.
    ''' </summary>
    Private Function AskForPathSave(title As String, Optional filter As String = "XML Document|*.xml", Optional defaultname As String = "", Optional defaultext As String = ".xml") As String

        With SaveFileDialog1
            .AddExtension = True
            .CheckPathExists = True
            .Title = title
            .Filter = filter
            .DefaultExt = defaultext
            .FilterIndex = 1
            .OverwritePrompt = True
            .RestoreDirectory = True
            .ValidateNames = True
            .FileName = defaultname
            Dim result = .ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                Return .FileName
            End If
        End With
        Return ""
    End Function

End Class
