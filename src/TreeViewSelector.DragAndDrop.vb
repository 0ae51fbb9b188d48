' Adds scripts to the library tree and handles its context-menu, toolbar, sharing and upload
' commands. Each of the four add routines here (current editor script, API call, shared script,
' inserted script) builds a TreeEntry and stores it in a new TreeNode's Tag, with the entry GUID
' as the node Name. Each places that node relative to TreeView1.SelectedNode and calls Save on
' success. Editor and console text come in through the QueryScriptPath and QueryConsoleText
' events, so these methods depend on the event handlers filling the variables they pass. Most
' failures are caught and written to CLog rather than rethrown, while the upload and save-dialog
' handlers report them in a message box.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Windows
Imports ActiproSoftware.SyntaxEditor

Partial Friend Class TreeViewSelector
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Adds the active editor's script as a library entry. An unsaved buffer becomes an
    ''' EmbeddedScript that holds the code itself, and a saved file becomes a Script that holds only
    ''' the file path. getCode is passed on to the QueryScriptPath handler.
    ''' </summary>
    Public Sub AddCurrentScript(Optional ByVal getCode As Boolean = False)

        Try
            Dim _scriptpath As String
            Dim _scriptContent As String

            ' The handler has to fill _scriptpath and _scriptContent. An unsaved buffer is
            ' reported as an empty path or as a bare extension such as ".ps1", which the checks
            ' below treat as "no file".
            RaiseEvent QueryScriptPath(_mainapp._ActiveEditor, _scriptpath, _scriptContent, getCode)

            ' Code is required only for the no-file case. A saved file with an empty body passes,
            ' because its content is read from disk and not stored here.
            If _scriptpath = "" OrElse _scriptpath.StartsWith(".") Then
                If _scriptContent = "" Then
                    DevComponents.DotNetBar.MessageBoxEx.Show("Please open the editor and enter code first.", "No Code Available", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            ' Contains is used rather than an exact match, so "C:\a.PS1" (".ps1") and "x.ps1xml"
            ' both pass, while a bare empty path gives extension "" and is rejected. An embedded
            ' buffer must therefore arrive as ".ps1" or ".vbs" to get past this point.
            If (Path.GetExtension(_scriptpath).ToLower.Contains("ps1") Or Path.GetExtension(_scriptpath).ToLower.Contains("vbs")) Then
                'PowerShell and VBScript are supported
            Else
                DevComponents.DotNetBar.MessageBoxEx.Show("QuickClick Library only supports PowerShell Script and VBScript.", "Unsupported Format", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim _scripttile As String = ""
            Dim _scriptfilter As String = ""
            Dim _content As String
            Dim _type As TreeEntry.EntryType
            Dim imageid As Integer

            ' Same "no file" test as above. From here the two kinds of entry differ in content,
            ' type, title and icon.
            If _scriptpath = "" OrElse _scriptpath.StartsWith(".") Then
                'Ask for a name
                Dim _name As String = InputBox("Enter Name the new Library entry ", "New Library entry")
                ' An empty reply from InputBox, which includes Cancel, stops the add before
                ' anything is created.
                If _name = "" Then Exit Sub
                _content = _scriptContent
                _type = TreeEntry.EntryType.EmbeddedScript

                _scripttile = _name
                _scriptfilter = _scriptpath
                ' The filter is the raw path value and is not lower-cased, so ".VBS" falls to Case
                ' Else (icon 16). Embedded entries use icons 12, 3 or 16, while file entries use
                ' 10, 2 or 15.
                Select Case _scriptfilter
                    Case ".vbs"
                        imageid = 12
                    Case "", ".ps1"
                        imageid = 3
                    Case Else
                        imageid = 16
                End Select

            Else
                ' For files, Content is the path itself. For example, "C:\s\Backup.ps1" gives
                ' title "Backup", Language ".ps1" and icon 2.
                _content = _scriptpath
                _type = TreeEntry.EntryType.Script
                _scripttile = System.IO.Path.GetFileNameWithoutExtension(_scriptpath)
                _scriptfilter = Path.GetExtension(_scriptpath).ToLower
                Select Case _scriptfilter
                    Case ".vbs"
                        imageid = 10
                    Case "", ".ps1"
                        imageid = 2
                    Case Else
                        imageid = 15
                End Select


            End If

            Dim currentnode As TreeNode
            Dim currentcollection As TreeNodeCollection
            Dim activeindex As Integer = -1

            ' Placement rule. With no selection the entry goes at the root. On a folder it is
            ' appended as that folder's child. On any other node it becomes a sibling inserted
            ' right after it, with activeindex holding that node's index.
            If TreeView1.SelectedNode Is Nothing Then
                currentcollection = TreeView1.Nodes
            Else
                Dim selectedelement As TreeEntry = TreeView1.SelectedNode.Tag

                If selectedelement.Type = TreeEntry.EntryType.Folder Then
                    'add the item as a child
                    currentcollection = TreeView1.SelectedNode.Nodes
                Else
                    'add the item to the active node's parent collection
                    activeindex = TreeView1.SelectedNode.Index
                    Dim pnode As TreeNode = TreeView1.SelectedNode.Parent
                    If pnode Is Nothing Then
                        currentcollection = TreeView1.Nodes
                    Else
                        currentcollection = pnode.Nodes
                    End If
                End If

            End If

            ' Created and Modified both take the current time, and Version always starts at "1.0"
            ' for new entries.
            Dim currentEntry As New TreeEntry
            currentEntry.Content = _content
            currentEntry.Type = _type
            currentEntry.Created = Now
            currentEntry.Modified = Now
            currentEntry.GUID = Guid.NewGuid
            currentEntry.Name = _scripttile
            currentEntry.Language = _scriptfilter
            currentEntry.Version = "1.0"
            'add the entry to the current list
            currentnode = New TreeNode(_scripttile)
            currentnode.Tag = currentEntry
            currentnode.SelectedImageIndex = imageid
            currentnode.ImageIndex = imageid
            ' The node Name carries the GUID string, which gives each node a unique key for by-key
            ' lookups in TreeNodeCollection.
            currentnode.Name = currentEntry.GUID.ToString
            ' With activeindex -1 the node is appended. Otherwise, with the selected node at index
            ' 2, it is inserted at index 3, directly below the selection.
            If activeindex = -1 Then
                currentcollection.Add(currentnode)
            Else
                currentcollection.Insert(activeindex + 1, currentnode)
            End If

            TreeView1.SelectedNode = currentnode
            currentnode.EnsureVisible()

            ' BeginEdit throws unless LabelEdit is enabled, so LabelEdit has to be set first to
            ' let the user rename the new entry at once.
            TreeView1.LabelEdit = True
            currentnode.BeginEdit()

            ' Save runs right after BeginEdit, so the stored name is the title set here, before
            ' any rename is typed.
            Save()
            Exit Sub

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Same flow as AddCurrentScript, except the entry name comes from the caller instead of an
    ''' InputBox. It still shows message boxes on missing code or unsupported formats, and still
    ''' opens the label editor.
    ''' </summary>
    Public Sub AddCurrentScriptAPI(ByVal name As String)

        Try
            ' Code is always requested, matching AddCurrentScript(True).
            Dim getCode As Boolean = True

            Dim _scriptpath As String
            Dim _scriptContent As String

            RaiseEvent QueryScriptPath(_mainapp._ActiveEditor, _scriptpath, _scriptContent, getCode)

            If _scriptpath = "" OrElse _scriptpath.StartsWith(".") Then
                If _scriptContent = "" Then
                    DevComponents.DotNetBar.MessageBoxEx.Show("Please open the editor and enter code first.", "No Code Available", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            If (Path.GetExtension(_scriptpath).ToLower.Contains("ps1") Or Path.GetExtension(_scriptpath).ToLower.Contains("vbs")) Then
                'PowerShell and VBScript are supported
            Else
                DevComponents.DotNetBar.MessageBoxEx.Show("QuickClick Library only supports PowerShell Script and VBScript.", "Unsupported Format", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim _scripttile As String = ""
            Dim _scriptfilter As String = ""
            Dim _content As String
            Dim _type As TreeEntry.EntryType
            Dim imageid As Integer

            If _scriptpath = "" OrElse _scriptpath.StartsWith(".") Then
                'Use the given name
                Dim _name As String = name
                ' An empty name aborts without creating a node, just as a cancelled InputBox does
                ' in the interactive version.
                If _name = "" Then Exit Sub
                _content = _scriptContent
                _type = TreeEntry.EntryType.EmbeddedScript

                _scripttile = _name
                _scriptfilter = _scriptpath
                Select Case _scriptfilter
                    Case ".vbs"
                        imageid = 12
                    Case "", ".ps1"
                        imageid = 3
                    Case Else
                        imageid = 16
                End Select

            Else
                _content = _scriptpath
                _type = TreeEntry.EntryType.Script
                _scripttile = System.IO.Path.GetFileNameWithoutExtension(_scriptpath)
                _scriptfilter = Path.GetExtension(_scriptpath).ToLower
                Select Case _scriptfilter
                    Case ".vbs"
                        imageid = 10
                    Case "", ".ps1"
                        imageid = 2
                    Case Else
                        imageid = 15
                End Select
            End If

            Dim currentnode As TreeNode
            Dim currentcollection As TreeNodeCollection
            Dim activeindex As Integer = -1

            If TreeView1.SelectedNode Is Nothing Then
                currentcollection = TreeView1.Nodes
            Else
                Dim selectedelement As TreeEntry = TreeView1.SelectedNode.Tag

                If selectedelement.Type = TreeEntry.EntryType.Folder Then
                    'add the item as a child
                    currentcollection = TreeView1.SelectedNode.Nodes
                Else
                    'add the item to the active node's parent collection
                    activeindex = TreeView1.SelectedNode.Index
                    Dim pnode As TreeNode = TreeView1.SelectedNode.Parent
                    If pnode Is Nothing Then
                        currentcollection = TreeView1.Nodes
                    Else
                        currentcollection = pnode.Nodes
                    End If
                End If

            End If

            Dim currentEntry As New TreeEntry
            currentEntry.Content = _content
            currentEntry.Type = _type
            currentEntry.Created = Now
            currentEntry.Modified = Now
            currentEntry.GUID = Guid.NewGuid
            currentEntry.Name = _scripttile
            currentEntry.Language = _scriptfilter
            currentEntry.Version = "1.0"
            'add the entry to the current list
            currentnode = New TreeNode(_scripttile)
            currentnode.Tag = currentEntry
            currentnode.SelectedImageIndex = imageid
            currentnode.ImageIndex = imageid
            currentnode.Name = currentEntry.GUID.ToString
            If activeindex = -1 Then
                currentcollection.Add(currentnode)
            Else
                currentcollection.Insert(activeindex + 1, currentnode)
            End If

            TreeView1.SelectedNode = currentnode
            currentnode.EnsureVisible()

            ' The node opens for renaming even though the name was supplied by the caller.
            TreeView1.LabelEdit = True
            currentnode.BeginEdit()

            Save()
            Exit Sub

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try


    End Sub

#Region "Drag and Drop"



    ''' <summary>
    ''' Repaints the tree once a drag leaves it. Nothing happens while the library is read-only.
    ''' </summary>
    Private Sub TreeView1_DragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles TreeView1.DragLeave
        If _readOnly Then Exit Sub
        TreeView1.Refresh()
    End Sub


    ''' <summary>
    ''' Sends the selected entry to the console through ExecuteCurrentNode in console-insert mode.
    ''' </summary>
    Private Sub CopyToConsoleToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToConsoleToolStripMenuItem.Click
        ExecuteCurrentNode(InsertMode.ConsoleInsert, False, True)
    End Sub
    ''' <summary>
    ''' Sends the selected entry to the editor. It differs from the console command in mode and in
    ''' the third argument.
    ''' </summary>
    Private Sub CopyToEditorToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToEditorToolStripMenuItem.Click
        ExecuteCurrentNode(InsertMode.EditorInsert, False, False)
    End Sub
    ''' <summary>
    ''' Any node click hides the tooltip before the click is processed further.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick1(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        HideTooltip()
    End Sub
    ''' <summary>
    ''' Deep-copies an object by round-tripping it through XmlSerializer. Only state that
    ''' XmlSerializer handles survives, which means public read/write members of a type with a
    ''' parameterless constructor. Any failure is logged and Nothing is returned.
    ''' </summary>
    Private Function Clone(ByVal o As Object) As Object
        Dim co As Object = Nothing
        Try

            Dim ser As New XmlSerializer(o.GetType())
            Dim mem As New MemoryStream()

            Dim xtw As New System.Xml.XmlTextWriter(mem, New System.Text.UTF8Encoding)
            xtw.Formatting = System.Xml.Formatting.Indented
            xtw.IndentChar = " "c
            xtw.Indentation = 5

            ser.Serialize(xtw, o)

            Dim doc As New System.Xml.XmlDocument
            ' The serialized bytes are parsed into an XmlDocument, and its OuterXml is what gets
            ' deserialized. The indented layout written above is not kept in that text.
            doc.LoadXml(System.Text.Encoding.UTF8.GetString(mem.ToArray))

            Dim s As String = doc.OuterXml.ToString

            Dim _payload As Byte() = System.Text.Encoding.UTF8.GetBytes(s)
            Dim memread As New MemoryStream(_payload)
            Dim xtread As New System.Xml.XmlTextReader(memread)
            ' The serializer built for o.GetType() reads the XML back, so the result has the same
            ' runtime type as the input.
            Dim _o As Object = ser.Deserialize(xtread)

            mem = Nothing
            memread = Nothing
            xtread = Nothing
            _payload = Nothing
            ser = Nothing
            xtw = Nothing
            xtread = Nothing

            co = _o
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

        ' co stays Nothing unless every step above succeeded.
        Return co
    End Function


    ''' <summary>
    ''' Opens the selected entry for editing. Embedded scripts and one-liners are inserted into the
    ''' editor from their stored code. A Script entry opens the file whose path is its Content.
    ''' Folders and other types do nothing.
    ''' </summary>
    Public Sub EditInEditorToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditInEditorToolStripMenuItem.Click
        Dim _scriptname As String = ""
        Try

            ' With no node selected, SelectedNode is Nothing and this line throws, so the error is
            ' logged instead.
            Dim currenttree As TreeEntry = TreeView1.SelectedNode.Tag

            Select Case currenttree.Type
                Case TreeEntry.EntryType.EmbeddedScript
                    ExecuteCurrentNode(InsertMode.EditorInsert, False, True)

                Case TreeEntry.EntryType.OneLiner
                    ExecuteCurrentNode(InsertMode.EditorInsert, False, True)

            End Select

            ' Checked separately after the Select, because only Script entries hold a path rather
            ' than code.
            If currenttree.Type = TreeEntry.EntryType.Script Then
                _scriptname = currenttree.Content
                _mainapp.OpenFile(_scriptname)
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try


    End Sub


    Private Sub MergeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MergeToolStripMenuItem.Click
        ' AskForPath returns "" when the user cancels, so Merge runs only when a file was chosen.
        Dim _filename As String = AskForPath("Select File To Merge", "XML Document|*.xml")
        If _filename = "" Then Exit Sub
        Try
            Merge(_filename)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

    End Sub

    Private Sub ScriptFromFileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ScriptFromFileToolStripMenuItem.Click

        ' The dialog filter offers only .ps1 and .vbs, but the extension is checked again below.
        Dim _file As String = AskForPath("Select Script File", "PowerShell-Script|*.ps1|VB-Script|*.vbs")
        If _file = "" Then Exit Sub

        If (Path.GetExtension(_file).ToLower.Contains("ps1") Or Path.GetExtension(_file).ToLower.Contains("vbs")) Then
            'PowerShell and VBScript are supported
        Else
            DevComponents.DotNetBar.MessageBoxEx.Show("QuickClick Library only supports PowerShell Script and VBScript.", "Unsupported Format", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' A chosen path that no longer exists ends the command silently, with no message.
        If Not System.IO.File.Exists(_file) Then Exit Sub
        AddScript(_file)

    End Sub
    ''' <summary>
    ''' Returns whatever EditPanelEntry produces.
    ''' </summary>
    Friend Function ShowProperties() As TreeEntry
        Return EditPanelEntry()
    End Function

    ''' <summary>
    ''' Replaces the selected entry's Content with the current console text after the user confirms.
    ''' The type is not checked, so a Script entry's path is overwritten with code as well.
    ''' </summary>
    Private Sub UpdateFromConsoleToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UpdateFromConsoleToolStripMenuItem.Click
        Dim _selectednode As TreeNode

        Dim _savecode As String = ""
        _savecode = ""

        ' The code relies on the QueryConsoleText handler filling _savecode, which was reset to ""
        ' first. An empty result is treated as "no console code".
        RaiseEvent QueryConsoleText(_savecode)

        If _savecode = "" Then
            DevComponents.DotNetBar.MessageBoxEx.Show("Please enter code into the console first.", "No Data Available", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        _selectednode = TreeView1.SelectedNode
        'A node with an entry has to be selected
        If _selectednode Is Nothing Then Exit Sub
        ' Nodes without a TreeEntry in Tag cannot be updated, so the command stops quietly.
        If _selectednode.Tag Is Nothing Then Exit Sub


        ' The full code appears in the confirmation text so the user can see exactly what will be
        ' stored. Only an explicit No cancels.
        Dim _dialog As DialogResult = DevComponents.DotNetBar.MessageBoxEx.Show("Do you want to update this node with the following code:" & (vbNewLine & vbNewLine) & _savecode, "Update", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If _dialog = DialogResult.No Then Exit Sub
        ' The entry is changed in place through the node's Tag, and Save then persists the whole
        ' tree.
        Dim scriptEntry As TreeEntry = _selectednode.Tag
        scriptEntry.Content = _savecode
        _savecode = ""
        Save()

    End Sub

    ''' <summary>
    ''' Check-in is done by EmbedEntry.
    ''' </summary>
    Private Sub CheckInToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CheckInToolStripMenuItem.Click
        EmbedEntry()
    End Sub

#End Region

#Region "Dock Toolbar"

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        ' Adds the current console contents as an entry.
        AddCurrentConsole()
    End Sub


    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        ' Same as the interactive add, with the script's code requested from the editor.
        AddCurrentScript(True)
    End Sub

    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        ' Creates a folder with an empty name.
        AddFolder("")
    End Sub


#End Region

#Region "Script Sharing"


    ''' <summary>
    ''' Adds a shared script as an EmbeddedScript and recreates the folder path contained in
    ''' _scriptname. Tags, Origin, Created, Modified and Description are kept from ShareEntry. A
    ''' fresh GUID and Version "1.0" are assigned, and the selection is not moved.
    ''' </summary>
    Private Sub InsertScriptShare(ByVal _scriptname As String, ByVal ShareEntry As TreeEntry)

        Try
            Dim _scripttile As String = ""
            Dim _content As String = ""
            Dim _filetype As String = ""

            _scripttile = _scriptname
            _content = ShareEntry.Content
            Dim _type As TreeEntry.EntryType = TreeEntry.EntryType.EmbeddedScript
            ' Only the bare file name becomes the title, while the directory part drives the
            ' folder rebuild below. For example, "Tools\Net\Ping.ps1" gives the title "Ping" and
            ' Language ".ps1".
            _scripttile = System.IO.Path.GetFileNameWithoutExtension(_scripttile)
            _filetype = Path.GetExtension(_scriptname).ToLower
            ' Shared scripts always use icon 4, whatever their language.
            Dim imageid As Integer = 4


            Dim currentnode As TreeNode
            Dim currentcollection As TreeNodeCollection
            Dim activeindex As Integer = -1

            If TreeView1.SelectedNode Is Nothing Then
                currentcollection = TreeView1.Nodes
            Else
                Dim selectedelement As TreeEntry = TreeView1.SelectedNode.Tag

                If selectedelement.Type = TreeEntry.EntryType.Folder Then
                    'add the item as a child
                    currentcollection = TreeView1.SelectedNode.Nodes
                Else
                    'add the item to the active node's parent collection
                    activeindex = TreeView1.SelectedNode.Index
                    Dim pnode As TreeNode = TreeView1.SelectedNode.Parent
                    If pnode Is Nothing Then
                        currentcollection = TreeView1.Nodes
                    Else
                        currentcollection = pnode.Nodes
                    End If
                End If
            End If


            'Rebuild folder structure based on the shared script's path
            Try
                ' The directory part is split on backslashes, with empty pieces dropped.
                ' "Tools\Net" gives ["Tools","Net"], and walking these moves currentcollection one
                ' level down per piece. A name with no directory gives no pieces, so the
                ' selection-based placement above is kept.
                Dim parentfolder As String = System.IO.Path.GetDirectoryName(_scriptname)
                Dim delimStr As String = "\"
                Dim delimiter As String() = New String(0) {}
                delimiter(0) = delimStr
                Dim parentcomps As String() = parentfolder.Split(delimiter, StringSplitOptions.RemoveEmptyEntries)
                If parentcomps.Length > 0 Then
                    ' Once a folder path is walked, the entry is appended to the deepest folder
                    ' instead of being inserted after the selected node.
                    activeindex = -1
                    For Each _f As String In parentcomps
                        'check if folder exists
                        Dim nodeExists As Boolean = False
                        Dim collExists As TreeNodeCollection = Nothing
                        ' A match needs the trimmed node text to equal the piece exactly, case
                        ' included.
                        For Each fnode As TreeNode In currentcollection
                            If fnode.Text.Trim = _f Then
                                Dim fentry As TreeEntry = fnode.Tag
                                ' Only a Folder node counts, and nodeExists keeps the first
                                ' matching folder when names repeat. A non-folder node with the
                                ' same name is ignored, so a new folder is created next to it.
                                If fentry.Type = TreeEntry.EntryType.Folder And Not nodeExists Then
                                    collExists = fnode.Nodes
                                    nodeExists = True
                                End If
                            End If
                        Next
                        ' A missing folder is created with icon 0 and its own GUID, so every level
                        ' of the path exists before the entry is placed.
                        If Not nodeExists Then
                            Dim currentEntry As New TreeEntry
                            currentEntry.GUID = Guid.NewGuid
                            Dim currentnodefolder As TreeNode = currentcollection.Add(_f)
                            currentnodefolder.Name = currentEntry.GUID.ToString
                            currentnodefolder.ImageIndex = 0
                            currentnodefolder.SelectedImageIndex = 0
                            currentEntry.Name = currentnodefolder.Text
                            currentEntry.Content = ""
                            currentEntry.Type = TreeEntry.EntryType.Folder
                            currentEntry.Created = Now
                            currentEntry.Modified = Now
                            currentnodefolder.Tag = currentEntry
                            ' The new folder's child list becomes the target for the next piece or
                            ' for the entry itself.
                            currentcollection = currentnodefolder.Nodes
                        Else
                            currentcollection = collExists
                        End If
                    Next
                End If
            Catch ex As Exception
                ' A failure while building folders is shown but not fatal. The entry is still
                ' added to whichever collection was reached.
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Insert Shared Script", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try


            Dim currentEntry2 As New TreeEntry
            currentEntry2.Content = _content
            currentEntry2.Type = _type

            ' These fields are copied from the shared entry. Each GUID is still newly generated,
            ' so inserting the same share twice gives two distinct entries.
            currentEntry2.Tags = ShareEntry.Tags
            currentEntry2.Origin = ShareEntry.Origin
            currentEntry2.Created = ShareEntry.Created
            currentEntry2.Modified = ShareEntry.Modified
            currentEntry2.Description = ShareEntry.Description
            currentEntry2.GUID = Guid.NewGuid
            currentEntry2.Name = _scripttile
            currentEntry2.Language = _filetype
            currentEntry2.Version = "1.0"
            'add the entry to the current list
            currentnode = New TreeNode(_scripttile)
            currentnode.Tag = currentEntry2
            currentnode.SelectedImageIndex = imageid
            currentnode.ImageIndex = imageid
            currentnode.Name = currentEntry2.GUID.ToString
            If activeindex = -1 Then
                currentcollection.Add(currentnode)
            Else
                currentcollection.Insert(activeindex + 1, currentnode)
            End If

            ' The new node is only scrolled into view. Unlike the other add routines, it is
            ' neither selected nor opened for renaming.
            currentnode.EnsureVisible()
            Save()

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try


    End Sub


    ''' <summary>
    ''' Adds code supplied by the caller as an EmbeddedScript, named after the file name in
    ''' _scriptname. The entry carries the tag "*BLOCKED" and is opened for renaming just like an
    ''' interactive add.
    ''' </summary>
    Private Sub InsertScript(ByVal _scriptname As String, ByVal _scriptcode As String)

        Try
            Dim _scriptpath As String = _scriptname
            Dim _scriptContent As String = _scriptcode

            ' Code is demanded only when there is no real name. A named script with empty code
            ' passes and is stored empty.
            If _scriptpath = "" OrElse _scriptpath.StartsWith(".") Then
                If _scriptContent = "" Then
                    DevComponents.DotNetBar.MessageBoxEx.Show("A script was not selected or the code was empty.", "No Code Available", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            Dim _scripttile As String = ""
            Dim _scriptfilter As String = ""

            Dim _content As String = _scriptContent
            Dim _type As TreeEntry.EntryType = TreeEntry.EntryType.EmbeddedScript
            _scripttile = System.IO.Path.GetFileNameWithoutExtension(_scriptpath)
            _scriptfilter = Path.GetExtension(_scriptname).ToLower
            Dim imageid As Integer

            Dim currentnode As TreeNode
            Dim currentcollection As TreeNodeCollection
            Dim activeindex As Integer = -1

            ' Here the extension is lower-cased first, so "X.PS1" and a name without an extension
            ' both get icon 17, and ".vbs" gets icon 12.
            Select Case _scriptfilter
                Case ".vbs"
                    imageid = 12
                Case "", ".ps1"
                    imageid = 17
                Case Else
                    imageid = 16
            End Select

            If TreeView1.SelectedNode Is Nothing Then
                currentcollection = TreeView1.Nodes
            Else
                Dim selectedelement As TreeEntry = TreeView1.SelectedNode.Tag

                If selectedelement.Type = TreeEntry.EntryType.Folder Then
                    'add the item as a child
                    currentcollection = TreeView1.SelectedNode.Nodes
                Else
                    'add the item to the active node's parent collection
                    activeindex = TreeView1.SelectedNode.Index
                    Dim pnode As TreeNode = TreeView1.SelectedNode.Parent
                    If pnode Is Nothing Then
                        currentcollection = TreeView1.Nodes
                    Else
                        currentcollection = pnode.Nodes
                    End If
                End If

            End If

            Dim currentEntry As New TreeEntry
            currentEntry.Content = _content
            currentEntry.Type = _type
            currentEntry.Created = Now
            ' Only this insert route sets Tags to "*BLOCKED". The other add routines leave Tags
            ' unset or copy it from the share.
            currentEntry.Tags = "*BLOCKED"
            currentEntry.Modified = Now
            currentEntry.GUID = Guid.NewGuid
            currentEntry.Name = _scripttile
            currentEntry.Language = _scriptfilter
            currentEntry.Version = "1.0"
            'add the entry to the current list
            currentnode = New TreeNode(_scripttile)
            currentnode.Tag = currentEntry
            currentnode.SelectedImageIndex = imageid
            currentnode.ImageIndex = imageid
            currentnode.Name = currentEntry.GUID.ToString
            If activeindex = -1 Then
                currentcollection.Add(currentnode)
            Else
                currentcollection.Insert(activeindex + 1, currentnode)
            End If

            TreeView1.SelectedNode = currentnode
            currentnode.EnsureVisible()

            TreeView1.LabelEdit = True
            currentnode.BeginEdit()

            Save()
            Exit Sub


        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Runs Export with the argument True.
        Export(True)
    End Sub

    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        ' Raises ExecuteAction with action code 3 for the host to handle.
        RaiseEvent ExecuteAction(3)
    End Sub

#End Region

#Region "Save File Dialog Control"


    ''' <summary>
    ''' Reads the chosen file name while the dialog is still open.
    ''' </summary>
    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        Try
            Dim _path As String = SaveFileDialog1.FileName

        Catch ex As Exception
            DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, DIALOG_TITLE_SAVE_ERROR, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            ' Setting Cancel keeps the save dialog open after the error is shown, so the user can
            ' pick another path.
            e.Cancel = True
        End Try
    End Sub

#End Region

#Region "Menu Support"


    ''' <summary>
    ''' Prepares the selected script for upload. A temporary copy is written into _cachefolder and
    ''' handed to the upload wizard. Entries that are neither EmbeddedScript nor Script are ignored.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click

        Try
            Dim _selectedtreeentry As TreeEntry = TreeView1.SelectedNode.Tag
            If _selectedtreeentry.Type = TreeEntry.EntryType.EmbeddedScript Or _selectedtreeentry.Type = TreeEntry.EntryType.Script Then
                ' GetRandomFileName gives a unique name, and the extension is forced to "ps1" even
                ' for VBScript entries, so the copy is for example "<random>.ps1".
                Dim _scriptname As String = System.IO.Path.ChangeExtension(System.IO.Path.Combine(_cachefolder, System.IO.Path.GetRandomFileName), "ps1")

                If _selectedtreeentry.Type = TreeEntry.EntryType.EmbeddedScript Then
                    ' Embedded code is written from Content, using the encoding DetectEncoding
                    ' returns for the temporary path.
                    Dim sw As TextWriter = New StreamWriter(_scriptname, False, DetectEncoding(_scriptname))
                    sw.Write(_selectedtreeentry.Content)
                    sw.Close()
                End If

                If _selectedtreeentry.Type = TreeEntry.EntryType.Script Then
                    ' For a Script entry, Content is the source path. Copy does not overwrite,
                    ' which relies on the random name being new.
                    System.IO.File.Copy(_selectedtreeentry.Content, _scriptname)
                End If

                ' The wizard is prefilled with the stored upload user name and key.
                Dim l As New CommunityScripts.WizardUpload
                l.filepath = _scriptname
                l.UploadUserName = UserSettingValues.GetUserSettingString(settingprops.UploadUserName)
                l.UploadKey = UserSettingValues.GetUserSettingString(settingprops.UploadKey)
                l.ShowDialog()

                ' Whatever the wizard holds after closing is stored back, whichever button closed
                ' it.
                UserSettingValues.SetUserSettingString(settingprops.UploadUserName, l.UploadUserName)
                UserSettingValues.SetUserSettingString(settingprops.UploadKey, l.UploadKey)

            End If


        Catch ex As Exception
            ' Errors here are shown to the user, with message, source and stack trace, instead of
            ' being logged.
            Dim _msg As String = "Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace
            DevComponents.DotNetBar.MessageBoxEx.Show(_msg, "Unable to Submit Script", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

End Class
