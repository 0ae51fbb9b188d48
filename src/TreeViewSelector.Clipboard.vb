Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports System.IO
Imports DevComponents.AdvTree
Imports System.Runtime.Serialization.Formatters.Binary

Partial Class TreeViewSelector
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Runs before MouseUp and selects the node under the pointer, so SelectedNode already points
    ''' at the clicked row when the context menu is built. A press on empty space leaves the current
    ''' selection as it is; on a right click MouseUp clears it afterwards.
    ''' </summary>
    Private Sub TreeView1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        Dim hit As TreeViewHitTestInfo = TreeView1.HitTest(e.Location)
        If Not hit.Node Is Nothing Then
            TreeView1.SelectedNode = hit.Node
        End If
    End Sub


    ''' <summary>
    ''' Hit-tests the release point to set the four run-related toolbar buttons from the clicked
    ''' entry's type. On a right click it also shows, hides, enables or disables each context menu
    ''' item for that entry, then opens ContextMenuStrip1 at the cursor. Any exception here is
    ''' written to CLog and not shown to the user.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        Try
            Dim ht As TreeViewHitTestInfo = TreeView1.HitTest(e.Location)
            ' Only a hit exactly on the label counts as a click on an entry. A release on the
            ' indent, the plus/minus sign or the image area of a row is handled like a click on
            ' empty space.
            If ht.Node Is Nothing OrElse ht.Location <> TreeViewHitTestLocations.Label Then
                'we clicked nowhere or not exactly on the label
                ToolStripButton2.Enabled = False
                ToolStripButton5.Enabled = False
                ToolStripButtonLocal.Enabled = False
                ToolStripButtonRemote.Enabled = False

                ' A right click away from any label clears the selection, so a later paste has no
                ' selected node and DoClipPaste appends to the root collection TreeView1.Nodes.
                ' The menu is cut down to expand/collapse and paste.
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    TreeView1.SelectedNode = Nothing

                    ExecuteLocalToolStripMenuItem.Visible = False
                    ToolStripMenuItemEmail.Visible = False
                    ExecuteRemoteToolStripMenuItem.Visible = False
                    ToolStripSeparator1.Visible = False
                    ExpandToolStripMenuItem.Visible = True
                    ExpandToolStripMenuItem.Enabled = True


                    ' Only top-level nodes are checked. If any root is expanded, the item offers
                    ' Collapse All with Tag 1; otherwise it offers Expand All with Tag 2. Example:
                    ' with root A collapsed and root B expanded, the loop stops at B and the text
                    ' becomes "Collapse All".
                    Dim isExpanded As Boolean = False
                    For Each tn As TreeNode In TreeView1.Nodes
                        If tn.IsExpanded Then
                            isExpanded = True
                            Exit For
                        End If
                    Next

                    If isExpanded Then
                        ExpandToolStripMenuItem.Text = "Collapse All"
                        ExpandToolStripMenuItem.Tag = 1
                    Else
                        ExpandToolStripMenuItem.Text = "Expand All"
                        ExpandToolStripMenuItem.Tag = 2
                    End If

                    ' Paste is offered only when the control is writable and the clipboard holds
                    ' the "myTreeNode" format, which DoClipCopy and DoClipCut write.
                    If _readOnly Then
                        PasteToolStripMenuItem.Enabled = False
                    Else
                        PasteToolStripMenuItem.Enabled = Clipboard.ContainsData("myTreeNode")
                    End If
                    ToolStripSeparator6.Visible = True

                    ' Hides every item that needs a selected entry. Where an item is set twice in
                    ' this block, the later assignment decides its final state.
                    ToolStripSeparator4.Visible = False
                    RenameToolStripMenuItem.Visible = False
                    DeleteToolStripMenuItem.Visible = False
                    EditToolStripMenuItem.Visible = False
                    UpdateFromConsoleToolStripMenuItem.Visible = False
                    ToolStripSeparator6.Visible = False
                    ToolStripSeparator11.Visible = False
                    CopyToConsoleToolStripMenuItem.Visible = False
                    CopyToEditorToolStripMenuItem.Visible = False
                    ToolStripSeparator16.Visible = False
                    ToolStripSeparator4.Visible = False
                    CopyToolStripMenuItem.Visible = False
                    CutToolStripMenuItem.Visible = False
                    EmbedScriptToolStripMenuItem.Visible = False
                    EditInEditorToolStripMenuItem.Visible = False
                    EditSeparator.Visible = False
                    CheckInToolStripMenuItem.Visible = False
                    EmbedScriptToolStripMenuItem.Visible = False
                    SubmitScriptToolStripMenuItem.Enabled = False
                    PublishNetworkToolStripMenuItem.Enabled = False
                    TrustAssuranceToolStripMenuItem.Visible = False

                    ' The tooltip is hidden before the menu opens so the two don't overlap. The
                    ' menu position e.X, e.Y is relative to TreeView1.
                    HideTooltip()

                    ContextMenuStrip1.Show(TreeView1, e.X, e.Y)


                End If
                ' Leaving here keeps the code below from running without a node under the label,
                ' because that code reads SelectedNode.Tag.
                Return
            End If

            TreeView1.SelectedNode = ht.Node

            Dim le As TreeEntry = Nothing
            ' The Tag is used as a TreeEntry. le is read below without a Nothing check, so a node
            ' whose Tag is not a TreeEntry raises an exception that the outer Catch only logs, and
            ' no menu appears.
            le = TreeView1.SelectedNode.Tag


            ' Toolbar state by type: EmbeddedScript and Script enable all four buttons. OneLiner
            ' enables only ToolStripButtonLocal and ToolStripButtonRemote. Any other type, such as
            ' Folder, disables all four.
            If le.Type = TreeEntry.EntryType.EmbeddedScript Then
                ToolStripButton2.Enabled = True
                ToolStripButton5.Enabled = True
                ToolStripButtonLocal.Enabled = True
                ToolStripButtonRemote.Enabled = True
            Else
                If le.Type = TreeEntry.EntryType.Script Then
                    ToolStripButton2.Enabled = True
                    ToolStripButton5.Enabled = True
                    ToolStripButtonLocal.Enabled = True
                    ToolStripButtonRemote.Enabled = True
                Else
                    If le.Type = TreeEntry.EntryType.OneLiner Then
                        ToolStripButton2.Enabled = False
                        ToolStripButton5.Enabled = False
                        ToolStripButtonLocal.Enabled = True
                        ToolStripButtonRemote.Enabled = True
                    Else
                        ToolStripButton2.Enabled = False
                        ToolStripButton5.Enabled = False
                        ToolStripButtonLocal.Enabled = False
                        ToolStripButtonRemote.Enabled = False
                    End If
                End If
            End If


            ' An entry whose Tags string ends with "*BLOCKED" gets ToolStripButton2 and
            ' ToolStripButton5 disabled whatever its type; Local and Remote keep the state set
            ' above. Example: a Script tagged "ps*BLOCKED" ends with only ToolStripButtonLocal and
            ' ToolStripButtonRemote enabled.
            If le.Tags.EndsWith("*BLOCKED") Then
                ToolStripButton5.Enabled = False
                ToolStripButton2.Enabled = False
            End If


            ' A right click on a label first sets a common baseline: clipboard, rename, delete and
            ' edit items are shown, while submit, publish and local/remote execution are disabled.
            ' The type branch below then overrides parts of this baseline.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                SubmitScriptToolStripMenuItem.Visible = True
                PublishNetworkToolStripMenuItem.Visible = True
                ToolStripMenuItemDownloadCommunityScript.Visible = True
                ToolStripMenuItemGetShareScript.Visible = True
                AddNewToolStripMenuItem.Visible = True
                MergeToolStripMenuItem.Visible = True
                CopyToolStripMenuItem.Visible = True
                PasteToolStripMenuItem.Visible = True
                CutToolStripMenuItem.Visible = True
                CheckInToolStripMenuItem.Enabled = True
                EmbedScriptToolStripMenuItem.Enabled = True
                ' At this point the execution items and ToolStripSeparator1 follow the node's
                ' image index, and index 0 hides them. The type branches below set them again for
                ' every type they handle.
                ExecuteLocalToolStripMenuItem.Visible = CBool(TreeView1.SelectedNode.ImageIndex > 0)
                ToolStripMenuItemEmail.Visible = CBool(TreeView1.SelectedNode.ImageIndex > 0)
                ExecuteRemoteToolStripMenuItem.Visible = CBool(TreeView1.SelectedNode.ImageIndex > 0)
                ToolStripSeparator1.Visible = CBool(TreeView1.SelectedNode.ImageIndex > 0)
                ' Same paste rule as in the empty-space case: disabled when read-only, otherwise
                ' enabled only if "myTreeNode" data is on the clipboard.
                If _readOnly Then
                    PasteToolStripMenuItem.Enabled = False
                Else
                    PasteToolStripMenuItem.Enabled = Clipboard.ContainsData("myTreeNode")
                    CutToolStripMenuItem.Visible = True
                End If
                CopyToolStripMenuItem.Visible = True
                ToolStripSeparator16.Visible = True
                ToolStripSeparator4.Visible = True
                ToolStripSeparator16.Visible = True
                RenameToolStripMenuItem.Visible = True
                RenameToolStripMenuItem.Enabled = True
                DeleteToolStripMenuItem.Visible = True
                DeleteToolStripMenuItem.Enabled = True
                ToolStripSeparator11.Visible = True
                EditToolStripMenuItem.Visible = True
                EditToolStripMenuItem.Enabled = True
                ' These disabled states are the defaults. Each type branch re-enables only what
                ' that entry type supports.
                SubmitScriptToolStripMenuItem.Enabled = False
                PublishNetworkToolStripMenuItem.Enabled = False
                ExecuteLocalToolStripMenuItem.Enabled = False
                ToolStripMenuItemEmail.Visible = False
                ExecuteRemoteToolStripMenuItem.Enabled = False
                TrustAssuranceToolStripMenuItem.Visible = False

                ' This inner Try means a failure in the type branches is logged and processing
                ' goes on. The read-only lockdown, the expand text and the menu display below
                ' still run, so the menu still opens.
                Try
                    ' Folder: the execution, email, copy-to-console, copy-to-editor, check-in,
                    ' embed and update-from-console items are hidden. Adding, merging, downloading
                    ' and getting shared scripts stay enabled so new entries can be created inside
                    ' the folder.
                    If le.Type = TreeEntry.EntryType.Folder Then
                        ExpandToolStripMenuItem.Visible = True
                        ExpandToolStripMenuItem.Enabled = True
                        ToolStripSeparator3.Visible = True

                        ExecuteLocalToolStripMenuItem.Visible = False
                        ToolStripMenuItemEmail.Visible = False
                        ExecuteRemoteToolStripMenuItem.Visible = False
                        ToolStripSeparator1.Visible = False

                        SubmitScriptToolStripMenuItem.Enabled = False
                        PublishNetworkToolStripMenuItem.Enabled = False
                        ToolStripMenuItemDownloadCommunityScript.Enabled = True
                        ToolStripMenuItemGetShareScript.Enabled = True
                        AddNewToolStripMenuItem.Enabled = True
                        MergeToolStripMenuItem.Enabled = True
                        EditSeparator.Visible = True

                        CheckInToolStripMenuItem.Visible = False
                        EmbedScriptToolStripMenuItem.Visible = False
                        ToolStripSeparator6.Visible = False
                        ToolStripSeparator16.Visible = False
                        CopyToConsoleToolStripMenuItem.Visible = False
                        CopyToEditorToolStripMenuItem.Visible = False
                        EditInEditorToolStripMenuItem.Visible = False
                        UpdateFromConsoleToolStripMenuItem.Visible = False

                        ToolStripSeparator4.Visible = True
                    Else
                        ' OneLiner: every execution item is shown, along with copy to console,
                        ' copy to editor, edit in editor and update from console. Submit and
                        ' publish are enabled.
                        If le.Type = TreeEntry.EntryType.OneLiner Then
                            ExpandToolStripMenuItem.Visible = True
                            ExpandToolStripMenuItem.Enabled = False
                            ToolStripSeparator3.Visible = True

                            ExecuteLocalToolStripMenuItem.Visible = True
                            ToolStripMenuItemEmail.Visible = True
                            ExecuteLocalToolStripMenuItem.Enabled = True
                            ToolStripMenuItemEmail.Enabled = True
                            ExecuteRemoteToolStripMenuItem.Visible = True
                            ' Remote execution is disabled while the host's runspace is pushed.
                            ' The Script and EmbeddedScript branches repeat the same check.
                            If _mainapp.PlusHost1.PSPlusHost.IsRunspacePushed Then
                                ExecuteRemoteToolStripMenuItem.Enabled = False
                            Else
                                ExecuteRemoteToolStripMenuItem.Enabled = True
                            End If
                            ToolStripSeparator1.Visible = True

                            SubmitScriptToolStripMenuItem.Enabled = True
                            PublishNetworkToolStripMenuItem.Enabled = True
                            ToolStripMenuItemDownloadCommunityScript.Enabled = True
                            ToolStripMenuItemGetShareScript.Enabled = True
                            AddNewToolStripMenuItem.Enabled = True
                            MergeToolStripMenuItem.Enabled = True
                            EditSeparator.Visible = True

                            CheckInToolStripMenuItem.Visible = False
                            EmbedScriptToolStripMenuItem.Visible = False
                            ToolStripSeparator6.Visible = False
                            ToolStripSeparator16.Visible = True
                            CopyToConsoleToolStripMenuItem.Visible = True
                            CopyToConsoleToolStripMenuItem.Enabled = True
                            CopyToEditorToolStripMenuItem.Visible = True
                            CopyToEditorToolStripMenuItem.Enabled = True

                            EditInEditorToolStripMenuItem.Visible = True
                            EditInEditorToolStripMenuItem.Enabled = True
                            UpdateFromConsoleToolStripMenuItem.Visible = True
                            UpdateFromConsoleToolStripMenuItem.Enabled = True
                            ToolStripSeparator4.Visible = True

                        Else
                            ' Script: local, remote and email execution are offered, and check-in
                            ' is shown. Submit stays disabled while publish is enabled. Copy to
                            ' console, copy to editor and update from console are hidden.
                            If le.Type = TreeEntry.EntryType.Script Then
                                ExpandToolStripMenuItem.Visible = True
                                ExpandToolStripMenuItem.Enabled = False
                                ToolStripSeparator3.Visible = True


                                ExecuteLocalToolStripMenuItem.Visible = True
                                ToolStripMenuItemEmail.Visible = True
                                ExecuteLocalToolStripMenuItem.Enabled = True
                                ToolStripMenuItemEmail.Enabled = True
                                ExecuteRemoteToolStripMenuItem.Visible = True
                                If _mainapp.PlusHost1.PSPlusHost.IsRunspacePushed Then
                                    ExecuteRemoteToolStripMenuItem.Enabled = False
                                Else
                                    ExecuteRemoteToolStripMenuItem.Enabled = True
                                End If
                                ToolStripSeparator1.Visible = True

                                SubmitScriptToolStripMenuItem.Visible = True
                                SubmitScriptToolStripMenuItem.Enabled = False
                                PublishNetworkToolStripMenuItem.Visible = True
                                PublishNetworkToolStripMenuItem.Enabled = True
                                ToolStripMenuItemDownloadCommunityScript.Enabled = True
                                ToolStripMenuItemGetShareScript.Enabled = True
                                AddNewToolStripMenuItem.Enabled = True
                                MergeToolStripMenuItem.Enabled = True
                                EditSeparator.Visible = True

                                CheckInToolStripMenuItem.Visible = True
                                EmbedScriptToolStripMenuItem.Visible = False
                                ToolStripSeparator6.Visible = True
                                ToolStripSeparator16.Visible = True
                                CopyToConsoleToolStripMenuItem.Visible = False
                                CopyToEditorToolStripMenuItem.Visible = False
                                EditInEditorToolStripMenuItem.Visible = True
                                EditInEditorToolStripMenuItem.Enabled = True
                                UpdateFromConsoleToolStripMenuItem.Visible = False
                                ToolStripSeparator4.Visible = True

                                ' A blocked script also shows the trust assurance item and
                                ' disables every execution, submit, publish and email item. This
                                ' overrides the settings made just above in this branch.
                                If le.Tags.EndsWith("*BLOCKED") Then
                                    TrustAssuranceToolStripMenuItem.Visible = True
                                    ExecuteRemoteToolStripMenuItem.Enabled = False
                                    ExecuteLocalToolStripMenuItem.Enabled = False
                                    SubmitScriptToolStripMenuItem.Enabled = False
                                    PublishNetworkToolStripMenuItem.Enabled = False
                                    ToolStripMenuItemEmail.Enabled = False
                                End If

                            Else
                                ' EmbeddedScript: configured like Script, except that submit is
                                ' enabled, check-in is hidden and the embed item is shown. The
                                ' same "*BLOCKED" override follows.
                                If le.Type = TreeEntry.EntryType.EmbeddedScript Then
                                    ExpandToolStripMenuItem.Visible = True
                                    ExpandToolStripMenuItem.Enabled = False
                                    ToolStripSeparator3.Visible = True
                                    ExecuteLocalToolStripMenuItem.Visible = True
                                    ToolStripMenuItemEmail.Visible = True
                                    ExecuteLocalToolStripMenuItem.Enabled = True
                                    ToolStripMenuItemEmail.Enabled = True
                                    ExecuteRemoteToolStripMenuItem.Visible = True
                                    If _mainapp.PlusHost1.PSPlusHost.IsRunspacePushed Then
                                        ExecuteRemoteToolStripMenuItem.Enabled = False
                                    Else
                                        ExecuteRemoteToolStripMenuItem.Enabled = True
                                    End If
                                    ToolStripSeparator1.Visible = True

                                    SubmitScriptToolStripMenuItem.Enabled = True
                                    PublishNetworkToolStripMenuItem.Enabled = True
                                    ToolStripMenuItemDownloadCommunityScript.Enabled = True
                                    ToolStripMenuItemGetShareScript.Enabled = True
                                    AddNewToolStripMenuItem.Enabled = True
                                    MergeToolStripMenuItem.Enabled = True
                                    EditSeparator.Visible = True

                                    CheckInToolStripMenuItem.Visible = False
                                    EmbedScriptToolStripMenuItem.Visible = True
                                    ToolStripSeparator6.Visible = True
                                    ToolStripSeparator16.Visible = True
                                    CopyToConsoleToolStripMenuItem.Visible = False
                                    CopyToEditorToolStripMenuItem.Visible = False
                                    EditInEditorToolStripMenuItem.Visible = True
                                    EditInEditorToolStripMenuItem.Enabled = True
                                    UpdateFromConsoleToolStripMenuItem.Visible = False
                                    ToolStripSeparator4.Visible = True

                                    If le.Tags.EndsWith("*BLOCKED") Then
                                        TrustAssuranceToolStripMenuItem.Visible = True
                                        ExecuteRemoteToolStripMenuItem.Enabled = False
                                        ExecuteLocalToolStripMenuItem.Enabled = False
                                        SubmitScriptToolStripMenuItem.Enabled = False
                                        PublishNetworkToolStripMenuItem.Enabled = False
                                        ToolStripMenuItemEmail.Enabled = False
                                    End If
                                Else

                                    ' Any other entry type gets a folder-like menu. It differs
                                    ' from the Folder branch in that publish is enabled and
                                    ' EditSeparator and ToolStripSeparator4 are hidden.
                                    ExpandToolStripMenuItem.Visible = True
                                    ExpandToolStripMenuItem.Enabled = True
                                    ToolStripSeparator3.Visible = True
                                    ExecuteLocalToolStripMenuItem.Visible = False
                                    ToolStripMenuItemEmail.Visible = False
                                    ExecuteRemoteToolStripMenuItem.Visible = False
                                    ToolStripSeparator1.Visible = False
                                    SubmitScriptToolStripMenuItem.Enabled = False
                                    PublishNetworkToolStripMenuItem.Enabled = True
                                    ToolStripMenuItemDownloadCommunityScript.Enabled = True
                                    ToolStripMenuItemGetShareScript.Enabled = True
                                    AddNewToolStripMenuItem.Enabled = True
                                    MergeToolStripMenuItem.Enabled = True
                                    EditSeparator.Visible = False
                                    CheckInToolStripMenuItem.Visible = False
                                    EmbedScriptToolStripMenuItem.Visible = False
                                    ToolStripSeparator6.Visible = False
                                    ToolStripSeparator16.Visible = True
                                    CopyToConsoleToolStripMenuItem.Visible = False
                                    CopyToEditorToolStripMenuItem.Visible = False
                                    EditInEditorToolStripMenuItem.Visible = False
                                    UpdateFromConsoleToolStripMenuItem.Visible = False
                                    ToolStripSeparator4.Visible = False
                                End If


                            End If
                        End If
                    End If
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
                End Try

                ' Read-only mode is applied after the type branches so it overrides them. It
                ' disables every menu item that changes the tree and five toolbar buttons. This
                ' happens only on the right-click-on-label path.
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

                    'these actually add new entries
                    ToolStripMenuItemDownloadCommunityScript.Enabled = False
                    ToolStripMenuItemGetShareScript.Enabled = False

                    'these actually add new entries
                    ToolStripButton10.Enabled = False
                    ToolStripButton1.Enabled = False
                    ToolStripButton4.Enabled = False
                    ToolStripButton6.Enabled = False
                    ToolStripButton7.Enabled = False
                    TrustAssuranceToolStripMenuItem.Enabled = False

                End If


                ' The expand item follows the selected node itself, overriding the Enabled values
                ' set by the type branches. It is disabled with MENUITEM_COLLAPSE text when the
                ' node has no children. Otherwise it shows MENUITEM_COLLAPSE for an expanded node
                ' and MENUITEM_EXPAND for a collapsed one.
                If TreeView1.SelectedNode.Nodes.Count = 0 Then
                    ExpandToolStripMenuItem.Text = MENUITEM_COLLAPSE
                    ExpandToolStripMenuItem.Enabled = False
                Else
                    ExpandToolStripMenuItem.Enabled = True
                    If TreeView1.SelectedNode.IsExpanded() Then
                        ExpandToolStripMenuItem.Text = MENUITEM_COLLAPSE
                    Else
                        ExpandToolStripMenuItem.Text = MENUITEM_EXPAND
                    End If
                End If

                HideTooltip()
                ContextMenuStrip1.Show(TreeView1, e.X, e.Y)

            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try

    End Sub

    Private Sub EmbedScriptToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmbedScriptToolStripMenuItem.Click
        ExbedEntry()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        DoClipCopy()
    End Sub

    ''' <summary>
    ''' Puts two formats into one DataObject. The plain text is the entry's Content, for pasting
    ''' into other applications. The Base64 serialized node goes under "myTreeNode", for DoClipPaste
    ''' in this control. Nothing happens when no node is selected.
    ''' </summary>
    Private Sub DoClipCopy()

        If TreeView1.SelectedNode Is Nothing Then
            Return
        End If

        Dim dataObj As System.Windows.Forms.DataObject = New DataObject()
        ' Clearing first means no formats from an earlier clipboard owner stay next to the new
        ' data.
        Clipboard.Clear()

        Dim le As TreeEntry = Nothing

        le = TreeView1.SelectedNode.Tag

        ' The text format is added only when the Tag is a TreeEntry. The serialized node is added
        ' in every case.
        If Not le Is Nothing Then
            'some other application
            dataObj.SetData(DataFormats.StringFormat, le.Content)
        End If

        'within our program
        dataObj.SetData("myTreeNode", Serialize(TreeView1.SelectedNode))

        ' This overload of SetDataObject does not keep the data after the application exits, so a
        ' copied node can be pasted only while the program is running.
        Clipboard.SetDataObject(dataObj)
    End Sub

    ''' <summary>
    ''' Writes the object with a DataContractSerializer rooted at TreeNode with TreeEntry as a known
    ''' type, then Base64-encodes the bytes so the clipboard holds a plain string. There is no As
    ''' clause, so callers receive that string typed as Object. DeserializeObject reverses these
    ''' steps and must use the same root and known types.
    ''' </summary>
    Private Function Serialize(ByVal obj As Object)
        Dim serializationString As String = Nothing
        Using ms As MemoryStream = New MemoryStream
            ' The known-type array lets the TreeEntry in the node's Tag be written. A change to
            ' this type list without the same change in DeserializeObject makes earlier clipboard
            ' data unreadable.
            Dim bn As New System.Runtime.Serialization.DataContractSerializer(GetType(TreeNode), {GetType(TreeEntry)})
            bn.WriteObject(ms, obj)
            Dim byteArray As Byte() = ms.ToArray
            serializationString = Convert.ToBase64String(byteArray)
        End Using
        Return serializationString
    End Function

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        DoClipPaste()
    End Sub

    ''' <summary>
    ''' Reads the "myTreeNode" string and turns it back into a TreeNode. It then gives the whole
    ''' subtree new GUIDs, picks a target collection from the selection, sets images, inserts the
    ''' node, selects it and saves.
    ''' </summary>
    Private Sub DoClipPaste()
        Try
            Dim dataObj As IDataObject = Clipboard.GetDataObject

            ' Any other clipboard content, such as plain text from elsewhere, is ignored without a
            ' message.
            If dataObj.GetDataPresent("myTreeNode") Then

                '1. get the data object
                Dim pastedNode As TreeNode = Nothing

                '2. deserialize it into a TreeNode
                Try
                    ' A deserialization error is shown in a message box and pastedNode stays
                    ' Nothing. The user then also sees the "Cannot cast to TreeNode" message
                    ' below.
                    pastedNode = DeserializeObject(Clipboard.GetData("myTreeNode"))
                Catch ex As Exception
                    MessageBoxEx.Show(ex.Message, "Paste", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

                '3. if *not* nothing then process it
                If Not pastedNode Is Nothing Then

                    ' New GUIDs are given before insertion, so pasting the same copy twice, or
                    ' next to the original, never leaves two nodes with the same GUID and Name. A
                    ' node from a cut also gets new GUIDs, even though its original was already
                    ' removed.
                    AssignNewGuids(pastedNode)

                    Dim elements As TreeNodeCollection = Nothing

                    Dim idx As Integer = -1

                    ' Target: with no selection, the node goes to the end of the root collection.
                    ' With a folder or untagged node selected, it becomes that node's last child.
                    ' With any other entry selected, it goes right after it among its siblings.
                    ' Example: a selected script at index 2 under parent P makes the pasted node
                    ' P.Nodes(3).
                    If TreeView1.SelectedNode Is Nothing Then
                        elements = TreeView1.Nodes
                    Else
                        Dim ctte As TreeEntry = TreeView1.SelectedNode.Tag

                        If ctte Is Nothing OrElse ctte.Type = TreeEntry.EntryType.Folder Then
                            elements = TreeView1.SelectedNode.Nodes
                        Else
                            idx = TreeView1.SelectedNode.Index
                            Dim parent As TreeNode = TreeView1.SelectedNode.Parent

                            If parent Is Nothing Then
                                elements = TreeView1.Nodes
                            Else
                                elements = parent.Nodes
                            End If

                        End If
                    End If

                    ' A failure while setting images does not stop the paste. The node is still
                    ' inserted, keeping whatever image indexes it came with.
                    Try
                        CorrectImage(pastedNode)
                    Catch ex As Exception
                        MessageBoxEx.Show("Exception correcting Images", "Paste", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                    If idx = -1 Then
                        elements.Add(pastedNode)
                    Else
                        elements.Insert(idx + 1, pastedNode)
                    End If

                    ' The node is selected and saved once it is in the tree. EnsureVisible then
                    ' expands its ancestors and scrolls so the user can see where it landed.
                    TreeView1.SelectedNode = pastedNode
                    Save()
                    pastedNode.EnsureVisible()
                Else
                    MessageBoxEx.Show("Cannot cast to TreeNode", "Paste", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try

    End Sub


    ''' <summary>
    ''' Walks the subtree depth first and gives each TreeEntry a new GUID. The node Name is set to
    ''' the GUID string, the same naming AddCurrentConsole uses. A node whose Tag is not a TreeEntry
    ''' keeps its Name, but its children are still visited.
    ''' </summary>
    Private Sub AssignNewGuids(ByVal n As TreeNode)
        Dim te As TreeEntry = TryCast(n.Tag, TreeEntry)
        If Not te Is Nothing Then
            te.GUID = Guid.NewGuid
            n.Name = te.GUID.ToString
        End If
        For Each cn As TreeNode In n.Nodes
            AssignNewGuids(cn)
        Next
    End Sub

    ''' <summary>
    ''' Sets each node's image from its entry type and recurses into the children. EmbeddedScript
    ''' gets 3, or 17 when Tags ends with "*BLOCKED"; OneLiner gets 1; Script gets 2. Both image
    ''' indexes are set so the icon stays the same when the node is selected. Folders, other types
    ''' and untagged nodes keep their current indexes.
    ''' </summary>
    Private Sub CorrectImage(ByVal n As TreeNode)
        Dim le As TreeEntry = TryCast(n.Tag, TreeEntry)
        If Not le Is Nothing Then
            If le.Type = TreeEntry.EntryType.EmbeddedScript Then
                n.ImageIndex = 3
                n.SelectedImageIndex = 3

                If le.Tags.EndsWith("*BLOCKED") Then
                    n.ImageIndex = 17
                    n.SelectedImageIndex = 17
                End If

            ElseIf le.Type = TreeEntry.EntryType.OneLiner Then
                n.ImageIndex = 1
                n.SelectedImageIndex = 1
            ElseIf le.Type = TreeEntry.EntryType.Script Then
                n.ImageIndex = 2
                n.SelectedImageIndex = 2
            End If
        End If

        For Each en As TreeNode In n.Nodes
            CorrectImage(en)
        Next
    End Sub

    ''' <summary>
    ''' The inverse of Serialize. FromBase64String throws a FormatException on text that is not
    ''' Base64, and ReadObject throws on XML that does not match the TreeNode contract. DoClipPaste
    ''' catches both around this call.
    ''' </summary>
    Function DeserializeObject(ByVal serializationString As String) As Object
        Dim obj As Object = Nothing
        Dim arrByte As Byte() = Convert.FromBase64String(serializationString)

        Using rms As MemoryStream = New MemoryStream(arrByte)
            Dim bn As New System.Runtime.Serialization.DataContractSerializer(GetType(TreeNode), {GetType(TreeEntry)})
            obj = bn.ReadObject(rms)
        End Using

        Return obj

    End Function

    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        DoClipCut()
    End Sub

    ''' <summary>
    ''' Unlike DoClipCopy, this writes only the "myTreeNode" format with no plain text, and SetData
    ''' replaces the whole clipboard contents. Nothing happens when no node is selected.
    ''' </summary>
    Private Sub DoClipCut()
        If TreeView1.SelectedNode Is Nothing Then
            Return
        End If

        'within our program
        Clipboard.SetData("myTreeNode", Serialize(TreeView1.SelectedNode))

        ' The node is serialized before this removal, so the clipboard holds the whole subtree. If
        ' serialization throws, the method stops before this line and the node stays in the tree.
        ' Save then persists the tree without the node.
        TreeView1.SelectedNode.Remove()
        Save()
    End Sub


    Private Sub CurrentConsoleLineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurrentConsoleLineToolStripMenuItem.Click
        AddCurrentConsole()
    End Sub


    ''' <summary>
    ''' Raises QueryConsoleText with cont so a handler can supply the current console input. If cont
    ''' is still empty afterwards, for example when no handler fills it, the user is told and no
    ''' node is created.
    ''' </summary>
    Public Sub AddCurrentConsole()
        Try
            Dim cont As String = ""
            RaiseEvent QueryConsoleText(cont)
            If cont = "" Then
                MessageBoxEx.Show("Unable to create a treeview node. Either your current console input is empty, or PowerShell is busy executing.", "No Information Available", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' The new entry is a OneLiner with a fresh GUID, Created and Modified both set to the
            ' current time, the NEW_ONELINER name and version "1.0".
            Dim te As TreeEntry = New TreeEntry
            te.Content = cont
            te.Type = TreeEntry.EntryType.OneLiner
            te.Created = Now
            te.Modified = Now
            te.GUID = Guid.NewGuid
            te.Name = NEW_ONELINER
            te.Version = "1.0"

            ' The node starts with placeholder text for the user to overwrite. Image 1 matches
            ' what CorrectImage gives a OneLiner, and the node Name is the GUID string, as in
            ' AssignNewGuids.
            Dim tn As TreeNode = New TreeNode("Please enter name")
            tn.Tag = te
            tn.SelectedImageIndex = 1
            tn.ImageIndex = 1
            tn.Name = te.GUID.ToString

            Dim entries As TreeNodeCollection = Nothing
            Dim idx As Integer = -1
            ' Same placement rule as DoClipPaste, but selectedEntry is read without a Nothing
            ' check. A selected node without a TreeEntry raises an exception that the Catch logs,
            ' and no node is added.
            If TreeView1.SelectedNode Is Nothing Then
                entries = TreeView1.Nodes
            Else
                Dim selectedEntry As TreeEntry = TreeView1.SelectedNode.Tag
                If selectedEntry.Type = TreeEntry.EntryType.Folder Then
                    entries = TreeView1.SelectedNode.Nodes
                Else
                    idx = TreeView1.SelectedNode.Index
                    Dim parent As TreeNode = TreeView1.SelectedNode.Parent
                    If parent Is Nothing Then
                        entries = TreeView1.Nodes
                    Else
                        entries = parent.Nodes
                    End If
                End If
            End If

            If idx = -1 Then
                entries.Add(tn)
            Else
                entries.Insert(idx + 1, tn)
            End If

            TreeView1.SelectedNode = tn
            tn.EnsureVisible()
            ' Label editing is turned on and started at once so the user names the new entry right
            ' away. Save runs while that edit is still open, so this save stores the placeholder
            ' text and the NEW_ONELINER name.
            TreeView1.LabelEdit = True
            tn.BeginEdit()
            Save()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try


    End Sub

    Private Sub CurrentScriptToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurrentScriptToolStripMenuItem.Click
        AddCurrentScript(True)
    End Sub


End Class
