' Saves and loads a SQL server explorer tree to and from an XML file, and lists the PSDrive names
' of its server nodes. DeserializeTreeViewSQL streams the file with an XmlTextReader. Each node
' element becomes a tree node whose Tag holds folder or server properties, filled in by the
' SetAttributeValue helpers, and the root TreeView element becomes explorer properties on the
' tree's Tag. SerializeTreeViewSQL writes those Tags back through the recursive SaveNodesSQL,
' using the same element and attribute name constants, so a saved file loads back into the same
' shape. Passwords pass through ClassEncrypt in both directions, and images are stored as base64
' text.
#Region "Imports"

Imports ActiproSoftware.UI.WinForms.Controls.VSNetTreeView
Imports ActiproSoftware.SyntaxEditSqlParser
Imports System.Management.Automation
Imports System.Management.Automation.Provider
Imports System.Management.Automation.Host
Imports System.Drawing
Imports System.Xml
Imports DevComponents.AdvTree
Imports PSP.ClientObjects
Imports System.Text
Imports System.IO

#End Region

Module GlobalTreeViewSQL

#Region "Fields"
    ''' <summary>
    ''' Element and attribute names are shared by the reader and the writer. Matching is
    ''' case-sensitive, so the image attribute must be spelled "Image" exactly in the file. The root
    ''' element's attributes use separate literal names instead.
    ''' </summary>
    Private Const XmlNodeTag As String = "node"
    Private Const XmlNodeTypeAtt As String = "type"
    Private Const XmlNodeNameAtt As String = "name"
    Private Const XmlNodeGUIDAtt As String = "guid"
    Private Const XmlNodeDescriptionAtt As String = "description"
    Private Const XmlNodeCmdletAtt As String = "cmdlet"
    Private Const XmlNodeScriptAtt As String = "script"
    Private Const XmlNodePropertytAtt As String = "nameproperty"
    Private Const XmlNodeServerInstanceAtt As String = "serverinstance"
    Private Const XmlNodeAuthenticationTypeAtt As String = "authenticationtype"
    Private Const XmlNodeUsernameAtt As String = "username"
    Private Const XmlNodePasswordAtt As String = "password"
    Private Const XmlNodeImageAtt As String = "Image"
#End Region
    ''' <summary>
    ''' Lists the PSDrive names of the server nodes at any depth, children before their parent,
    ''' each wrapped in pipes, so servers A and B give "|A||B|".
    ''' </summary>
    Public Function getserverlist(ByVal nodes As NodeCollection) As String
        Dim serverlist As String = ""
        For Each childNode As Node In nodes
            If childNode.Nodes.Count > 0 Then
                serverlist = serverlist & getserverlist(childNode.Nodes)
            End If
            If TypeOf childNode.Tag Is SQLServerNodeProperties Then
                serverlist = serverlist & "|" & CType(childNode.Tag, SQLServerNodeProperties).Name & "|"
            End If

        Next
        Return serverlist
    End Function

#Region "Deserialize"

    ''' <summary>
    ''' Rebuilds the tree from the file in one forward pass. Node elements nest in the file exactly
    ''' as nodes nest in the tree, so one lastReadNode pointer is enough to place each new node: it
    ''' moves down on each opening tag and back up through Parent on each closing tag. With
    ''' showcheckbox set, nodes get two-state check boxes. Reading and image errors are not caught
    ''' here and reach the caller, but the Finally block still ends the update and closes the file.
    ''' </summary>
    Public Sub DeserializeTreeViewSQL(ByVal treeView As AdvTree, ByVal fileName As String, Optional ByVal showcheckbox As Boolean = False)
        Dim reader As XmlTextReader = Nothing
        Try
            ' Painting is suspended until EndUpdate in the Finally block, so it resumes even if
            ' the load fails partway.
            treeView.Nodes.Clear()
            treeView.Refresh()
            treeView.BeginUpdate()
            ' Populates the XmlTextReader with the contents of the xml file to process.
            reader = New XmlTextReader(fileName)
            ' With no resolver, external DTDs and entities referenced by the file are not fetched.
            reader.XmlResolver = Nothing

            ' Stores the last processed node to set its children.
            Dim lastReadNode As Node = Nothing
            While (reader.Read())

                If (reader.NodeType = XmlNodeType.Element) Then
                    ' Checks whether the current node is a data('node') node, if so adds a node to the tree.
                    If (reader.Name = XmlNodeTag) Then

                        ' Creates a new tree node and sets its properties.
                        Dim curNode As New Node()
                        curNode.ImageIndex = 0
                        If showcheckbox Then
                            curNode.CheckBoxVisible = True
                            curNode.CheckBoxThreeState = False
                        Else
                            curNode.CheckBoxVisible = False
                            curNode.CheckBoxThreeState = False

                        End If
                        curNode.ExpandVisibility = eNodeExpandVisibility.Visible
                        curNode.Expanded = False

                        ' This is captured before any MoveToAttribute call, because once the
                        ' reader sits on an attribute, IsEmptyElement no longer reports on the
                        ' element itself.
                        Dim isEmptyElement As Boolean = reader.IsEmptyElement
                        ' Reads the current node attributes.
                        Dim attCount As Integer = reader.AttributeCount
                        ' A node element with no attributes gets no Tag and no text, and is later
                        ' written back as a bare node element.
                        If (attCount > 0) Then
                            ' The type attribute is read first to choose the property class. A
                            ' value containing "staticfolder" in any case, such as "StaticFolder",
                            ' makes a folder, and anything else makes a server. The type value
                            ' also seeds the constructor, and the loops below visit it again along
                            ' with every other attribute.
                            reader.MoveToAttribute(XmlNodeTypeAtt)
                            Dim istaticfolder As Boolean = reader.Value.ToLower.Contains("staticfolder")
                            If istaticfolder Then
                                Dim explorerprops As New SQLFolderNodeProperties(reader.Value)
                                curNode.Tag = explorerprops
                                curNode.Expand()
                                For count As Integer = 0 To attCount - 1
                                    reader.MoveToAttribute(count)
                                    SetAttributeValueSQlFolder(curNode, reader.Name, reader.Value)
                                Next
                                curNode.Text = explorerprops.Name
                                curNode.Image = explorerprops.Image

                            Else
                                Dim explorerprops As New SQLServerNodeProperties(reader.Value)
                                curNode.Tag = explorerprops
                                For count As Integer = 0 To attCount - 1
                                    reader.MoveToAttribute(count)
                                    SetAttributeValueSQLServer(curNode, reader.Name, reader.Value)
                                Next
                                ' Only the exact string "Window Authentication" shows the bare
                                ' instance. Any other value appends the user, so instance SRV\A
                                ' with user sa displays as "SRV\A(sa)".
                                If explorerprops.Authentication = "Window Authentication" Then
                                    curNode.Text = explorerprops.ServerInstance
                                Else
                                    curNode.Text = explorerprops.ServerInstance & "(" & explorerprops.Username & ")"
                                End If

                                curNode.Image = explorerprops.Image

                            End If


                        End If


                        ' Adds the node to the TreeView
                        If (Not lastReadNode Is Nothing) Then
                            ' An open parent takes the node as its child; with none open, it
                            ' becomes a top-level node.
                            lastReadNode.Nodes.Add(curNode)
                        Else
                            treeView.Nodes.Add(curNode)
                        End If

                        ' Updates the lastReadNode if the current node has childs.
                        If (Not (isEmptyElement)) Then
                            ' A self-closing node element produces no EndElement, so only elements
                            ' with content become the parent. Otherwise the Parent step below
                            ' would climb one level too many.
                            lastReadNode = curNode
                        End If
                    Else
                        ' The root TreeView element carries the file-wide properties. They go onto
                        ' the tree's Tag, where SerializeTreeViewSQL reads them on the next save.
                        If (reader.Name = "TreeView") Then
                            Dim explorerprop As New SQLExplorerProperties
                            Dim attCount As Integer = reader.AttributeCount
                            If (attCount > 0) Then
                                For count As Integer = 0 To attCount - 1
                                    reader.MoveToAttribute(count)
                                    SetGeneralAttributeValueSQL(explorerprop, reader.Name, reader.Value)
                                Next
                            End If
                            treeView.Tag = explorerprop
                        End If
                    End If

                ElseIf (reader.NodeType = XmlNodeType.EndElement) Then
                    ' Node children processed then set the current node to its parent.
                    If (reader.Name = XmlNodeTag) Then
                        ' Closing a top-level node gives Nothing from Parent, so the next node
                        ' goes back to the tree's root.
                        lastReadNode = lastReadNode.Parent
                    End If

                ElseIf (reader.NodeType = XmlNodeType.XmlDeclaration) Then

                ElseIf (reader.NodeType = XmlNodeType.None) Then
                    ' This ends the load early; the Finally block still runs EndUpdate and closes
                    ' the reader.
                    Return

                ElseIf (reader.NodeType = XmlNodeType.Text) Then
                    ' Node value processed add it to the treeview the current node. 
                    lastReadNode.Nodes.Add(New Node(reader.Value))
                End If
            End While
        Finally
            treeView.EndUpdate()
            If reader IsNot Nothing Then reader.Close()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Drops every character the platform forbids in file names and keeps the rest in order, so
    ''' "a/b.txt" becomes "ab.txt". An input made only of forbidden characters yields an empty name.
    ''' </summary>
    Public Function MakeValidFileName(ByVal name As String) As String
        Dim invalidChars As String = New [String](Path.GetInvalidFileNameChars())
        Dim validname = ""
        For Each cha In name.ToCharArray()
            If Not invalidChars.Contains(cha) Then
                validname = validname & cha
            End If
        Next
        Return validname
    End Function


