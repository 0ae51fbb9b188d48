' Edits a tree of folder nodes together with a set of explorer-wide properties (name, author,
' description, startup script) and writes both to an XML file. setup must run first: with an empty
' file name it fills defaults for a new configuration, otherwise it loads the tree through
' GlobalTreeView, and in both cases it ends by applying read-only state. The node buttons add,
' delete and reorder nodes in AdvTreeSetting, whose Tags hold SystemNodeProperties shown in
' PropertyGridNode. _nsep is shared by setup, the text handlers and SaveXML and is kept in the
' tree's Tag so the serializer writes it. OK asks for a file name when new, refuses files already
' open in the main window's explorer pane, then saves.
Imports System.IO
Imports DevComponents.AdvTree
Public Class FormSystemExplorerConfiguration
    ''' <summary>
    ''' Task DataSet handed to setup. When it is Nothing, folders are deleted without any task
    ''' check; otherwise hasAssociatedTasks queries its "Tasks" table.
    ''' </summary>
    Private _tskdb As DataSet
    ''' <summary>
    ''' An empty value means a new configuration to both setup and ButtonOK_Click. The setter calls
    ''' Trim, so it must not be given Nothing.
    ''' </summary>
    Public Property xmlfilename As String
        Get
            Return _xmlfilename
        End Get
        Set(ByVal Value As String)
            _xmlfilename = Value.Trim
        End Set
    End Property
    Private _xmlfilename As String
    ''' <summary>
    ''' Explorer-wide properties. On the load path setup replaces this object with the one the
    ''' deserializer left in the tree's Tag, so read it only after setup.
    ''' </summary>
    Public _nsep As New SystemExplorerProperties
    ''' <summary>
    ''' The description and script editors are rebuilt inside setup. Their TextChanged handlers are
    ''' attached there with AddHandler, because these fields are not WithEvents.
    ''' </summary>
    Private TextBoxXDescription As New System.Windows.Forms.RichTextBox
    Private TextBoxXStartupScript As New System.Windows.Forms.RichTextBox

    ''' <summary>
    ''' Wraps a fresh GUID in braces, giving 38 characters. It is used both for the explorer GUID
    ''' and for each new node's Key.
    ''' </summary>
    Public Function getGUID() As String
        Dim g As String = "{" & System.Guid.NewGuid.ToString() & "}"
        Return g
    End Function

    ''' <summary>
    ''' Depth-first search that returns the first node whose FullPath equals nodeFullPath, or
    ''' Nothing. Children are searched before the node itself is compared.
    ''' </summary>
    Private Function findnode(ByVal nodes As DevComponents.AdvTree.NodeCollection, ByVal nodeFullPath As String) As DevComponents.AdvTree.Node
        Dim foundnode As DevComponents.AdvTree.Node

        For Each subnode As DevComponents.AdvTree.Node In nodes
            If subnode.Nodes.Count > 0 Then
                foundnode = Nothing
                ' A match found in the subtree is returned at once and ends the whole search;
                ' otherwise the loop goes on to compare subnode itself.
                foundnode = findnode(subnode.Nodes, nodeFullPath)
                If Not foundnode Is Nothing Then
                    Return foundnode
                End If
            End If
            If subnode.FullPath = nodeFullPath Then
                Return subnode
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' True while setup fills the controls, so the TextChanged handlers do not copy half-built
    ''' values back into _nsep.
    ''' </summary>
    Private insetup As Boolean = False
    ''' <summary>
    ''' Kept after setup so NodeMouseUp does not re-enable the editing buttons on a read-only form.
    ''' </summary>
    Private isreadonly As Boolean = False
    ''' <summary>
    ''' Prepares the form. _readonly locks editing, _name names a new configuration, nodefullpath
    ''' picks the node to select after loading, and _TasksDatabase enables the task check on delete.
    ''' </summary>
    Public Sub setup(ByVal _readonly As Boolean, Optional ByVal _name As String = "", Optional ByVal nodefullpath As String = "", Optional ByRef _TasksDatabase As DataSet = Nothing)
        ' Set before deserializing and before the FullPath lookup, because nodefullpath and the
        ' tasks table's Fullpath values are compared against paths built with this separator.
        AdvTreeSetting.PathSeparator = "\"
        insetup = True
        isreadonly = _readonly
        _tskdb = _TasksDatabase
        Try
            ' In VB, a Nothing string also compares equal to "", so a never-set file name takes
            ' this branch too.
            If _xmlfilename = "" Then
                '   load basic config
                _nsep.Name = _name
                _nsep.Created = Now()
                _nsep.GUID = getGUID()
                _nsep.Version = "1.0"
                _nsep.StartupScript = "$PSPSystemExplorerError = $true"
                _nsep.Description = "New System Explorer"
                _nsep.Author = "PowerShellPlus"
                txtName.Text = _name
                txtAuthor.Text = _nsep.Author

                ' The rich text box becomes the drop-down content. Its size comes from
                ' PreferredSize within the bounds set just above, and the maximum is then pinned
                ' to that size.
                TextBoxXDescription = New System.Windows.Forms.RichTextBox
                TextBoxXDescription.Multiline = True
                TextBoxXDescription.BorderStyle = BorderStyle.None
                TextBoxXDescription.MinimumSize = New Size(300, 100)
                TextBoxXDescription.MaximumSize = New Size(500, 200)
                TextBoxXDescription.WordWrap = False
                TextBoxXDescription.ScrollBars = RichTextBoxScrollBars.Both
                TextBoxXDescription.Text = _nsep.Description
                TextBoxXDescription.Size = TextBoxXDescription.PreferredSize
                TextBoxXDescription.MaximumSize = TextBoxXDescription.PreferredSize
                ' This AddHandler is what links edits in the rich text box to _nsep. The Handles
                ' clause on the handler does not name this control.
                AddHandler TextBoxXDescription.TextChanged, AddressOf TextBoxXDescription_TextChanged
                TextBoxDropDownDescription.DropDownControl = TextBoxXDescription
                ' The drop-down box shows only a preview. For example, an 80-character description
                ' shows characters 0 to 49, and the length test keeps Substring from reading past
                ' shorter text.
                If _nsep.Description.Length > 50 Then
                    TextBoxDropDownDescription.Text = _nsep.Description.Substring(0, 50)
                Else
                    TextBoxDropDownDescription.Text = _nsep.Description
                End If
                TextBoxDropDownDescription.WatermarkText = "click on dropdown to edit description"

                TextBoxXStartupScript = New System.Windows.Forms.RichTextBox
                TextBoxXStartupScript.Multiline = True
                TextBoxXStartupScript.BorderStyle = BorderStyle.None
                TextBoxXStartupScript.MinimumSize = New Size(300, 100)
                TextBoxXStartupScript.MaximumSize = New Size(500, 200)
                TextBoxXStartupScript.WordWrap = False
                TextBoxXStartupScript.ScrollBars = RichTextBoxScrollBars.Both
                TextBoxXStartupScript.Text = _nsep.StartupScript
                TextBoxXStartupScript.Size = TextBoxXStartupScript.PreferredSize
                TextBoxXStartupScript.MaximumSize = TextBoxXStartupScript.PreferredSize
                AddHandler TextBoxXStartupScript.TextChanged, AddressOf TextBoxXStartupScript_TextChanged
                TextBoxDropDownStartupScript.DropDownControl = TextBoxXStartupScript
                If _nsep.StartupScript.Length > 50 Then
                    TextBoxDropDownStartupScript.Text = _nsep.StartupScript.Substring(0, 50)
                Else
                    TextBoxDropDownStartupScript.Text = _nsep.StartupScript
                End If
                TextBoxDropDownStartupScript.WatermarkText = "click on dropdown to edit script"
                ' Stored in the Tag because ButtonOK_Click reads the default file name from the
                ' Tag, and SaveXML writes from it.
                AdvTreeSetting.Tag = _nsep
                ' The node buttons stay off until a node is clicked, since they act on
                ' SelectedNode.
                ButtonAddChild.Enabled = False
                ButtonNodeDelete.Enabled = False
                ButtonNodeMoveDown.Enabled = False
                ButtonNodeMoveUp.Enabled = False
                ' Skips the load path and jumps past End Try to the read-only handling.
                Exit Try
            End If
            '   deserialize the tree nodes into our tree control
            GlobalTreeView.DeserializeTreeViewSettingSystem(AdvTreeSetting, _xmlfilename)
            AdvTreeSetting.ExpandAll()
            ' An empty nodefullpath leaves nothing selected. The search runs only when the loaded
            ' tree has nodes.
            If nodefullpath = "" Then

            ElseIf AdvTreeSetting.Nodes.Count > 0 Then
                ' Uses SystemExplorer.findnode rather than this class's own; the result can be
                ' Nothing, which the next line checks.
                AdvTreeSetting.SelectedNode = SystemExplorer.findnode(AdvTreeSetting.Nodes, nodefullpath)
                If Not AdvTreeSetting.SelectedNode Is Nothing Then
                    AdvTreeSetting.SelectedNode.EnsureVisible()
                    PropertyGridNode.SelectedObject = AdvTreeSetting.SelectedNode.Tag
                    ButtonProcessWizard.Enabled = True
                End If
            End If
            ' Edits from here on go to the properties object loaded from the file.
            _nsep = AdvTreeSetting.Tag

            ' An empty Created or GUID is filled in here so the next save writes them.
            If _nsep.Created = "" Then
                _nsep.Created = Now()
            End If
            If _nsep.GUID = "" Then
                _nsep.GUID = getGUID()
            End If
            txtName.Text = _nsep.Name
            txtAuthor.Text = _nsep.Author

            ' Same editor construction as in the new-configuration branch, now seeded with the
            ' loaded description and script.
            TextBoxXDescription = New System.Windows.Forms.RichTextBox
            TextBoxXDescription.Multiline = True
            TextBoxXDescription.BorderStyle = BorderStyle.None
            TextBoxXDescription.MinimumSize = New Size(300, 100)
            TextBoxXDescription.MaximumSize = New Size(500, 200)
            TextBoxXDescription.WordWrap = False
            TextBoxXDescription.ScrollBars = RichTextBoxScrollBars.Both
            TextBoxXDescription.Text = _nsep.Description
            TextBoxXDescription.Size = TextBoxXDescription.PreferredSize
            TextBoxXDescription.MaximumSize = TextBoxXDescription.PreferredSize
            AddHandler TextBoxXDescription.TextChanged, AddressOf TextBoxXDescription_TextChanged
            TextBoxDropDownDescription.DropDownControl = TextBoxXDescription
            If _nsep.Description.Length > 50 Then
                TextBoxDropDownDescription.Text = _nsep.Description.Substring(0, 50)
            Else
                TextBoxDropDownDescription.Text = _nsep.Description
            End If
            TextBoxDropDownDescription.WatermarkText = "click on dropdown to edit description"

            TextBoxXStartupScript = New System.Windows.Forms.RichTextBox
            TextBoxXStartupScript.Multiline = True
            TextBoxXStartupScript.BorderStyle = BorderStyle.None
            TextBoxXStartupScript.MinimumSize = New Size(300, 100)
            TextBoxXStartupScript.MaximumSize = New Size(500, 200)
            TextBoxXStartupScript.WordWrap = False
            TextBoxXStartupScript.ScrollBars = RichTextBoxScrollBars.Both
            TextBoxXStartupScript.Text = _nsep.StartupScript
            TextBoxXStartupScript.Size = TextBoxXStartupScript.PreferredSize
            TextBoxXStartupScript.MaximumSize = TextBoxXStartupScript.PreferredSize
            AddHandler TextBoxXStartupScript.TextChanged, AddressOf TextBoxXStartupScript_TextChanged
            TextBoxDropDownStartupScript.DropDownControl = TextBoxXStartupScript
            If _nsep.StartupScript.Length > 50 Then
                TextBoxDropDownStartupScript.Text = _nsep.StartupScript.Substring(0, 50)
            Else
                TextBoxDropDownStartupScript.Text = _nsep.StartupScript
            End If
            TextBoxDropDownStartupScript.WatermarkText = "click on dropdown to edit script"
            ' Disabled even when a node was preselected above; a click on a node re-enables them.
            ButtonAddChild.Enabled = False
            ButtonNodeDelete.Enabled = False
            ButtonNodeMoveDown.Enabled = False
            ButtonNodeMoveUp.Enabled = False
        Catch ex As Exception
            ' Any load failure is logged, and setup still goes on to the read-only step below.
            CLog.WriteLog("Error connecting to management target: " & ex.Message & vbCrLf & ex.Source + vbCrLf + ex.StackTrace)
        End Try
        ' Runs on both paths and after a caught exception. The Else branch leaves the node buttons
        ' as they are, so they stay off until a node is clicked.
        If isreadonly Then
            PropertyGridNode.ReadOnly = True
            ButtonOK.Enabled = False
            ButtonAddChild.Enabled = False
            ButtonNodeDelete.Enabled = False
            ButtonNodeMoveDown.Enabled = False
            ButtonNodeMoveUp.Enabled = False
            ButtonAddRoot.Enabled = False
            ButtonProcessWizard.Enabled = False
            txtName.ReadOnly = True
            txtAuthor.ReadOnly = True
            TextBoxXDescription.ReadOnly = True
            TextBoxXStartupScript.ReadOnly = True
            AdvTreeSetting.AllowDrop = False
        Else
            txtName.ReadOnly = False
            txtAuthor.ReadOnly = False
            TextBoxXDescription.ReadOnly = False
            TextBoxXStartupScript.ReadOnly = False
            PropertyGridNode.ReadOnly = False
            ButtonOK.Enabled = True
        End If
        ' Cleared last so the handlers only start tracking user edits once every control has been
        ' filled.
        insetup = False
    End Sub

    ''' <summary>
    ''' Appends a "Static" root folder named with the current time and given a new GUID Key, selects
    ''' it, runs the wizard on the tree, and shows the node in the grid.
    ''' </summary>
    Private Sub ButtonAddRoot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddRoot.Click
        Try
            Dim nname As String = "New folder added " + Now.ToString
            Dim node_props As New SystemNodeProperties("Static")
            Dim newnode As New DevComponents.AdvTree.Node
            Dim sub_r
            newnode.Text = nname
            newnode.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Visible
            newnode.Expanded = True
            node_props.Name = nname
            node_props.Key = getGUID()
            newnode.Tag = node_props
            sub_r = AdvTreeSetting.Nodes.Add(newnode)
            ' The new node is the last root, so index Count - 1 selects it.
            AdvTreeSetting.SelectedNode = AdvTreeSetting.Nodes(AdvTreeSetting.Nodes.Count - 1)
            AdvTreeSetting.ExpandAll()
            Dim sub_setup As New FormSystemExplorerWizard
            ' Called with True here and with False from ButtonProcessWizard_Click.
            sub_setup.setup(AdvTreeSetting, True)
            PropertyGridNode.SelectedObject = AdvTreeSetting.SelectedNode.Tag
            ' The tree cannot be empty just after an Add, so the Else branch is the one that runs.
            If AdvTreeSetting.Nodes.Count = 0 Then
                ButtonAddChild.Enabled = False
                ButtonNodeDelete.Enabled = False
                ButtonNodeMoveDown.Enabled = False
                ButtonNodeMoveUp.Enabled = False
            Else
                ButtonAddChild.Enabled = True
                ButtonNodeDelete.Enabled = True
                ButtonNodeMoveDown.Enabled = True
                ButtonNodeMoveUp.Enabled = True
            End If
        Catch ex As Exception
            CLog.WriteLog("Error adding root folder: " & ex.Message & vbCrLf & ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Same as adding a root, but the node goes under SelectedNode, which must be set; a missing
    ''' selection throws and is logged by the Catch.
    ''' </summary>
    Private Sub ButtonAddChild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddChild.Click
        Try
            Dim nname As String = "New folder added " + Now.ToString
            Dim node_props As New SystemNodeProperties("Static")
            Dim newnode As New DevComponents.AdvTree.Node
            Dim sub_r
            newnode.Text = nname
            newnode.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Visible
            newnode.Expanded = True
            node_props.Name = nname
            node_props.Key = getGUID()
            newnode.Tag = node_props
            sub_r = AdvTreeSetting.SelectedNode.Nodes.Add(newnode)
            AdvTreeSetting.SelectedNode = AdvTreeSetting.SelectedNode.Nodes(AdvTreeSetting.SelectedNode.Nodes.Count - 1)
            AdvTreeSetting.ExpandAll()
            Dim sub_setup As New FormSystemExplorerWizard
            sub_setup.setup(AdvTreeSetting, True)
            PropertyGridNode.SelectedObject = AdvTreeSetting.SelectedNode.Tag
            ' Tests the root count, which is nonzero because the selected parent is in the tree.
            If AdvTreeSetting.Nodes.Count = 0 Then
                ButtonAddChild.Enabled = False
                ButtonNodeDelete.Enabled = False
                ButtonNodeMoveDown.Enabled = False
                ButtonNodeMoveUp.Enabled = False
            Else
                ButtonAddChild.Enabled = True
                ButtonNodeDelete.Enabled = True
                ButtonNodeMoveDown.Enabled = True
                ButtonNodeMoveUp.Enabled = True
            End If
        Catch ex As Exception
            CLog.WriteLog("Error creating child folder: " & ex.Message & vbCrLf & ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then removes the selected node and its subtree. When a task DataSet
    ''' was given, the removal is refused if the node or any descendant has tasks.
    ''' </summary>
    Private Sub ButtonNodeDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNodeDelete.Click
        Try
            If DevComponents.DotNetBar.MessageBoxEx.Show("Remove folder " & AdvTreeSetting.SelectedNode.Text & "?", "Remove folder", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                If _tskdb Is Nothing Then

                    AdvTreeSetting.SelectedNode.Remove()
                Else
                    If hasAssociatedTasks(AdvTreeSetting.SelectedNode) Then
                        DevComponents.DotNetBar.MessageBoxEx.Show("The folder you are attempting to delete has associated tasks. A folder can not be deleted until all folder tasks are removed. Delete has been cancelled.", _
                        "Remove folder", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    AdvTreeSetting.SelectedNode.Remove()
                End If
                ' After a removal, the first root is selected and shown, or every node button is
                ' disabled when no nodes are left.
                If AdvTreeSetting.Nodes.Count = 0 Then
                    ButtonAddChild.Enabled = False
                    ButtonNodeDelete.Enabled = False
                    ButtonNodeMoveDown.Enabled = False
                    ButtonNodeMoveUp.Enabled = False
                    ButtonProcessWizard.Enabled = False
                Else
                    AdvTreeSetting.SelectedNode = AdvTreeSetting.Nodes(0)
                    PropertyGridNode.SelectedObject = AdvTreeSetting.Nodes(0).Tag
                    ButtonAddChild.Enabled = True
                    ButtonNodeDelete.Enabled = True
                    ButtonNodeMoveDown.Enabled = True
                    ButtonNodeMoveUp.Enabled = True
                    ButtonProcessWizard.Enabled = True
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error connecting management target: " & ex.Message & vbCrLf & ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Moves by inserting a deep copy and then removing the original. For example, with the current
    ''' node at index 2 and the previous one at 1, the copy goes in at 1, the original shifts to 3
    ''' and is removed. A first child moves just before its parent in the grandparent's collection,
    ''' and a first root, or the first child of a root, stays where it is.
    ''' </summary>
    Private Sub ButtonNodeMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNodeMoveUp.Click
        Try
            Dim curnode As Node = AdvTreeSetting.SelectedNode
            Dim prevnode As Node = curnode.PrevNode
            Dim newnode As Node = curnode.DeepCopy
            If (Not prevnode Is Nothing) Then
                If (curnode.Parent Is Nothing) Then
                    AdvTreeSetting.Nodes.Insert(prevnode.Index, newnode)
                Else
                    curnode.Parent.Nodes.Insert(prevnode.Index, newnode)
                End If
                curnode.Remove()
                AdvTreeSetting.SelectedNode = newnode
            Else
                If (Not curnode.Parent Is Nothing) AndAlso Not curnode.Parent.Parent Is Nothing Then
                    curnode.Parent.Parent.Nodes.Insert(curnode.Parent.Index, newnode)
                    curnode.Remove()
                    AdvTreeSetting.SelectedNode = newnode
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error connecting management target: " & ex.Message & vbCrLf & ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of moving up. With the current node at 1 and the next at 2, the copy goes in at 3,
    ''' then the original is removed, leaving the next node at 1 and the copy at 2. A last child
    ''' moves just after its parent in the grandparent's collection.
    ''' </summary>
    Private Sub ButtonNodeMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNodeMoveDown.Click
        Try
            Dim curnode As Node = AdvTreeSetting.SelectedNode
            Dim nextnode As Node = curnode.NextNode
            Dim newnode As Node = curnode.DeepCopy
            If (Not nextnode Is Nothing) Then
                If (curnode.Parent Is Nothing) Then
                    AdvTreeSetting.Nodes.Insert(nextnode.Index + 1, newnode)
                Else
                    curnode.Parent.Nodes.Insert(nextnode.Index + 1, newnode)
                End If
                curnode.Remove()
                AdvTreeSetting.SelectedNode = newnode
            Else
                If (Not curnode.Parent Is Nothing) AndAlso Not curnode.Parent.Parent Is Nothing Then
                    curnode.Parent.Parent.Nodes.Insert(curnode.Parent.Index + 1, newnode)
                    curnode.Remove()
                    AdvTreeSetting.SelectedNode = newnode
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error connecting management target: " & ex.Message & vbCrLf & ex.Source + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' For a new configuration, the save dialog repeats until it returns a name that is not already
    ''' loaded; Cancel leaves through Exit Try. After that the file is saved.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            Dim wasnew As Boolean = (_xmlfilename = "")
            If _xmlfilename = "" Then
                Dim filename As String = ""
                Dim _fileexists As String = ""
                Dim savedfile As Boolean = False
                Dim dlgresult As DialogResult
                Do
                    With SaveFileDialog1
                        ' The default name comes from the explorer Name held in the Tag; for
                        ' example, the Name "Servers" gives "Servers.xml".
                        .FileName = TryCast(AdvTreeSetting.Tag, SystemExplorerProperties).Name & ".xml"
                        .InitialDirectory = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.SystemExplorer)
                        .AddExtension = True
                        .Filter = "XML Document|*.xml"
                        .FilterIndex = 0
                        .DefaultExt = ".xml"
                        .OverwritePrompt = True

                        dlgresult = .ShowDialog
                        If dlgresult = DialogResult.OK Then
                            filename = .FileName
                        ElseIf dlgresult = DialogResult.Cancel Then
                            Exit Try
                        End If
                    End With

                    ' An empty name leaves savedfile False, so the dialog shows again.
                    If filename = "" Then
                        savedfile = False
                    Else
                        ' check to see if the file is already loaded
                        If CheckDuplicateFile(filename, False) = 0 Then
                            DevComponents.DotNetBar.MessageBoxEx.Show("""" & Path.GetFileName(Me.SaveFileDialog1.FileName) & """ is in use by the QuickClick Library.", "Save Error", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                            savedfile = False
                        Else
                            savedfile = True
                        End If

                    End If
                Loop While savedfile = False
                ' The field is set only after a name that is not a duplicate has been chosen.
                _xmlfilename = filename
            End If
            ' SaveXML's parameter shadows the field, so the field is passed to it explicitly. On
            ' failure a new configuration goes back to an empty name, so the next OK asks for a
            ' file again.
            If Not SaveXML(_xmlfilename) Then
                If wasnew Then _xmlfilename = ""
                DevComponents.DotNetBar.MessageBoxEx.Show("The file could not be saved.", "Save Error", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
        ' Only the failed-save path returns before this line; Cancel and caught exceptions also
        ' reach it.
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' The parameter hides the field of the same name. Modified is stamped on every save, and _nsep
    ''' is put back in the Tag because the serializer writes the plugin properties from there.
    ''' Returns False when the file could not be written (the error is logged).
    ''' </summary>
    Public Function SaveXML(ByVal _xmlfilename As String) As Boolean
        Try
            _nsep.Modified = Now
            AdvTreeSetting.Tag = _nsep
            GlobalTreeView.SerializeTreeViewSystem(AdvTreeSetting, _xmlfilename)
            Return True
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 when a loaded explorer in the main window's navigation pane already uses path, and
    ''' 1 otherwise.
    ''' </summary>
    Public Function CheckDuplicateFile(ByVal path As String, ByVal showwarning As Boolean) As Integer
        For Each ctrl As Control In GlobalVars._mainapp.SystemExplorer.NavigationPane1.Controls
            Try
                If ctrl.Controls.Count > 0 Then
                    ' Each pane control with children is read as holding a
                    ' UserControlSystemExplorer first. A child of another type throws, and the
                    ' Catch logs it so the scan moves on to the next control.
                    Dim _x As UserControlSystemExplorer = ctrl.Controls(0)
                    Dim nep As SystemExplorerProperties = _x.AdvTreeObject.Tag
                    ' The comparison ignores case through ToLower, so "Lib.XML" matches "lib.xml".
                    If _x.FileName.ToLower = path.ToLower Then
                        If showwarning Then
                            DevComponents.DotNetBar.MessageBoxEx.Show("The QuickClick Library '" & nep.Name & "' is already loaded.", "File Exists", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If
                        Return 0
                    End If
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        Next
        Return 1
    End Function

    ''' <summary>
    ''' Selection follows the mouse-up node, and its properties are shown. The editing buttons come
    ''' on only when the form is not read-only.
    ''' </summary>
    Private Sub AdvTreeSetting_NodeMouseUp(ByVal sender As Object, ByVal e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles AdvTreeSetting.NodeMouseUp
        AdvTreeSetting.SelectedNode = e.Node
        PropertyGridNode.SelectedObject = e.Node.Tag
        If Not isreadonly Then
            ButtonNodeDelete.Enabled = True
            ButtonNodeMoveDown.Enabled = True
            ButtonNodeMoveUp.Enabled = True
            ButtonAddChild.Enabled = True
            ButtonProcessWizard.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps the node's text and image in step with the grid's Name and Image rows. Rows are
    ''' matched by their displayed label.
    ''' </summary>
    Private Sub PropertyGridNode_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGridNode.PropertyValueChanged
        Dim changedItem As System.Windows.Forms.GridItem = e.ChangedItem
        If changedItem.Label = "Name" Then
            AdvTreeSetting.SelectedNode.Text = changedItem.Value
        End If
        If changedItem.Label = "Image" Then
            AdvTreeSetting.SelectedNode.Image = changedItem.Value
        End If
    End Sub

    ''' <summary>
    ''' Runs the wizard on the current tree, then refreshes the grid with the selected node's Tag. A
    ''' node must be selected at that point.
    ''' </summary>
    Private Sub ButtonProcessWizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonProcessWizard.Click
        Dim sub_setup As New FormSystemExplorerWizard
        sub_setup.setup(AdvTreeSetting, False)
        PropertyGridNode.SelectedObject = AdvTreeSetting.SelectedNode.Tag
    End Sub

    ''' <summary>
    ''' Copies the name into _nsep, except while setup is filling the form.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        If insetup Then Exit Sub
        _nsep.Name = txtName.Text
    End Sub

    Private Sub txtAuthor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAuthor.TextChanged
        If insetup Then Exit Sub
        _nsep.Author = txtAuthor.Text
    End Sub

    ''' <summary>
    ''' Besides the events in the Handles clause, setup attaches this handler to the rich text box.
    ''' Whichever control raises it, the text is always read from the rich text box, and the preview
    ''' is re-cut to 50 characters.
    ''' </summary>
    Private Sub TextBoxXDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAuthor.TextChanged, TextBoxDropDownDescription.TextChanged
        If insetup Then Exit Sub
        _nsep.Description = TextBoxXDescription.Text
        If _nsep.Description.Length > 50 Then
            TextBoxDropDownDescription.Text = _nsep.Description.Substring(0, 50)
        Else
            TextBoxDropDownDescription.Text = _nsep.Description
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as the description handler: the text is read from the script editor and the
    ''' drop-down preview is trimmed to 50 characters.
    ''' </summary>
    Private Sub TextBoxXStartupScript_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAuthor.TextChanged, TextBoxDropDownStartupScript.TextChanged
        If insetup Then Exit Sub
        _nsep.StartupScript = TextBoxXStartupScript.Text
        If _nsep.StartupScript.Length > 50 Then
            TextBoxDropDownStartupScript.Text = _nsep.StartupScript.Substring(0, 50)
        Else
            TextBoxDropDownStartupScript.Text = _nsep.StartupScript
        End If
    End Sub

    ' recurse through the tree and check each node for existance in tasks before deleting it.
    Private Function hasAssociatedTasks(ByVal snode As Node) As Boolean
        Dim _hastasks As Boolean = False
        ' look for all child nodes   
        For n As Integer = 0 To snode.Nodes.Count - 1
            Try
                Dim nd As Node = snode.Nodes(n)
                ' The recursive call also queries nd itself, so a child that has its own children
                ' is looked up twice.
                If nd.Nodes.Count > 0 AndAlso hasAssociatedTasks(nd) Then
                    Return True
                End If
                Dim t As Object = nd.FullPath
                Dim key As Object = TryCast(nd.Tag, SystemNodeProperties).Key

                Dim tkt = _tskdb.Tables("Tasks")
                ' Single quotes are doubled for the DataTable.Select literal, so a path "Bob's"
                ' becomes 'Bob''s'. A row counts when either its Fullpath or its FolderGUID
                ' matches.
                Dim filterstring As String = "Fullpath = '" & Replace(t, "'", "''") & "' OR FolderGUID = '" & Replace(key, "'", "''") & "'"
                Dim foundnodes As DataRow() = tkt.Select(filterstring)
                If foundnodes.Length > 0 Then
                    Return True
                End If
            Catch ex As Exception
                ' A failure for one child, such as a Tag that is not SystemNodeProperties, is
                ' logged, and that child counts as having no tasks.
                CLog.WriteLog("Error: " + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
            End Try
        Next

        ' The node itself is checked outside any Try, so an error here reaches the Catch in
        ' ButtonNodeDelete_Click, which logs it and deletes nothing.
        Dim nf As Object = snode.FullPath
        Dim nkey As Object = TryCast(snode.Tag, SystemNodeProperties).Key

        Dim tasksTable = _tskdb.Tables("Tasks")
        Dim filterstringk As String = "Fullpath = '" & Replace(nf, "'", "''") & "' OR FolderGUID = '" & Replace(nkey, "'", "''") & "'"
        Dim foundnodesk As DataRow() = tasksTable.Select(filterstringk)
        If foundnodesk.Length > 0 Then
            Return True
        End If

        ' Reached only when no query matched, so the result is False.
        Return _hastasks
    End Function

    Private Sub FormSystemExplorerConfiguration_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F1 opens the main window's help pane on a topic.
        If e.KeyCode = Keys.F1 Then
            GlobalVars._mainapp.ShowHelpWindow()
            GlobalVars._mainapp.helpform.WebHelp1.Navigate("", "PSP/PowerShellPlus Professional Edition/Managing PowerShellPlus/Using Tool Windows/System Explorer/Plugins.htm#PluginConfiguration")
        End If
    End Sub

    ''' <summary>
    ''' Entering the preview box opens the drop-down and focuses the full editor, so typing goes
    ''' into the rich text box and not the 50-character preview.
    ''' </summary>
    Private Sub TextBoxDropDownDescription_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDropDownDescription.Enter
        TextBoxDropDownDescription.ShowDropDown()
        TextBoxXDescription.Select()
    End Sub

    Private Sub TextBoxDropDownStartupScript_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDropDownStartupScript.Enter
        TextBoxDropDownStartupScript.ShowDropDown()
        TextBoxXStartupScript.Select()
    End Sub
End Class
