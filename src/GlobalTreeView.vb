Imports System.Security
Imports System.Security.Permissions
Imports System.Management.Automation
Imports System.Xml
Imports System.IO
Imports System.Windows.Forms
Imports DevComponents.AdvTree
Imports System

''' <summary>
''' Reads and writes the system tree and its general settings as XML with &lt;TreeView&gt; as root
''' and nested &lt;node&gt; elements.
''' </summary>
Module GlobalTreeView

#Region "Variable Declarations"

    'XML node labels - these must match the labels that are used to configure the treeview in a XML file
    Private Const XmlNodeTag As String = "node"
    Private Const XmlNodeNameAtt As String = "name"
    Private Const XmlNodeGUIDAtt As String = "guid"
    Private Const XmlNodeDescriptionAtt As String = "description"

    Private Const XmlNodeSelectObjectAtt As String = "selectobject"
    Private Const XmlNodeCmdletAtt As String = "cmdlet"
    Private Const XmlNodeSelectScriptAtt As String = "selectscript"
    Private Const XmlNodeSelectPropertyAtt As String = "selectproperty"
    Private Const XmlNodeProcessScriptAtt As String = "processscript"
    Private Const XmlNodeProcessPropertytAtt As String = "processnameproperty"

    ''' <summary>
    ''' Unlike the other labels this one is capitalized, and reading matches it exactly.
    ''' </summary>
    Private Const XmlNodeImageAtt As String = "Image"


#End Region

#Region "Serialize and Deserialize System Tree"


    'Read the general settings of a system tree from an xml file
    Public Function GetTreeViewPropertySystem(ByVal fileName As String) As SystemExplorerProperties

        Dim treeViewProperty As New SystemExplorerProperties

        Dim r As XmlTextReader = Nothing
        Try

            r = New XmlTextReader(fileName)
            ' With no resolver, DTDs or entities referenced by the file are not fetched.
            r.XmlResolver = Nothing
            Dim treeView As TreeNode = Nothing
            While r.Read
                If r.NodeType = XmlNodeType.Element Then
                    ' The whole file is read, so if several TreeView elements occur, later
                    ' attribute values overwrite earlier ones.
                    If r.Name = "TreeView" Then
                        Dim count As Integer = r.AttributeCount
                        If count > 0 Then
                            For i As Integer = 0 To count - 1
                                r.MoveToAttribute(i)
                                SetGeneralAttributeValueSystem(treeViewProperty, r.Name, r.Value)
                            Next
                        End If
                    End If
                End If
            End While
        Catch ex As Exception
            ' On any read error the caller gets Nothing, not a partly filled object.
            treeViewProperty = Nothing
            CLog.WriteLog("Error loading System Explorer addin:" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        Finally
            If r IsNot Nothing Then
                r.Close()
            End If
        End Try
        Return treeViewProperty
    End Function


    'Deserialize system tree from xml file
    Public Sub DeserializeTreeViewSettingSystem(ByVal treeView As AdvTree, ByVal fileName As String)

        Dim r As XmlTextReader = Nothing

        Try

            ' The tree is cleared before parsing, so a failed load leaves it empty or partly
            ' filled.
            treeView.Nodes.Clear()
            treeView.BeginUpdate()
            r = New XmlTextReader(fileName)
            r.XmlResolver = Nothing

            Dim currentNode As Node = Nothing
            Dim isEmpty As Boolean
            Dim attributesCount As Integer

            While r.Read
                'when deserialing every node , the deserializer checks the node type.
                'Handled node types: Element, EndElement, XmlDeclaration, None, Text
                If r.NodeType = XmlNodeType.Element Then
                    If r.Name = XmlNodeTag Then
                        'Create the new element
                        Dim nnode As New Node
                        'Set the element icons
                        nnode.ImageIndex = 0
                        'Set a checkbox
                        nnode.CheckBoxVisible = True
                        'Set the three state checkbox
                        nnode.CheckBoxThreeState = False
                        'Set the Expand/Collapse visibility status
                        nnode.ExpandVisibility = eNodeExpandVisibility.Visible
                        ' In this settings view every node starts expanded.
                        nnode.Expanded = True
                        'Set node object properties
                        Dim nodeProperty As New SystemNodeProperties("Static")

                        ' The Tag must hold the SystemNodeProperties before the attribute loop,
                        ' because SetAttributeValueSystem reads its properties from node.Tag.
                        nnode.Tag = nodeProperty
                        ' IsEmptyElement must be read here, before MoveToAttribute moves the
                        ' reader onto an attribute, because on an attribute it no longer reports
                        ' on the element.
                        isEmpty = r.IsEmptyElement()
                        'Read element's attributes
                        attributesCount = r.AttributeCount
                        If attributesCount > 0 Then
                            For i As Integer = 0 To attributesCount - 1
                                r.MoveToAttribute(i)
                                'Set node attributes value
                                SetAttributeValueSystem(nnode, r.Name, r.Value)
                            Next
                        End If
                        'load child if current node is not nothing
                        If Not currentNode Is Nothing Then
                            currentNode.Nodes.Add(nnode)
                        Else
                            treeView.Nodes.Add(nnode)
                        End If

                        ' An empty <node/> raises no EndElement, so it must not become the current
                        ' node or the parent walk at the EndElement branch would step back one
                        ' level too many.
                        If Not isEmpty Then
                            'set current node to child node
                            currentNode = nnode
                        End If
                    Else
                        If r.Name = "TreeView" Then
                            'Check global settings for treeview
                            Dim systemExplorerProperties As New SystemExplorerProperties
                            Dim count As Integer = r.AttributeCount
                            If count > 0 Then
                                For i As Integer = 0 To count - 1
                                    r.MoveToAttribute(i)
                                    SetGeneralAttributeValueSystem(systemExplorerProperties, r.Name, r.Value)
                                Next
                            End If
                            ' SerializeTreeViewSystem reads these settings back from treeView.Tag,
                            ' so the Tag must keep this type.
                            treeView.Tag = systemExplorerProperties
                        End If
                    End If

                ElseIf r.NodeType = XmlNodeType.EndElement Then
                    If r.Name = XmlNodeTag Then
                        ' Closing a top-level node gives a Parent of Nothing, so following nodes
                        ' are added to the tree root again.
                        currentNode = currentNode.Parent
                    End If

                ElseIf r.NodeType = XmlNodeType.XmlDeclaration Then
                ElseIf r.NodeType = XmlNodeType.None Then
                    Return

                ElseIf r.NodeType = XmlNodeType.Text Then
                    'checks to see if this is the "value" version of the data.
                    currentNode.Nodes.Add(New Node(r.Value))
                End If
            End While
        Finally
            ' EndUpdate runs in Finally so the tree is redrawn even when loading fails; this
            ' method has no Catch, so errors still reach the caller.
            treeView.EndUpdate()
            If r IsNot Nothing Then
                r.Close()
            End If
        End Try
    End Sub

    'Deserialize Tree and Run task from the tree
    Public Sub DeserializeTreeViewRunSystem(ByVal treeView As AdvTree, ByVal fileName As String)

        Dim r As XmlTextReader = Nothing

        Try
            treeView.Nodes.Clear()
            treeView.BeginUpdate()
            r = New XmlTextReader(fileName)
            r.XmlResolver = Nothing

            Dim currentNode As Node = Nothing
            Dim isEmpty As Boolean
            Dim attributesCount As Integer

            While r.Read
                'when deserialing every node , the deserializer checks the node type.
                'Handled node types: Element, EndElement, XmlDeclaration, None, Text
                If r.NodeType = XmlNodeType.Element Then
                    If r.Name = XmlNodeTag Then
                        'Create the new element
                        Dim nnode As New Node
                        'Set the element icons
                        nnode.ImageIndex = 0
                        'Set a checkbox
                        nnode.CheckBoxVisible = True
                        'Set the three state checkbox
                        nnode.CheckBoxThreeState = False
                        'Set the Expand/Collapse visibility status
                        nnode.ExpandVisibility = eNodeExpandVisibility.Visible
                        ' In the run view nodes start collapsed, unlike the settings view.
                        nnode.Expanded = False
                        'Set node object properties
                        Dim nodeProperty As New SystemNodeProperties("Static")
                        nnode.Tag = nodeProperty
                        isEmpty = r.IsEmptyElement()
                        'Read element's attributes
                        attributesCount = r.AttributeCount
                        If attributesCount > 0 Then
                            For i As Integer = 0 To attributesCount - 1
                                r.MoveToAttribute(i)
                                'Set node attributes value
                                SetAttributeValueSystem(nnode, r.Name, r.Value)
                            Next
                        End If
                        'load child if current node is not nothing
                        If Not currentNode Is Nothing Then
                            currentNode.Nodes.Add(nnode)
                        Else
                            treeView.Nodes.Add(nnode)
                        End If

                        If Not isEmpty Then
                            'set current node to child node
                            currentNode = nnode
                        End If
                    Else
                        If r.Name = "TreeView" Then
                            'Check global settings for treeview
                            Dim systemExplorerProperties As New SystemExplorerProperties
                            Dim count As Integer = r.AttributeCount
                            If count > 0 Then
                                For i As Integer = 0 To count - 1
                                    r.MoveToAttribute(i)
                                    SetGeneralAttributeValueSystem(systemExplorerProperties, r.Name, r.Value)
                                Next
                            End If
                            treeView.Tag = systemExplorerProperties
                        End If
                    End If

                ElseIf r.NodeType = XmlNodeType.EndElement Then
                    If r.Name = XmlNodeTag Then
                        currentNode = currentNode.Parent
                    End If

                ElseIf r.NodeType = XmlNodeType.XmlDeclaration Then
                ElseIf r.NodeType = XmlNodeType.None Then
                    Return

                ElseIf r.NodeType = XmlNodeType.Text Then
                    'checks to see if this is the "value" version of the data.
                    currentNode.Nodes.Add(New Node(r.Value))
                End If
            End While

        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller sees a cleared or partly loaded
            ' tree.
            CLog.WriteLog("Error " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        Finally
            treeView.EndUpdate()
            If r IsNot Nothing Then
                r.Close()
            End If
        End Try
    End Sub


    'Set XML attributes value to a node for system tree
    Private Sub SetAttributeValueSystem(ByVal node As Node, ByVal propertyName As String, ByVal value As String)

        ' The node's Tag must already hold SystemNodeProperties; any other Tag gives Nothing here.
        Dim nodeProperty As SystemNodeProperties = TryCast(node.Tag, SystemNodeProperties)

        ' Attribute names are matched case-sensitively, and unknown attributes are ignored.
        If propertyName = XmlNodeNameAtt Then
            node.Text = value
            nodeProperty.Name = value
        ElseIf propertyName = XmlNodeGUIDAtt Then
            ' An empty guid attribute gets a newly generated key.
            If value = "" Then
                nodeProperty.Key = GlobalVars.getGUID()
            Else
                nodeProperty.Key = value
            End If
        ElseIf propertyName = XmlNodeDescriptionAtt Then
            nodeProperty.Description = value
        ElseIf propertyName = XmlNodeProcessScriptAtt Then
            nodeProperty.Script = value
        ElseIf propertyName = XmlNodeProcessPropertytAtt Then
            nodeProperty.Property = value

        ElseIf propertyName = XmlNodeImageAtt Then
            ' Text that is not valid Base64 throws here, and the exception goes to the calling
            ' deserializer.
            Dim bytes As Byte() = Convert.FromBase64String(value)
            ' GDI+ needs the source stream open for the whole life of the image, so the
            ' MemoryStream is kept alive with it.
            nodeProperty.Image = Image.FromStream(New MemoryStream(bytes))
            node.Image = CType(nodeProperty.Image, Image)
        End If

    End Sub

    'Set added properties for system tree
    Private Sub SetGeneralAttributeValueSystem(ByVal _SystemExplorerProperties As SystemExplorerProperties, ByVal propertyName As String, ByVal value As String)
        If propertyName = "Name" Then
            _SystemExplorerProperties.Name = value
        ElseIf propertyName = "Description" Then
            _SystemExplorerProperties.Description = value
        ElseIf propertyName = "GUID" Then
            _SystemExplorerProperties.GUID = value
        ElseIf propertyName = "StartupScript" Then
            _SystemExplorerProperties.StartupScript = value
        ElseIf propertyName = "Version" Then
            _SystemExplorerProperties.Version = value
        ElseIf propertyName = "Created" Then
            _SystemExplorerProperties.Created = value
        ElseIf propertyName = "Modified" Then
            _SystemExplorerProperties.Modified = value
        ElseIf propertyName = "Author" Then
            _SystemExplorerProperties.Author = value
        End If
    End Sub

    'Serialize a system tree view to an xml file
    Public Sub SerializeTreeViewSystem(ByVal treeView As AdvTree, ByVal fileName As String)

        Dim textWriter As New XmlTextWriter(fileName, System.Text.Encoding.UTF8)
        Try
        'Save the tree main settings
        Dim _SystemExplorerProperties As SystemExplorerProperties = TryCast(treeView.Tag, SystemExplorerProperties)

        'write the Xml declaration
        textWriter.WriteStartDocument()
        'write the root element
        textWriter.WriteStartElement("TreeView")
        ' XMLType is written but the readers ignore it.
        textWriter.WriteAttributeString("XMLType", "MMC")
        ' treeView.Tag must hold SystemExplorerProperties, as set when the tree is deserialized.
        textWriter.WriteAttributeString("Name", _SystemExplorerProperties.Name)
        textWriter.WriteAttributeString("Description", _SystemExplorerProperties.Description)
        textWriter.WriteAttributeString("GUID", _SystemExplorerProperties.GUID)
        textWriter.WriteAttributeString("StartupScript", _SystemExplorerProperties.StartupScript)
        textWriter.WriteAttributeString("Version", _SystemExplorerProperties.Version)
        textWriter.WriteAttributeString("Created", _SystemExplorerProperties.Created)
        ' Modified is always replaced by the current local time, formatted yyyy-MM-ddTHH:mm:ss
        ' with no offset; Created is kept as read.
        textWriter.WriteAttributeString("Modified", System.Xml.XmlConvert.ToString(Now, "yyyy-MM-ddTHH:mm:ss"))
        textWriter.WriteAttributeString("Author", _SystemExplorerProperties.Author)

        'serialize the nodes
        SaveNodesSystem(treeView.Nodes, textWriter)

        textWriter.WriteEndElement()
        Finally
            ' The writer is closed even when an exception occurs, though the file may then be incomplete.
            textWriter.Close()
        End Try
    End Sub

    'Save system nodes
    Private Sub SaveNodesSystem(ByVal nodesCollection As NodeCollection, ByVal textWriter As XmlTextWriter)

        Dim i As Integer
        'walk every node in the collection, including the child node
        For i = 0 To nodesCollection.Count - 1

            Dim node As Node = nodesCollection.Item(i)
            Dim nodeProperty As SystemNodeProperties = TryCast(node.Tag, SystemNodeProperties)
            'write the start tag
            textWriter.WriteStartElement(XmlNodeTag)


            'write the attributes
            If nodeProperty IsNot Nothing Then
                textWriter.WriteAttributeString(XmlNodeNameAtt, nodeProperty.Name)
                textWriter.WriteAttributeString(XmlNodeGUIDAtt, nodeProperty.Key)
                textWriter.WriteAttributeString(XmlNodeDescriptionAtt, nodeProperty.Description)

                textWriter.WriteAttributeString(XmlNodeProcessScriptAtt, nodeProperty.Script)
                textWriter.WriteAttributeString(XmlNodeProcessPropertytAtt, nodeProperty.Property)

                'Save the node image - node must have a valid image for this to save successfully
                If nodeProperty.Image IsNot Nothing Then
                    Dim cvt As ComponentModel.TypeConverter = ComponentModel.TypeDescriptor.GetConverter(nodeProperty.Image.GetType())
                    ' ImageConverter yields the encoded image bytes, which Image.FromStream in
                    ' SetAttributeValueSystem can decode again on the next load.
                    textWriter.WriteAttributeString(XmlNodeImageAtt, Convert.ToBase64String(CType(cvt.ConvertTo(nodeProperty.Image, GetType(Byte())), Byte())))
                End If

            End If

            'save the child nodes
            If node.Nodes.Count > 0 Then
                ' Recursion mirrors the node nesting, giving one nested <node> element per tree
                ' level.
                SaveNodesSystem(node.Nodes, textWriter)
            End If

            'write the end tag
            textWriter.WriteEndElement()

        Next
    End Sub

#End Region

End Module