#Region "Popuate Treeview"

    ''' <summary>
    ''' Copies one XML attribute onto the server properties already placed in the node's Tag; names
    ''' that match no constant are ignored. The name also sets a drive-style PowerShell path, so
    ''' "Prod" gives "Prod:\". The image is decoded from base64, and its MemoryStream is left open
    ''' because a GDI+ image loaded from a stream needs the stream for its lifetime. The password
    ''' goes through ClassEncrypt.Decrypt, the counterpart of the Encrypt call in SaveNodesSQL.
    ''' </summary>
    Private Sub SetAttributeValueSQLServer(ByVal node As Node, ByVal propertyName As String, ByVal value As String)
        Dim tag As SQLServerNodeProperties = TryCast(node.Tag, SQLServerNodeProperties)
        If (propertyName = XmlNodeNameAtt) Then
            tag.Name = value
            tag.PSPath = value & ":\"
        ElseIf (propertyName = XmlNodeGUIDAtt) Then
            tag.Key = value
        ElseIf (propertyName = XmlNodeDescriptionAtt) Then
            tag.Description = value
        ElseIf (propertyName = XmlNodeScriptAtt) Then
            tag._script = value
        ElseIf (propertyName = XmlNodeTypeAtt) Then
            tag._type = value
        ElseIf (propertyName = XmlNodeImageAtt) Then
            Dim bytes As Byte() = Convert.FromBase64String(value)
            tag.Image = Image.FromStream(New MemoryStream(bytes))
        ElseIf propertyName = XmlNodeServerInstanceAtt Then
            tag.ServerInstance = value
        ElseIf propertyName = XmlNodeAuthenticationTypeAtt Then
            tag.Authentication = value
        ElseIf propertyName = XmlNodeUsernameAtt Then
            tag.Username = value
        ElseIf propertyName = XmlNodePasswordAtt Then
            tag._password = ClassEncrypt.Decrypt(value)

        End If
    End Sub

    ''' <summary>
    ''' This is the folder version of the attribute copy. The GUID lands in _key rather than Key,
    ''' and the description also becomes the node's tooltip. Folders have no server, login or
    ''' password attributes, so those names fall through unmatched.
    ''' </summary>
    Private Sub SetAttributeValueSQlFolder(ByVal node As Node, ByVal propertyName As String, ByVal value As String)
        Dim tag As SQLFolderNodeProperties = TryCast(node.Tag, SQLFolderNodeProperties)
        If (propertyName = XmlNodeNameAtt) Then
            tag.Name = value
        ElseIf (propertyName = XmlNodeGUIDAtt) Then
            tag._key = value
        ElseIf (propertyName = XmlNodeDescriptionAtt) Then
            node.Tooltip = value
            tag.Description = value
        ElseIf (propertyName = XmlNodeScriptAtt) Then
            tag._script = value
        ElseIf (propertyName = XmlNodeTypeAtt) Then
            tag._type = value
        ElseIf (propertyName = XmlNodeImageAtt) Then
            Dim bytes As Byte() = Convert.FromBase64String(value)
            tag.Image = Image.FromStream(New MemoryStream(bytes))
        End If
    End Sub

