' Serializes the tree of script entries in TreeView1 to XML, rebuilds it from such a file, and
' lets the user edit an entry's properties in a dialog. SaveNodes walks a TreeNodeCollection
' recursively and writes one element per kept node, with children nested inside their parent's
' element. DeserializeTreeView reads the same element names back and uses each node's TreeEntry
' Tag to carry the name, GUID, dates and content. Image indices double as type markers: the loader
' picks an index per element and language, picks a second set when merging, and SaveNodes maps
' most of that second set back before writing. Both editing methods call Save after a modified
' dialog, and RemoveCheckedNodes only gathers nodes into _delnodes for later removal.
Imports System.IO
Imports System.Management.Automation
Imports System.Collections.ObjectModel
Imports System.Management
Imports Microsoft.PowerShell
Imports System.Text
Imports DevComponents.DotNetBar
Imports DevComponents.Editors.DateTimeAdv
Imports System.Xml
Imports DevComponents.AdvTree


Partial Friend Class TreeViewSelector
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Writes each node of nodesCollection, and recursively its descendants, to textwriter in
    ''' collection order. A kept node becomes an element, and its children are written between its
    ''' start and end tags. A node that is not kept writes no element, but its children are still
    ''' visited, so they land at the current level of the output. With exporting True, linked
    ''' scripts are written as embedded scripts that carry the file text, and the Origin attribute
    ''' is left out.
    ''' </summary>
    Private Sub SaveNodes(ByVal nodesCollection As TreeNodeCollection, ByVal textwriter As XmlTextWriter, Optional ByVal exporting As Boolean = False)


        For Each t As TreeNode In nodesCollection
            ' When checkboxes are shown, a node is kept if it is checked or if its hash code is a
            ' key of _autoselect; without checkboxes every node is kept. The CBool(1) and CBool(0)
            ' forms evaluate to True and False.
            Dim saveNode As Boolean = If(TreeView1.CheckBoxes, If(CBool(t.Checked), CBool(1), CBool(If(Me._autoselect.ContainsKey(t.GetHashCode), 1, 0))), CBool(1))


            ' A normal save turns the image indices that DeserializeTreeView gives merged nodes
            ' back into the indices it gives the same kinds without merge. For example, a merged
            ' folder at 7 returns to 0. Export leaves the images unchanged here.
            If exporting = False Then
                Select Case t.ImageIndex
                    Case 7
                        t.ImageIndex = 0
                        t.SelectedImageIndex = 0
                    Case 6
                        t.ImageIndex = 1
                        t.SelectedImageIndex = 1
                    Case 10
                        t.ImageIndex = 9
                        t.SelectedImageIndex = 9
                    Case 12
                        t.ImageIndex = 11
                        t.SelectedImageIndex = 11
                    Case 15
                        t.ImageIndex = 14
                        t.SelectedImageIndex = 14
                    Case 16
                        t.ImageIndex = 13
                        t.SelectedImageIndex = 13
                End Select
            End If


            With textwriter

                Dim elementName As String
                If saveNode Then
                    Dim te As New TreeEntry
                    elementName = "Node"
                    ' A node with no TreeEntry tag is written as a folder named root with a fresh
                    ' GUID, so every written element still gets the full attribute set.
                    te = CType(t.Tag, TreeEntry)
                    If te Is Nothing Then
                        te = New TreeEntry()
                        te.Name = "root"
                        te.Type = TreeEntry.EntryType.Folder
                        te.GUID = Guid.NewGuid
                    End If

                    Select Case te.Type
                        Case TreeEntry.EntryType.Folder
                            elementName = "Folder"
                        Case TreeEntry.EntryType.OneLiner
                            elementName = "One-Liner"
                        Case TreeEntry.EntryType.Script
                            elementName = "Script"
                            ' Export works on a clone of the entry so the file path can be swapped
                            ' for the file text. The clone is then stored back as the node's Tag,
                            ' so the live node also becomes an embedded script with a new image.
                            If exporting = True Then
                                elementName = "EmbeddedScript"
                                te = CType(Clone(te), TreeEntry)
                                te.Type = TreeEntry.EntryType.EmbeddedScript
                                Dim st As String = ""

                                ' A read failure is only logged, and the script is exported with
                                ' empty content instead of stopping the save.
                                Try
                                    Dim rd As StreamReader = FileIO.FileSystem.OpenTextFileReader(te.Content, System.Text.Encoding.UTF8)
                                    st = rd.ReadToEnd()
                                    rd.Close()
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                                End Try
                                ' The image follows the extension the same way the loader picks
                                ' embedded-script images without merge: .vbs gives 11, .ps1 or no
                                ' extension keeps 3, and any other extension gives 13. For
                                ' example, a .bat path gives 13.
                                Dim _imageIdx As Integer = 3
                                Select Case IO.Path.GetExtension(te.Content).ToLower
                                    Case ".vbs"
                                        _imageIdx = 11
                                    Case ""
                                    Case ".ps1"
                                    Case Else
                                        _imageIdx = 13
                                End Select
                                ' Origin keeps the former path while Content now holds the script
                                ' text. Origin itself is not written during export.
                                te.Origin = te.Content
                                te.Content = st
                                t.ImageIndex = _imageIdx
                                t.SelectedImageIndex = _imageIdx
                                t.Tag = te
                            End If
                        Case TreeEntry.EntryType.EmbeddedScript
                            elementName = "EmbeddedScript"
                    End Select

                    .WriteStartElement(elementName)
                    .WriteAttributeString("Name", te.Name)
                    .WriteAttributeString("Description", te.Description)
                    .WriteAttributeString("GUID", ReturnGuid(te).ToString)
                    .WriteAttributeString("Shortcut", te.Shortcut)
                    ' Version is always written as 1.0, whatever the entry's own Version holds.
                    .WriteAttributeString("Version", "1.0")
                    .WriteAttributeString("Tags", te.Tags)
                    .WriteAttributeString("Language", te.Language)
                    If te.Origin <> "" Then
                        If exporting = False Then .WriteAttributeString("Origin", te.Origin)
                    End If
                    ' Missing dates are filled in on the entry itself before writing: Created
                    ' defaults to the current time and Modified defaults to Created. Both
                    ' attributes therefore always hold a value in the yyyy-MM-ddTHH:mm:ss form the
                    ' loader parses.
                    If te.Created = Nothing Then
                        te.Created = Now
                    End If
                    .WriteAttributeString("Created", XmlConvert.ToString(te.Created, "yyyy-MM-ddTHH:mm:ss"))
                    If te.Modified = Nothing Then
                        te.Modified = te.Created
                    End If
                    .WriteAttributeString("Modified", XmlConvert.ToString(te.Modified, "yyyy-MM-ddTHH:mm:ss"))

                    ' Only non-folder entries get a Content child, written as CDATA so script
                    ' characters such as < and & need no escaping. The loader expects this element
                    ' right after the entry's start tag.
                    If te.Type <> TreeEntry.EntryType.Folder Then
                        .WriteStartElement("Content")
                        .WriteCData(te.Content)
                        .WriteEndElement()
                    End If
                End If

                ' Children are written before the end tag, so they nest inside this node's
                ' element. For a node that is not kept, they go into whatever element is currently
                ' open.
                If t.Nodes.Count > 0 Then
                    SaveNodes(t.Nodes, textwriter, exporting)
                End If
                If saveNode Then
                    .WriteEndElement()
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Loads a set file into tree, either replacing its nodes or, with merge True, adding to them.
    ''' The file is read twice: the first pass only looks for linked Script elements so a merge can
    ''' warn before anything changes. The second pass builds TreeNodes tagged with TreeEntry objects
    ''' and sets tree.Tag to an entry for the whole set. Nesting rests on parentnode, which a
    ''' non-empty folder start tag sets and a Folder end tag moves back to that node's Parent.
    ''' </summary>
    Private Sub DeserializeTreeView(ByRef tree As TreeView, ByVal sourcePath As String, Optional ByVal merge As Boolean = False)

        Dim ver1 As String = ""
        Dim dtcr As Date = Now
        Dim dtmd As Date = Now
        Dim tags As String = ""
        Dim tagname As String = ""
        Dim filepath As String
        Dim txr As XmlTextReader = Nothing
        Dim txr2 As XmlTextReader = Nothing
        Dim tvguid As Guid = New Guid
        Dim tvname As String = ""
        Dim desc As String = ""
        Dim parentnode As TreeNode = Nothing
        Dim imageidx As Integer = -1
        Dim mergewarn As String = ""

        Try
            ' Tag is read late-bound, and any failure is only logged. The name found here becomes
            ' the set name when the file's TreeView element has none.
            If Not TreeView1.Tag Is Nothing Then
                tagname = TreeView1.Tag.name
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        filepath = sourcePath

        Try
            tree.BeginUpdate()
            Try
                ' In the first pass, parse errors are logged and swallowed, so a broken file still
                ' reaches the second pass. Any exception in the second pass is logged and ends the
                ' load, keeping the nodes added so far.
                txr2 = New XmlTextReader(filepath)
                txr2.WhitespaceHandling = WhitespaceHandling.Significant
                While txr2.Read
                    If txr2.NodeType = XmlNodeType.Element Then
                        Dim vname As String = txr2.Name
                        Select Case vname
                            Case "TreeView"
                            Case "Script"
                                If merge Then
                                    mergewarn = "Found Script"
                                End If
                        End Select

                    End If
                End While
                txr2.Close()
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                If txr2 IsNot Nothing Then txr2.Close()
            End Try

            If Not merge Then
                tree.Nodes.Clear()
            Else
                If mergewarn <> "" Then
                    ' Answering No returns before the tree is touched, because clearing happens
                    ' only without merge.
                    Dim result = DevComponents.DotNetBar.MessageBoxEx.Show("There are linked scripts in the Solution Set you are merging." & vbCrLf & _
                                                                           "We recommend that you first Publish the Solution Set before merging it to insure that all the scripts are available for execution." & vbCrLf & vbCrLf & _
                                                                           "Do you want to continue?", _
                                                                           "Merge Solution Set", _
                                                                           System.Windows.Forms.MessageBoxButtons.YesNo, _
                                                                           System.Windows.Forms.MessageBoxIcon.Exclamation)
                    If result = System.Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If
            End If


            ' In the second pass, Significant whitespace handling keeps indentation between
            ' elements from coming back as nodes. That lets the Read after an entry's attributes
            ' land directly on its Content element.
            txr = New XmlTextReader(filepath)
            txr.WhitespaceHandling = WhitespaceHandling.Significant
            Dim isEmptyElement As Boolean = txr.IsEmptyElement
            Dim attribCount As Integer = txr.AttributeCount
            While txr.Read
                If txr.NodeType = XmlNodeType.Element Then
                    ' imageidx stays -1 for names that are not entries, such as TreeView or
                    ' Content, so no node is created for them. Each entry kind has two indices,
                    ' the second used when merging.
                    imageidx = -1
                    Dim vname = txr.Name
                    Select Case vname
                        Case "Folder"
                            imageidx = 0
                            If merge Then imageidx = 7
                        Case "One-Liner"
                            imageidx = 1
                            If merge Then imageidx = 6
                        Case "Script"
                            imageidx = 2
                            If merge Then imageidx = 5
                            Try
                                ' GetAttribute returns Nothing for a missing attribute, so
                                ' ToString throws and the Catch falls back to an empty string. The
                                ' TreeView branch below uses the same pattern for all its
                                ' defaults. The tags value kept here feeds the *BLOCKED check
                                ' further down.
                                tags = txr.GetAttribute("Tags").ToString
                            Catch
                                tags = ""
                            End Try

                        Case "EmbeddedScript"
                            imageidx = 3
                            If merge Then imageidx = 4
                            Try
                                tags = txr.GetAttribute("Tags").ToString
                            Catch
                                tags = ""
                            End Try
                        ' The TreeView element describes the set itself. Its values become a
                        ' TreeEntry of type TreeView stored in tree.Tag, with Content set to the
                        ' path the set was loaded from.
                        Case "TreeView"
                            Try
                                tvguid = XmlConvert.ToGuid(txr.GetAttribute("GUID"))
                            Catch
                                tvguid = Guid.NewGuid()
                            End Try
                            Try
                                tvname = txr.GetAttribute("Name").ToString()
                            Catch
                                tvname = ""
                            End Try
                            If tvname = "" Then tvname = tagname
                            Try
                                desc = txr.GetAttribute("Description").ToString()
                            Catch
                                desc = ""
                            End Try
                            Try
                                ' A missing or malformed set date falls back to the current time
                                ' instead of ending the load.
                                dtcr = XmlConvert.ToDateTime(txr.GetAttribute("Created"), "yyyy-MM-ddTHH:mm:ss")
                            Catch
                                dtcr = Now
                            End Try
                            Try
                                dtmd = XmlConvert.ToDateTime(txr.GetAttribute("Modified"), "yyyy-MM-ddTHH:mm:ss")
                            Catch
                                dtmd = Now
                            End Try
                            Try
                                ver1 = txr.GetAttribute("Version").ToString()
                            Catch
                                ver1 = ""
                            End Try
                            Try
                                tags = txr.GetAttribute("Tags").ToString
                            Catch
                                tags = ""
                            End Try

                            Dim te As New TreeEntry()
                            te.Type = TreeEntry.EntryType.TreeView
                            te.Name = tvname
                            te.GUID = tvguid
                            te.Description = desc
                            te.Content = sourcePath
                            te.Created = dtcr
                            te.Modified = dtmd
                            te.Tags = tags
                            te.Version = ver1
                            tree.Tag = te
                    End Select

                    If imageidx >= 0 Then
                        Dim newNode As New TreeNode()
                        newNode.ImageIndex = imageidx
                        newNode.SelectedImageIndex = imageidx

                        If merge Then
                            ' Under merge no base index is 0, since folders start at 7, so every
                            ' merged node starts checked.
                            If newNode.ImageIndex <> 0 Then
                                newNode.Checked = True

                            End If
                        End If

                        ' These are read here, while the reader still sits on the element, because
                        ' moving to attributes below changes what the reader reports for
                        ' IsEmptyElement.
                        isEmptyElement = txr.IsEmptyElement
                        attribCount = txr.AttributeCount

                        Dim bFound As Boolean = False
                        ' An element without attributes still gets a node, but with no Tag, Name
                        ' or text.
                        If attribCount > 0 Then
                            Dim tentry As New TreeEntry
                            ' The entry type follows from the base index chosen by element name;
                            ' at this point imageidx can only be a value from 0 to 7.
                            Select Case imageidx
                                Case 0, 7
                                    tentry.Type = TreeEntry.EntryType.Folder
                                Case 1, 6
                                    tentry.Type = TreeEntry.EntryType.OneLiner
                                Case 2, 5, 9, 10, 14, 15
                                    tentry.Type = TreeEntry.EntryType.Script
                                Case 3, 4, 11, 12, 13, 16
                                    tentry.Type = TreeEntry.EntryType.EmbeddedScript
                            End Select

                            For ind As Integer = 0 To attribCount - 1
                                txr.MoveToAttribute(ind)
                                Select Case txr.Name
                                    Case "Language"
                                        tentry.Language = txr.Value
                                        ' The language refines the image: .vbs gives 9 for linked
                                        ' or 11 for embedded (10 or 12 when merging). .ps1 and an
                                        ' empty language keep the base index. Any other language
                                        ' gives 14 for linked or 13 for embedded (15 or 16 when
                                        ' merging). Images change only when a Language attribute
                                        ' is present.
                                        Select Case tentry.Language
                                            Case ".vbs"
                                                If tentry.Type = TreeEntry.EntryType.EmbeddedScript Then
                                                    If merge Then
                                                        imageidx = 12
                                                    Else
                                                        imageidx = 11
                                                    End If
                                                Else
                                                    If merge Then
                                                        imageidx = 10
                                                    Else
                                                        imageidx = 9
                                                    End If
                                                End If
                                            Case ".ps1"

                                            Case "" 'Do nothing
                                            Case Else
                                                If tentry.Type = TreeEntry.EntryType.EmbeddedScript Then
                                                    If merge Then
                                                        imageidx = 16
                                                    Else
                                                        imageidx = 13
                                                    End If
                                                Else
                                                    If merge Then
                                                        imageidx = 15
                                                    Else
                                                        imageidx = 14
                                                    End If
                                                End If
                                        End Select
                                        ' Index 17 replaces only 3, so it applies to embedded
                                        ' scripts loaded without merge whose language is .ps1 or
                                        ' empty and whose Tags end with *BLOCKED. Example: Tags
                                        ' "x*BLOCKED" with Language ".ps1", not merging, stays 3
                                        ' through the language check and then becomes 17.
                                        If tags.EndsWith("*BLOCKED") AndAlso _
                                           imageidx = 3 Then imageidx = 17
                                        newNode.ImageIndex = imageidx
                                        newNode.SelectedImageIndex = imageidx

                                    Case "Tags"

                                        tentry.Tags = txr.Value
                                    Case "Origin"
                                        tentry.Origin = txr.Value
                                    Case "Name"
                                        newNode.Text = txr.Value
                                        tentry.Name = txr.Value
                                    Case "Description"
                                        tentry.Description = txr.Value
                                    Case "Content"
                                        tentry.Content = txr.Value
                                    Case "Created"
                                        ' A malformed date or GUID here is not caught locally; the
                                        ' exception ends the whole load at the outer Catch.
                                        tentry.Created = XmlConvert.ToDateTime(txr.Value, "yyyy-MM-ddTHH:mm:ss")
                                    Case "Modified"
                                        tentry.Modified = XmlConvert.ToDateTime(txr.Value, "yyyy-MM-ddTHH:mm:ss")
                                    Case "GUID"
                                        tentry.GUID = XmlConvert.ToGuid(txr.Value)
                                    Case "Shortcut"
                                        tentry.Shortcut = txr.Value
                                    Case "Version"
                                        tentry.Version = txr.Value
                                End Select

                            Next

                            bFound = False
                            ' A missing GUID reads as Guid.Empty. A new GUID is generated and
                            ' bFound records this, so duplicates of this entry are later detected
                            ' by node text rather than by GUID.
                            If tentry.GUID = Nothing Then
                                tentry.GUID = Guid.NewGuid
                                bFound = True
                            End If

                            ' Shortcuts are registered by GUID in the shared GlobalVars map; the
                            ' reverse lookup is rebuilt once the file has been read.
                            If tentry.Shortcut <> "" Then
                                GlobalVars.QuickClickShortcut(tentry.GUID) = tentry.Shortcut
                            End If

                            If tentry.Type <> TreeEntry.EntryType.Folder Then

                                ' For non-folders the next node should be the Content element
                                ' written by SaveNodes. ReadElementContentAsString returns its
                                ' CDATA text and moves past the end tag, so the while loop never
                                ' sees that text.
                                If txr.Read() AndAlso txr.Name = "Content" Then

                                    tentry.Content = txr.ReadElementContentAsString()

                                End If
                            End If

                            Try
                                ' The node's Name is the GUID text, which the duplicate check
                                ' below looks up with Nodes.Find.
                                newNode.Name = tentry.GUID.ToString
                            Catch ex As Exception
                                tentry.GUID = Guid.NewGuid()
                                newNode.Name = tentry.GUID.ToString
                            End Try

                            ' The tooltip shows the entry's content: the script text for embedded
                            ' entries, and whatever the Content element held otherwise.
                            newNode.ToolTipText = tentry.Content

                            newNode.Tag = tentry
                        End If

                        ' Merged folders are matched by text so the file's folders fold into
                        ' existing ones. Under a parent, only an existing child with image 0
                        ' counts as a match and becomes the parent for the folder's children. At
                        ' the top level, an existing folder with image 0 or 7 matches. Example: a
                        ' file whose top folder Tools meets an existing Tools adds nothing and
                        ' puts its children under the existing node.
                        If merge Then
                            If newNode.ImageIndex = 0 OrElse newNode.ImageIndex = 7 Then
                                Dim bFoundmerge As Boolean = False
                                If Not parentnode Is Nothing Then
                                    For Each tn As TreeNode In parentnode.Nodes
                                        If tn.Text = newNode.Text AndAlso tn.ImageIndex = 0 Then
                                            ' An empty folder element has no end tag, so it must
                                            ' not become the parent; otherwise the next Folder end
                                            ' tag would climb one level too many.
                                            If Not isEmptyElement Then parentnode = tn
                                            bFoundmerge = True
                                            Exit For
                                        End If
                                    Next
                                    If bFoundmerge = True Then
                                        Continue While
                                    Else

                                        parentnode.Nodes.Add(newNode)
                                        If Not isEmptyElement Then parentnode = newNode
                                        Continue While
                                    End If
                                Else
                                    parentnode = Nothing
                                    For Each tn As TreeNode In TreeView1.Nodes
                                        If tn.Text = newNode.Text Then
                                            If tn.ImageIndex = 0 OrElse tn.ImageIndex = 7 Then
                                                parentnode = tn
                                                Exit For
                                            End If

                                        End If
                                    Next
                                    If parentnode Is Nothing Then
                                        TreeView1.Nodes.Add(newNode)
                                        parentnode = newNode
                                    End If
                                    ' An empty top-level folder leaves no open parent, for the
                                    ' same reason.
                                    If isEmptyElement Then parentnode = Nothing
                                    Continue While
                                End If
                            End If
                        End If

                        ' Each entry is added at most once per sibling list. An entry that had a
                        ' GUID is skipped when a sibling already has that Name. An entry that got
                        ' a fresh GUID is skipped when a sibling has the same text. Example:
                        ' merging an entry whose GUID already names a sibling adds nothing.
                        If Not parentnode Is Nothing Then
                            If bFound Then
                                Dim bExists As Boolean = False
                                For Each tn As TreeNode In parentnode.Nodes
                                    If tn.Text = newNode.Text Then
                                        bExists = True
                                        Exit For
                                    End If
                                Next

                                If Not bExists Then
                                    parentnode.Nodes.Add(newNode)
                                End If
                            Else
                                If parentnode.Nodes.Find(newNode.Name, False).Length = 0 Then
                                    parentnode.Nodes.Add(newNode)
                                End If
                            End If
                        Else
                            If bFound Then
                                Dim bExists As Boolean = False
                                For Each tn As TreeNode In tree.Nodes
                                    If tn.Text = newNode.Text Then
                                        bExists = True
                                        Exit For
                                    End If
                                Next

                                If Not bExists Then
                                    tree.Nodes.Add(newNode)
                                End If
                            Else
                                If tree.Nodes.Find(newNode.Name, False).Length = 0 Then
                                    tree.Nodes.Add(newNode)
                                End If
                            End If
                        End If
                        ' Only a non-merge folder (index 0) that has content becomes the parent
                        ' here; merged folders set parentnode in their own branch above.
                        If newNode.ImageIndex = 0 AndAlso isEmptyElement = False Then
                            parentnode = newNode
                        End If
                    End If
                ElseIf txr.NodeType = XmlNodeType.EndElement Then
                    ' Closing a Folder returns to its parent. At the top level Parent is Nothing,
                    ' so later nodes become roots again.
                    If txr.Name = "Folder" Then parentnode = parentnode.Parent
                ElseIf txr.NodeType = XmlNodeType.XmlDeclaration Then
                    'In this case do not need to check the name, 
                    'because XmlNodeType.XmlDeclaration can mean only one node
                    'Loop variable btw contains the name "xml"
                Else
                    If txr.NodeType = XmlNodeType.None Then
                        Exit Sub 'it mean that reader is ended up it's work.
                    Else
                        If txr.NodeType = XmlNodeType.Text Then
                            ' Text directly inside an element becomes a plain child node of the
                            ' current parent; Content text never arrives here because it was
                            ' consumed above.
                            parentnode.Nodes.Add(txr.Value)
                        End If
                    End If
                End If
            End While

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        Finally
            ' The Finally runs on errors and on the No answer above, so updating resumes; closing
            ' the reader is guarded because that call can fail too.
            TreeView1.EndUpdate()
            Try
                txr.Close()
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

        End Try
        ' The reverse map, lowercase shortcut to GUID, is rebuilt from scratch after each
        ' completed load. If two GUIDs share a shortcut ignoring case, the one enumerated last
        ' wins. A No answer leaves the map unchanged.
        GlobalVars.QuickClickShortcutRef = New Dictionary(Of String, Guid)
        For Each gu As Guid In GlobalVars.QuickClickShortcut.Keys
            GlobalVars.QuickClickShortcutRef(GlobalVars.QuickClickShortcut(gu).ToLower) = gu
        Next
    End Sub


    ''' <summary>
    ''' Shows the properties dialog for the set-level entry held in TreeView1.Tag. Returns Nothing
    ''' on cancel or on any error, which is logged, and saves only when the dialog reports a
    ''' change.
    ''' </summary>
    Private Function EditPanelEntry() As TreeEntry

        Dim te As New TreeEntry
        Try
            te = CType(TreeView1.Tag, TreeEntry)
            Dim dlgp As dlgProperties = New dlgProperties()
            Dim _te As TreeEntry = CType(dlgp.ShowDialog(te, _readOnly), TreeEntry)
            If _te Is Nothing Then Return Nothing
            If dlgp._isModified = True Then Me.Save()
            TreeView1.Tag = _te
            Return _te
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens the properties dialog for the selected node's entry and applies the returned entry.
    ''' The node's text and Tag are replaced, and script images are set from the result. A Nothing
    ''' result, from cancelling, changes nothing.
    ''' </summary>
    Private Sub EditEntry()
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        Try
            Dim te As New TreeEntry()
            te = CType(TreeView1.SelectedNode.Tag, TreeEntry)
            Dim dlgp As dlgProperties = New dlgProperties()
            Dim te1 As TreeEntry = CType(dlgp.ShowDialog(te, _readOnly), TreeEntry)

            If Not te1 Is Nothing Then

                If Not te1.Type = TreeEntry.EntryType.Folder Then
                    If te1.Type = TreeEntry.EntryType.Script Then
                        ' With Embed checked and the file present, a linked script is converted:
                        ' its content becomes the file text and its type becomes EmbeddedScript.
                        ' If the file is missing, the entry stays linked and its image is left as
                        ' it was.
                        If dlgp.CheckBoxEmbed.Checked = True Then
                            If File.Exists(te1.Content) Then
                                Dim rd As StreamReader = FileIO.FileSystem.OpenTextFileReader(te1.Content)
                                Dim st As String = rd.ReadToEnd()
                                rd.Close()
                                te1.Type = TreeEntry.EntryType.EmbeddedScript
                                te1.Content = st
                                If te1.Tags.EndsWith("*BLOCKED") Then
                                    TreeView1.SelectedNode.ImageIndex = 17
                                    TreeView1.SelectedNode.SelectedImageIndex = 17
                                Else
                                    TreeView1.SelectedNode.ImageIndex = 3
                                    TreeView1.SelectedNode.SelectedImageIndex = 3
                                End If
                            End If
                        Else
                            ' With Embed unchecked, the node shows the linked-script image, 2.
                            TreeView1.SelectedNode.ImageIndex = 2
                            TreeView1.SelectedNode.SelectedImageIndex = 2
                        End If
                    ElseIf te1.Type = TreeEntry.EntryType.EmbeddedScript Then
                        ' Embedded scripts show 17 when Tags ends with *BLOCKED and 3 otherwise,
                        ' the same *BLOCKED test the loader applies.
                        If te1.Tags.EndsWith("*BLOCKED") Then
                            TreeView1.SelectedNode.ImageIndex = 17
                            TreeView1.SelectedNode.SelectedImageIndex = 17
                        Else
                            TreeView1.SelectedNode.ImageIndex = 3
                            TreeView1.SelectedNode.SelectedImageIndex = 3
                        End If
                    End If
                End If
                ' Folders and one-liners keep their image; only their text and Tag change.
                TreeView1.SelectedNode.Text = te1.Name
                TreeView1.SelectedNode.Tag = te1
                If dlgp._isModified = True Then Me.Save()
            End If
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbNewLine & _
                          ex.Source & vbNewLine & _
                          ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Collects the checked nodes under node, plus node itself when checked, into _delnodes without
    ''' removing anything, so node.Nodes stays unchanged while it is enumerated. Descendants are
    ''' visited first, so checked descendants are listed before their ancestors. Each checked node
    ''' is added once: a checked leaf by its parent's loop, and a checked node with children by its
    ''' own call.
    ''' </summary>
    Private Sub RemoveCheckedNodes(ByVal node As TreeNode)
        For Each nodemarked As TreeNode In node.Nodes

            If nodemarked.Nodes.Count > 0 Then
                RemoveCheckedNodes(nodemarked)
            End If

            If nodemarked.Checked AndAlso nodemarked.Nodes.Count = 0 Then
                _delnodes.Add(nodemarked)
            End If

        Next

        If node.Checked Then
            _delnodes.Add(node)
        End If

    End Sub

End Class
