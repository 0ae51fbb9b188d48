' Turns a tree node that points at a script file into an embedded script and handles the tree's
' tooltip and keyboard events. EmbedEntry reads the file as UTF-8 into the node's TreeEntry and
' changes its type. It picks the node icon from the file extension and re-keys the editor database
' rows from the old file path to a key built from "~", FileName and the node's full path, then
' calls Save. If the file is missing, the user can remove the node or recreate the file from the
' node's tooltip text through SaveFile. The event handlers mostly call HideTooltip, refresh it on
' hover and send Enter to ExecuteCurrentNode.
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports System.DirectoryServices
Imports System.Text
Imports System.Net.Sockets
Imports Microsoft.PowerShell.Commands
Imports DevComponents.DotNetBar
Imports PSP.Components


Partial Friend Class TreeViewSelector
    Inherits System.Windows.Forms.UserControl

#Region "Embed Script"
    ''' <summary>
    ''' Returns True once a Script entry has been handled, even if the user removed the node or
    ''' declined every prompt. Returns False when nothing is selected, when the entry is not a
    ''' Script, when SaveFile fails, or when an exception is logged.
    ''' </summary>
    Public Function EmbedEntry() As Boolean
        Try
            If Not TreeView1.SelectedNode Is Nothing Then
                Try
                    ' A Tag that is Nothing or not a TreeEntry throws here or on the next access;
                    ' the inner Catch logs it and the method returns False.
                    Dim te As TreeEntry = TreeView1.SelectedNode.Tag
                    ' Set when the node is removed, so that te is not written back into whatever
                    ' node TreeView1 selects after the removal.
                    Dim remove As Boolean = False
                    If te.Type = TreeEntry.EntryType.Script Then
                        If System.IO.File.Exists(te.Content) Then
                            ' Icon 3 is the default; a "*BLOCKED" tag sets 17, but the Select
                            ' below overrides that for every extension except "" and ".ps1". For
                            ' example, "a.vbs" ends at 11 and a blocked "a.ps1" keeps 17.
                            Dim imageidx As Integer = 3
                            If te.Tags.EndsWith("*BLOCKED") Then
                                imageidx = 17
                            End If
                            Select Case System.IO.Path.GetExtension(te.Content).ToLower()
                                Case ".vbs"
                                    imageidx = 11
                                Case ""
                                Case ".ps1"
                                Case Else
                                    imageidx = 13
                            End Select
                            'Open script
                            te.Origin = te.Content
                            ' Origin now holds the file path because Content is about to become
                            ' the script text, and Origin is later used as the old database key.
                            ' Type and Content change only after the read succeeds; if the read
                            ' throws, only Origin has changed.
                            Dim srorg As System.IO.StreamReader = FileIO.FileSystem.OpenTextFileReader(te.Content, System.Text.Encoding.UTF8)
                            Dim content As String = srorg.ReadToEnd()
                            srorg.Close()
                            te.Type = TreeEntry.EntryType.EmbeddedScript
                            te.Content = content
                            'Set new node image
                            TreeView1.SelectedNode.ImageIndex = imageidx
                            TreeView1.SelectedNode.SelectedImageIndex = imageidx

                            'CodeExpand
                            Dim oldname As String = te.Origin
                            ' Example: FileName "C:\s.set" and FullPath "Tools\Clean" give
                            ' "~C:\s.setTools\Clean", with no separator added between the two
                            ' parts.
                            Dim newname As String = "~" + Me.FileName & TreeView1.SelectedNode.FullPath
                            Dim ds As DataSet = CodeExpansion.Database.GetEditorDatabase()
                            ' Single quotes are doubled so that a path such as "O'Neil.ps1" still
                            ' forms a valid DataTable filter. Select returns an array, so removing
                            ' rows inside the loop does not disturb the iteration.
                            Dim rows1() As DataRow = ds.Tables("Editor").Select("Document_Filename = '" & oldname.Replace("'", "''") & "'")
                            If rows1.Length > 0 Then
                                For Each row As DataRow In rows1
                                    Dim newRow = ds.Tables("Editor").NewRow()
                                    newRow("Type") = row("Type")
                                    ' The filter matched the whole value, so the replacement
                                    ' yields exactly newname.
                                    newRow("Document_Filename") = row("Document_Filename").ToString().Replace(oldname, newname)
                                    newRow("StartOff") = row("StartOff")
                                    newRow("Endoff") = row("Endoff")
                                    newRow("ParseData") = row("ParseData")
                                    newRow("Line") = row("Line")
                                    newRow("Text") = row("Text")
                                    ' Adding a copy and then removing the original re-keys each
                                    ' row. Only the columns listed here are carried over; any
                                    ' other column gets its default value.
                                    ds.Tables("Editor").Rows.Add(newRow)
                                    ds.Tables("Editor").Rows.Remove(row)
                                Next
                            End If
                        ElseIf TreeView1.SelectedNode.ToolTipText = "" Then
                            Dim r = MessageBoxEx.Show("File """ & CType(Me.TreeView1.SelectedNode.Tag, TreeEntry).Content & """ not found." & vbNewLine & "Would you like to remove the entry?", "Information", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If r = DialogResult.Yes Then
                                TreeView1.SelectedNode.Remove()
                                remove = True
                            End If
                        Else
                            Dim r = MessageBoxEx.Show("File """ & CType(Me.TreeView1.SelectedNode.Tag, TreeEntry).Content & """ not found." & vbNewLine & vbNewLine & "Do you want to recreate the file?", "Information", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If r = DialogResult.Yes Then
                                ' If the folder no longer exists, nothing is recreated; the code
                                ' still reaches Save and returns True.
                                If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(te.Content)) Then
                                    ' The tooltip text becomes the file's content. On failure the
                                    ' method returns before Save(), so the entry stays a Script
                                    ' pointing at the path.
                                    If SaveFile(te.Content, Me.TreeView1.SelectedNode.ToolTipText) = False Then
                                        Return False
                                    Else
                                        ' Same conversion as the branch above, except that the
                                        ' "*BLOCKED" tag is not checked here.
                                        Dim imageidx As Integer = 3
                                        Select Case System.IO.Path.GetExtension(te.Content).ToLower()
                                            Case ".vbs"
                                                imageidx = 11
                                            Case ""
                                            Case ".ps1"
                                            Case Else
                                                imageidx = 13
                                        End Select
                                        'Open script
                                        te.Origin = te.Content
                                        Dim srorg As System.IO.StreamReader = FileIO.FileSystem.OpenTextFileReader(te.Content, System.Text.Encoding.UTF8)
                                        Dim content As String = srorg.ReadToEnd()
                                        srorg.Close()
                                        te.Type = TreeEntry.EntryType.EmbeddedScript
                                        te.Content = content
                                        'Set new node image
                                        TreeView1.SelectedNode.ImageIndex = imageidx
                                        TreeView1.SelectedNode.SelectedImageIndex = imageidx

                                        'CodeExpand
                                        Dim oldname As String = te.Origin
                                        Dim newname As String = "~" + Me.FileName & TreeView1.SelectedNode.FullPath
                                        Dim ds As DataSet = CodeExpansion.Database.GetEditorDatabase()
                                        Dim rows1() As DataRow = ds.Tables("Editor").Select("Document_Filename = '" & oldname.Replace("'", "''") & "'")
                                        If rows1.Length > 0 Then
                                            For Each row As DataRow In rows1
                                                Dim newRow = ds.Tables("Editor").NewRow()
                                                newRow("Type") = row("Type")
                                                newRow("Document_Filename") = row("Document_Filename").ToString().Replace(oldname, newname)
                                                newRow("StartOff") = row("StartOff")
                                                newRow("Endoff") = row("Endoff")
                                                newRow("ParseData") = row("ParseData")
                                                newRow("Line") = row("Line")
                                                newRow("Text") = row("Text")
                                                ds.Tables("Editor").Rows.Add(newRow)
                                                ds.Tables("Editor").Rows.Remove(row)
                                            Next
                                        End If
                                        '/CodeExpand
                                    End If
                                End If

                            Else
                                ' Declining to recreate the file leads to this second prompt,
                                ' which offers removal from the Solution Set instead.
                                Dim r2 = MessageBoxEx.Show("Would you like to remove " & Me.TreeView1.SelectedNode.Text & " from the Solution Set?", "Information", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If r2 = DialogResult.Yes Then
                                    TreeView1.SelectedNode.Remove()
                                    remove = True
                                End If
                            End If
                        End If
                        ' Runs after every path through the Script branch except a SaveFile
                        ' failure or an exception.
                        Save()
                        If Not remove Then
                            TreeView1.SelectedNode.Tag = te
                        End If
                        Return True
                    End If
                Catch ex As Exception
                    ' The exception is logged and control falls through to Return False below.
                    CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
                End Try
                Return False
            End If
            Return False
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
            Return False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' The tooltip is hidden for any link. Only "adddesc" does anything further, opening EditEntry;
    ''' "load" and "embed" are matched but take no action.
    ''' </summary>
    Private Sub f2_onLinkClick(ByVal id As String, ByVal content As String) Handles f2.onLinkClick
        HideTooltip()
        Select Case id.ToLower()
            Case "adddesc"
                EditEntry()
            Case "load", "embed"

        End Select
    End Sub

    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        HideTooltip()
    End Sub

    Private Sub TreeView1_NodeMouseHover(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseHoverEventArgs) Handles TreeView1.NodeMouseHover
        ' Hovering rebuilds the tooltip for the node under the pointer.
        refreshTooltip(e.Node)
    End Sub

    Private Sub TreeView1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.Leave
        HideTooltip()
    End Sub

    Private Sub TreeView1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.MouseLeave
        ' MousePosition is in screen coordinates. If f2 is Nothing the method returns without
        ' hiding anything.
        Dim mp = MousePosition
        If f2 Is Nothing Then
            Return
        End If
        Dim pos = f2.Location
        ' The tooltip stays open while the pointer is inside f2's rectangle, edges included.
        ' Example: Location (100,200) with size 300x150 keeps it for X from 100 to 400 and Y from
        ' 200 to 350.
        If mp.Y >= pos.Y And mp.Y <= pos.Y + f2.Height AndAlso mp.X >= pos.X And mp.X <= pos.X + f2.Width Then
            Return
        End If
        HideTooltip()
    End Sub

    Private Sub TreeView1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.MouseEnter
    End Sub

    Private Sub TreeView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TreeView1.KeyPress
        HideTooltip()
        ' Enter (13) either executes or inserts the current node, depending on the
        ' QCSExecuteOnEnter user setting. Handled stops the control from doing its own processing
        ' of the key.
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            HideTooltip()
            If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.QCSExecuteOnEnter) Then
                ExecuteCurrentNode(TreeViewSelector.InsertMode.ConsoleExecute, True, True)
            Else
                ExecuteCurrentNode(TreeViewSelector.InsertMode.ConsoleInsert, True, True)
            End If
        ElseIf e.KeyChar = Chr(27) Then
            e.Handled = True
            HideTooltip()
        End If
    End Sub

End Class