#End Region


#Region "Serialize"

    ''' <summary>
    ''' Maps the root element's attributes onto the explorer properties by exact, case-sensitive
    ''' name. XMLType and unknown names are skipped. Modified is restored here, but it is replaced
    ''' with the current time on the next save.
    ''' </summary>
    Private Sub SetGeneralAttributeValueSQL(ByVal _SQLExplorerProperties As SQLExplorerProperties, ByVal propertyName As String, ByVal value As String)

        If propertyName = "Name" Then
            _SQLExplorerProperties.Name = value
        ElseIf propertyName = "Description" Then
            _SQLExplorerProperties.Description = value
        ElseIf propertyName = "GUID" Then
            _SQLExplorerProperties.GUID = value
        ElseIf propertyName = "StartupScript" Then
            _SQLExplorerProperties.StartupScript = value
        ElseIf propertyName = "Version" Then
            _SQLExplorerProperties.Version = value
        ElseIf propertyName = "Created" Then
            _SQLExplorerProperties.Created = value
        ElseIf propertyName = "Modified" Then
            _SQLExplorerProperties.Modified = value
        ElseIf propertyName = "Author" Then
            _SQLExplorerProperties.Author = value
        End If
    End Sub


    ''' <summary>
    ''' Writes the whole tree to the file as UTF-8 XML: a root TreeView element holding the explorer
    ''' properties from the tree's Tag, with the nodes nested inside it by SaveNodesSQL. The tree's
    ''' Tag is expected to hold SQLExplorerProperties, as set by DeserializeTreeViewSQL.
    ''' </summary>
    Public Sub SerializeTreeViewSQL(ByVal treeView As AdvTree, ByVal fileName As String)
        Dim SQLExplorerProperties As SQLExplorerProperties
        Dim textWriter As XmlTextWriter = Nothing
        Try
            textWriter = New XmlTextWriter(fileName, System.Text.Encoding.UTF8)
            SQLExplorerProperties = TryCast(treeView.Tag, SQLExplorerProperties)

            textWriter.WriteStartDocument()
            textWriter.WriteStartElement("TreeView")
            textWriter.WriteAttributeString("XMLType", "MMC")
            textWriter.WriteAttributeString("Name", SQLExplorerProperties.Name)
            textWriter.WriteAttributeString("Description", SQLExplorerProperties.Description)
            textWriter.WriteAttributeString("GUID", SQLExplorerProperties.GUID)
            textWriter.WriteAttributeString("StartupScript", SQLExplorerProperties.StartupScript)
            textWriter.WriteAttributeString("Version", SQLExplorerProperties.Version)
            textWriter.WriteAttributeString("Created", SQLExplorerProperties.Created)
            ' Modified always records the save time, in local time with the yyyy-MM-ddTHH:mm:ss
            ' pattern, whatever the Tag held.
            textWriter.WriteAttributeString("Modified", Xml.XmlConvert.ToString(Now, "yyyy-MM-ddTHH:mm:ss"))
            textWriter.WriteAttributeString("Author", SQLExplorerProperties.Author)
            ' Nodes go inside the still-open root element, so the closing tag written next wraps
            ' them.
            SaveNodesSQL(treeView.Nodes, textWriter)
            textWriter.WriteEndElement()
            textWriter.Close()
        Catch ex As Exception
            ' Failures are logged and passed on, so the caller learns the file was not saved.
            CLog.WriteLog("Error: " + ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Throw
        Finally
            If textWriter IsNot Nothing Then
                textWriter.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes each node as one node element and recurses into its children before closing that
    ''' element, so the nesting in the file mirrors the tree for DeserializeTreeViewSQL to rebuild.
    ''' Folder Tags write the common attributes. Any other Tag is tried as server properties and
    ''' adds instance, authentication, user and the ClassEncrypt-encrypted password. A node whose
    ''' Tag is neither, such as a text child made during loading, becomes a node element with no
    ''' attributes. Errors are logged and rethrown, so a failure at any depth aborts the whole save.
    ''' </summary>
    Private Sub SaveNodesSQL(ByVal nodesCollection As NodeCollection, ByVal textWriter As XmlTextWriter)
        Try
            For count As Integer = 0 To nodesCollection.Count - 1
                Dim currentNode As Node = nodesCollection(count)
                If (TypeOf currentNode.Tag Is SQLFolderNodeProperties) Then

                    Dim processProperties As SQLFolderNodeProperties = _
                       TryCast(currentNode.Tag, SQLFolderNodeProperties)

                    textWriter.WriteStartElement(XmlNodeTag)
                    If Not processProperties Is Nothing Then
                        textWriter.WriteAttributeString(XmlNodeTypeAtt, processProperties._type)
                        textWriter.WriteAttributeString(XmlNodeNameAtt, processProperties.Name)
                        textWriter.WriteAttributeString(XmlNodeGUIDAtt, processProperties._key)
                        textWriter.WriteAttributeString(XmlNodeDescriptionAtt, processProperties.Description)
                        textWriter.WriteAttributeString(XmlNodeScriptAtt, processProperties._script)
                        If processProperties.Image IsNot Nothing Then
                            ' The image's TypeConverter turns it into a byte array, which is
                            ' stored as base64. SetAttributeValueSQlFolder reverses this with
                            ' FromBase64String and Image.FromStream.
                            Dim converter As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(processProperties.Image.GetType())
                            textWriter.WriteAttributeString(XmlNodeImageAtt, Convert.ToBase64String(DirectCast(converter.ConvertTo(processProperties.Image, GetType(Byte())), Byte())))
                        End If
                    End If
                Else
                    Dim processProperties As SQLServerNodeProperties = _
                     TryCast(currentNode.Tag, SQLServerNodeProperties)

                    textWriter.WriteStartElement(XmlNodeTag)
                    If Not processProperties Is Nothing Then
                        textWriter.WriteAttributeString(XmlNodeTypeAtt, processProperties._type)
                        textWriter.WriteAttributeString(XmlNodeNameAtt, processProperties.Name)
                        textWriter.WriteAttributeString(XmlNodeGUIDAtt, processProperties.Key)
                        textWriter.WriteAttributeString(XmlNodeDescriptionAtt, processProperties.Description)
                        textWriter.WriteAttributeString(XmlNodeScriptAtt, processProperties._script)
                        textWriter.WriteAttributeString(XmlNodeServerInstanceAtt, processProperties.ServerInstance)
                        textWriter.WriteAttributeString(XmlNodeAuthenticationTypeAtt, processProperties.Authentication)
                        textWriter.WriteAttributeString(XmlNodeUsernameAtt, processProperties.Username)
                        textWriter.WriteAttributeString(XmlNodePasswordAtt, ClassEncrypt.Encrypt(processProperties._password))
                        If processProperties.Image IsNot Nothing Then
                            Dim converter As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(processProperties.Image.GetType())
                            textWriter.WriteAttributeString(XmlNodeImageAtt, Convert.ToBase64String(DirectCast(converter.ConvertTo(processProperties.Image, GetType(Byte())), Byte())))
                        End If
                    End If

                End If

                If (currentNode.Nodes.Count > 0) Then
                    SaveNodesSQL(currentNode.Nodes, textWriter)
                End If

                textWriter.WriteEndElement()
            Next
        Catch ex As Exception
            CLog.WriteLog("Error: " + ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Throw
        End Try

    End Sub


#End Region

End Module
