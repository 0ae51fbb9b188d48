' Edits a tree of SQL server and folder nodes that is loaded from and saved to an XML file, and
' builds a text summary of the servers in it. Each tree node carries a SQLServerNodeProperties or
' SQLFolderNodeProperties object in its Tag. Wizards fill these objects and also set the node's
' text, image and tooltip, and a property grid shows the Tag of the node last clicked. Callers set
' xmlfilename before calling loadXML or SaveXML, both of which hand the tree to GlobalTreeViewSQL.
' The mouse, click and drag handlers turn the edit buttons on and off so that nodes are not placed
' under a server, and a read-only flag turns editing off.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports TracerX
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.Editors

Public Class UserControlSQLExplorerSetup
    Inherits UserControl

#Region "Constructor"
    Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Path of the XML file read by loadXML and written by SaveXML. Set it through xmlfilename
    ''' before calling either one.
    ''' </summary>
    Private _xmlfilename As String
    ''' <summary>
    ''' Settings object that SaveXML timestamps and attaches to the tree's Tag, so it is written out
    ''' together with the nodes.
    ''' </summary>
    Public _nsep As New SQLExplorerProperties
    ''' <summary>
    ''' When True, the node handlers turn off the delete, move and add buttons after their usual
    ''' enabling.
    ''' </summary>
    Private isreadonly As Boolean = False

    Public Property xmlfilename() As String
        Get
            Return _xmlfilename
        End Get
        Set(ByVal value As String)
            _xmlfilename = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Plain-text list of every server node anywhere in the tree, built by processtree starting
    ''' from the top-level nodes.
    ''' </summary>
    ReadOnly Property ServerSummary() As String
        Get

            Return Me.processtree(AdvTreeSetting.Nodes)

        End Get
    End Property

    ''' <summary>
    ''' Walks the collection depth first. Each server node adds four lines: Server, ServerInstance,
    ''' Authentication and a blank separator. Its children are then processed before the next
    ''' sibling. Folder nodes add nothing themselves but are still searched, and an empty collection
    ''' returns "". For a folder holding one server named "Prod1" on "HOST\SQL1", the output is
    ''' "Server : Prod1", "ServerInstance : HOST\SQL1", "Authentication : ..." and an empty line,
    ''' joined with CR LF.
    ''' </summary>
    Function processtree(ByVal nNodes As DevComponents.AdvTree.NodeCollection) As String

        Dim output As String = ""

        For Each n As Node In nNodes

            If TypeOf n.Tag Is SQLServerNodeProperties Then
                Dim snp As SQLServerNodeProperties = TryCast(n.Tag, SQLServerNodeProperties)
                output &= "Server : " & snp.Name & vbCrLf
                output &= "ServerInstance : " & snp.ServerInstance & vbCrLf
                output &= "Authentication : " & snp.Authentication & vbCrLf
                output &= vbCrLf

            End If
            output &= processtree(n.Nodes)
        Next
        Return output
    End Function


#Region "Xml"

    Sub loadXML()

        GlobalTreeViewSQL.DeserializeTreeViewSQL(Me.AdvTreeSetting, _xmlfilename, False)

        ' No node is selected right after loading, so the wizard button stays off until
        ' NodeMouseUp turns it on.
        Me.ButtonConfigurationWizard.Enabled = False

    End Sub

    ''' <summary>
    ''' Opens the wizard that matches the selected node's Tag. A server Tag opens the server wizard,
    ''' and any other Tag is cast to folder properties. A Tag of some other type, or no selected
    ''' node, throws into the Catch, which only logs the error. Values are written back to the Tag
    ''' and the node only when the user clicks OK.
    ''' </summary>
    Private Sub ButtonConfigurationWizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonConfigurationWizard.Click
        Try


            Dim cnode As Node = AdvTreeSetting.SelectedNode

            If TypeOf cnode.Tag Is SQLServerNodeProperties Then
                Dim fwizard As New FormSQLServerWizard

                Dim snp As SQLServerNodeProperties = CType(cnode.Tag, SQLServerNodeProperties)

                fwizard.Authentication = snp.Authentication
                fwizard.ServerInstance = snp.ServerInstance
                fwizard.Username = snp.Username
                fwizard.Password = snp._password
                fwizard.Description = snp.Description
                fwizard.Key = snp.Key
                ' Drops this node's own "|drive name|" entry from the list handed to the wizard, so
                ' the node being edited is left out of it. Adding passes the full list, since the
                ' new node is not in the tree yet.
                fwizard.currentnodes = GlobalTreeViewSQL.getserverlist(AdvTreeSetting.Nodes).Replace("|" & snp.Name & "|", "")

                If fwizard.ShowDialog() = DialogResult.OK Then

                    snp = CType(AdvTreeSetting.SelectedNode.Tag, SQLServerNodeProperties)

                    snp.Description = fwizard.Description
                    snp.Authentication = fwizard.Authentication
                    snp.Username = fwizard.Username
                    snp._password = fwizard.Password
                    snp.Image = fwizard.Image
                    snp.ServerInstance = fwizard.ServerInstance
                    snp.Name = fwizard.ServerName
                    snp.Key = fwizard.Key

                    ' The path is rebuilt from the new server name, so "Prod1" gives "Prod1:\",
                    ' and the stored script is emptied.
                    snp.PSPath = fwizard.ServerName & ":\"
                    snp._script = ""

                    ' Only the exact string "Window Authentication" shows the bare instance. Any
                    ' other value adds the user name, so instance "HOST\SQL1" with user "dbuser"
                    ' is labelled "HOST\SQL1(dbuser)".
                    If snp.Authentication = "Window Authentication" Then
                        cnode.Text = snp.ServerInstance
                    Else
                        cnode.Text = snp.ServerInstance & "(" & snp.Username & ")"
                    End If

                    cnode.Image = fwizard.Image
                    cnode.Tooltip = fwizard.Description

                    ' Pointing the grid at the Tag again makes it show the values just written.
                    Me.PropertyGridNode.SelectedObject = AdvTreeSetting.SelectedNode.Tag

                End If
            Else
                Dim fwizard As New FormFolderWizard
                Dim snp As SQLFolderNodeProperties = CType(cnode.Tag, SQLFolderNodeProperties)
                fwizard.FolderName = snp.Name
                fwizard.Description = snp.Description
                ' Folders use the _key field, where servers use the Key property.
                fwizard.Key = snp._key
                fwizard.Image = snp.Image

                If fwizard.ShowDialog() = DialogResult.OK Then

                    cnode.Text = fwizard.FolderName
                    cnode.Tooltip = fwizard.Description
                    cnode.Image = fwizard.Image

                    snp.Description = fwizard.Description
                    snp.Name = fwizard.FolderName
                    snp._key = fwizard.Key
                    snp.Image = fwizard.Image
                    Me.PropertyGridNode.SelectedObject = AdvTreeSetting.SelectedNode.Tag


                End If


            End If
        Catch ex As Exception
            CLog.WriteLog("Error creating child folder: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

#End Region

#Region "Add Server"

    Private Sub ButtonAddServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddServer.Click

        AddServer()

    End Sub

    ''' <summary>
    ''' Asks for a new server with defaults of key "Server", a timestamped description and "Window
    ''' Authentication". It passes the full list from getserverlist as currentnodes. Returns True
    ''' only when a node was added; Cancel or any exception returns False.
    ''' </summary>
    Function AddServer() As Boolean

        Try
            Dim mwiz As New FormSQLServerWizard

            mwiz.Key = "Server"
            mwiz.Description = "Server added on " & Now.ToString
            mwiz.Authentication = "Window Authentication"

            mwiz.currentnodes = GlobalTreeViewSQL.getserverlist(AdvTreeSetting.Nodes)

            If mwiz.ShowDialog() = DialogResult.OK Then

                ' The node is shown expanded with an expand marker even though it starts with no
                ' children.
                Dim snp As New SQLServerNodeProperties("staticserver")

                Dim n As New Node()
                n.ExpandVisibility = eNodeExpandVisibility.Visible
                n.Expanded = True

                snp.Description = mwiz.Description
                snp.Authentication = mwiz.Authentication
                snp.Username = mwiz.Username
                snp._password = mwiz.Password
                snp.Image = mwiz.Image
                snp.ServerInstance = mwiz.ServerInstance
                snp.Name = mwiz.ServerName
                snp.PSPath = mwiz.ServerName & ":\"
                snp.Key = mwiz.Key
                snp._script = ""

                ' Same label rule as the wizard edit: only "Window Authentication" leaves the user
                ' name out.
                If snp.Authentication = "Window Authentication" Then
                    n.Text = snp.ServerInstance
                Else
                    n.Text = snp.ServerInstance & "(" & snp.Username & ")"
                End If

                n.Image = mwiz.Image

                n.Tooltip = mwiz.Description
                n.Tag = snp

                Dim ni As Object
                ' With nothing selected, the server goes to the top level. Otherwise it becomes a
                ' child of the selected node. When this runs from the button, NodeMouseUp has
                ' already turned the add buttons off for server nodes.
                If AdvTreeSetting.SelectedNode Is Nothing Then
                    ni = AdvTreeSetting.Nodes.Add(n)
                Else
                    ni = AdvTreeSetting.SelectedNode.Nodes.Add(n)
                End If
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            CLog.WriteLog("Error creating child folder: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Return False
        End Try

    End Function
#End Region

#Region "AddGroup"
    Private Sub ButtonXGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddGroup.Click

       AddGroup()

    End Sub

  ''' <summary>
  ''' Creates a folder node from the folder wizard, prefilled with a timestamped name and a key from
  ''' getGUID(). On Cancel nothing changes, and errors are only logged.
  ''' </summary>
  Sub AddGroup()

        Try

            Dim fwizard As New FormFolderWizard

            fwizard.FolderName = "New Folder added " & Now.ToString
            fwizard.Description = "New Group"
            fwizard.Key = getGUID()

            If fwizard.ShowDialog() = DialogResult.OK Then

                Dim snp As New SQLFolderNodeProperties("staticfolder")
                Dim n As New Node()

                n.Text = fwizard.FolderName
                n.Tooltip = fwizard.Description
                n.Image = fwizard.Image

                snp.Name = fwizard.FolderName
                snp.Image = fwizard.Image
                snp.Description = fwizard.Description
                snp._key = fwizard.Key

                n.Tag = snp
                n.ExpandVisibility = eNodeExpandVisibility.Visible
                n.Expanded = True

                Dim ni As Object
                ' Placement follows AddServer: top level when nothing is selected, otherwise under
                ' the selected node.
                If AdvTreeSetting.SelectedNode Is Nothing Then
                    ni = AdvTreeSetting.Nodes.Add(n)
                Else
                    ni = AdvTreeSetting.SelectedNode.Nodes.Add(n)
                End If


            End If

        Catch ex As Exception
            CLog.WriteLog("Error creating child folder: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try


    End Sub

#End Region

#Region " Node move up/ down "
    ''' <summary>
    ''' Moves the selected node up by inserting a deep copy, removing the original and selecting the
    ''' copy. With siblings A, B, C and C selected, the copy goes in at B's index 1, giving A, C',
    ''' B, C; removing C leaves A, C', B. A first child is lifted into its grandparent, just before
    ''' its old parent. A first child of a top-level node, or the first top-level node, does not
    ''' move.
    ''' </summary>
    Private Sub ButtonNodeMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonNodeMoveUp.Click
        Try
            Dim prevNode As Node 'PrevNode
            Dim currentNode As Node = AdvTreeSetting.SelectedNode
            Dim newNode As Node
            prevNode = currentNode.PrevNode

            newNode = currentNode.DeepCopy

            If Not prevNode Is Nothing Then
                If currentNode.Parent Is Nothing Then
                    AdvTreeSetting.Nodes.Insert(prevNode.Index, newNode)
                Else
                    currentNode.Parent.Nodes.Insert(prevNode.Index, newNode)
                End If
                currentNode.Remove()
                AdvTreeSetting.SelectedNode = newNode

                Exit Sub

            End If

            If Not currentNode.Parent Is Nothing AndAlso Not currentNode.Parent.Parent Is Nothing Then
                ' Inserting at the parent's index puts the copy just before the parent in the
                ' grandparent's list.
                currentNode.Parent.Parent.Nodes.Insert(currentNode.Parent.Index, newNode)
                currentNode.Remove()
                AdvTreeSetting.SelectedNode = newNode
            End If
        Catch ex As Exception
            CLog.WriteLog("Error connecting management target: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Works like move up in the other direction. With A, B, C and A selected, the copy goes in at
    ''' B's index plus one, which is 2, giving A, B, A', C; removing A leaves B, A', C. A last child
    ''' is lifted into its grandparent, just after its old parent. A last child of a top-level node,
    ''' or the last top-level node, does not move.
    ''' </summary>
    Private Sub ButtonNodeMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNodeMoveDown.Click
        Try
            Dim currentNode As Node = AdvTreeSetting.SelectedNode

            Dim nextNode, newNode As Node

            nextNode = currentNode.NextNode
            newNode = currentNode.DeepCopy

            If Not nextNode Is Nothing Then
                If currentNode.Parent Is Nothing Then
                    AdvTreeSetting.Nodes.Insert(nextNode.Index + 1, newNode)
                Else
                    currentNode.Parent.Nodes.Insert(nextNode.Index + 1, newNode)
                End If
                currentNode.Remove()
                AdvTreeSetting.SelectedNode = newNode

                Exit Sub

            End If

            If Not currentNode.Parent Is Nothing AndAlso Not currentNode.Parent.Parent Is Nothing Then
                ' Index + 1 puts the copy right after the parent in the grandparent's list.
                currentNode.Parent.Parent.Nodes.Insert(currentNode.Parent.Index + 1, newNode)
                currentNode.Remove()
                AdvTreeSetting.SelectedNode = newNode
            End If
        Catch ex As Exception
            CLog.WriteLog("Error connecting management target: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub
#End Region

#Region "Node Delete"
    ''' <summary>
    ''' After the user confirms, the selected node and its children leave the tree. Because nothing
    ''' is selected afterwards, the grid is cleared and every edit button is turned off. With no
    ''' selected node, reading its Text throws, and the error is logged.
    ''' </summary>
    Private Sub ButtonNodeDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNodeDelete.Click

        Try

            If MessageBoxEx.Show("Remove folder " & AdvTreeSetting.SelectedNode.Text & "?", "Remove folder", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                AdvTreeSetting.SelectedNode.Remove()
                Me.PropertyGridNode.SelectedObject = Nothing

                Me.ButtonAddServer.Enabled = False
                Me.ButtonAddGroup.Enabled = False
                Me.ButtonNodeDelete.Enabled = False
                Me.ButtonNodeMoveDown.Enabled = False
                Me.ButtonNodeMoveUp.Enabled = False
                Me.ButtonConfigurationWizard.Enabled = False
            End If
        Catch ex As Exception
            CLog.WriteLog("Error connecting management target: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub
#End Region

#Region "find Node"
    ''' <summary>
    ''' Depth-first search for the node whose FullPath equals nodeFullPath. Children are searched
    ''' before the node itself is compared, so a match deeper in an earlier branch is returned
    ''' first. Returns Nothing when no node matches.
    ''' </summary>
    Private Function findnode(nodes As NodeCollection, nodeFullPath As String) As Node

        For Each n As Node In nodes
            If n.Nodes.Count > 0 Then
                Dim n2 As Node = Nothing
                n2 = findnode(n.Nodes, nodeFullPath)
                If Not n2 Is Nothing Then Return n2
            End If

            If n.FullPath = nodeFullPath Then
                Return n
            End If
        Next
        Return Nothing

    End Function

#End Region

#Region "Xml File loading and saving"
    ''' <summary>
    ''' The settings object is stamped and hung on the tree's Tag before the tree is written out.
    ''' Returns False when the file could not be written (the error is logged).
    ''' </summary>
    Function SaveXML() As Boolean

        Try

            _nsep.Modified = Now
            Me.AdvTreeSetting.Tag = _nsep

            GlobalTreeViewSQL.SerializeTreeViewSQL(Me.AdvTreeSetting, _xmlfilename)
            Return True

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Looks through the navigation pane's controls for an explorer whose FileName equals path,
    ''' ignoring case. Returns 0 as soon as one matches, after an optional message naming its
    ''' library, and 1 when none matches. A control whose first child is not that explorer throws on
    ''' the cast; the error is logged and the loop goes on to the next control.
    ''' </summary>
    Function CheckDuplicateFile(ByVal path As String, ByVal showwarning As Boolean) As Integer

        For Each ctl As Control In _mainapp.SystemExplorer.NavigationPane1.Controls
            Try
                If ctl.Controls.Count > 0 Then
                    Dim s As UserControlSQLExplorer = CType(ctl.Controls(0), UserControlSQLExplorer)
                    ' The library name shown in the message comes from the settings object stored
                    ' on that explorer's tree Tag.
                    Dim snp As SQLExplorerProperties = CType(s.AdvTreeObject.Tag, SQLExplorerProperties)

                    If s.FileName.ToLower = path.ToLower Then
                        If showwarning Then DevComponents.DotNetBar.MessageBoxEx.Show("The QuickClick Library '" & snp.Name & "' is already loaded.", "File Exists", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return 0
                    End If

                End If

            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        Next
        Return 1

    End Function

#End Region


    ''' <summary>
    ''' Selects the clicked node and shows its Tag in the grid. Server nodes get delete and move but
    ''' not add, so nothing is added beneath a server; folders get every button. The read-only check
    ''' runs last, so it overrides both cases.
    ''' </summary>
    Private Sub AdvTreeSetting_NodeMouseUp(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles AdvTreeSetting.NodeMouseUp
        AdvTreeSetting.SelectedNode = e.Node
        PropertyGridNode.SelectedObject = e.Node.Tag
        Me.ButtonConfigurationWizard.Enabled = True
        If TypeOf e.Node.Tag Is SQLServerNodeProperties Then
            Me.ButtonNodeDelete.Enabled = True
            Me.ButtonNodeMoveDown.Enabled = True
            Me.ButtonNodeMoveUp.Enabled = True

            Me.ButtonAddServer.Enabled = False
            Me.ButtonAddGroup.Enabled = False
        Else
            Me.ButtonNodeDelete.Enabled = True
            Me.ButtonNodeMoveDown.Enabled = True
            Me.ButtonNodeMoveUp.Enabled = True
            Me.ButtonAddServer.Enabled = True
            Me.ButtonAddGroup.Enabled = True
        End If
        If isreadonly Then
            Me.ButtonNodeDelete.Enabled = False
            Me.ButtonNodeMoveDown.Enabled = False
            Me.ButtonNodeMoveUp.Enabled = False
            Me.ButtonAddServer.Enabled = False
            Me.ButtonAddGroup.Enabled = False
        End If
    End Sub

    Private Sub FormSystemExplorerConfiguration_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' F1 opens the help window and sends it to a fixed help page.
        If e.KeyCode = Keys.F1 Then
            _mainapp.ShowHelpWindow()
            _mainapp.helpform.WebHelp1.Navigate("", "PSP/PowerShellPlus Professional Edition/Managing PowerShellPlus/Using Tool Windows/System Explorer/Plugins.htm#PluginConfiguration")
        End If

    End Sub

    ''' <summary>
    ''' A click in the tree clears the selection and the grid. Only the add buttons stay on, and new
    ''' nodes then go to the top level.
    ''' </summary>
    Private Sub AdvTreeSetting_Click(sender As Object, e As EventArgs) Handles AdvTreeSetting.Click

        AdvTreeSetting.SelectedNode = Nothing
        PropertyGridNode.SelectedObject = Nothing
        Me.ButtonNodeDelete.Enabled = False
        Me.ButtonNodeMoveDown.Enabled = False
        Me.ButtonNodeMoveUp.Enabled = False
        Me.ButtonAddServer.Enabled = True
        Me.ButtonAddGroup.Enabled = True
    End Sub


    ''' <summary>
    ''' A drop onto a server node is cancelled, so servers get no children. A drop under a folder
    ''' resets the buttons by the dragged node's type, as NodeMouseUp does. A drop at the top level,
    ''' with no new parent, changes nothing here.
    ''' </summary>
    Private Sub AdvTreeSetting_BeforeNodeDrop(sender As Object, e As TreeDragDropEventArgs) Handles AdvTreeSetting.BeforeNodeDrop

        If Not e.NewParentNode Is Nothing Then
            If TypeOf e.NewParentNode.Tag Is SQLServerNodeProperties Then
                'cancel move 
                e.Cancel = True
            Else
                If Not e.Node Is Nothing Then
                    If TypeOf e.Node.Tag Is SQLServerNodeProperties Then
                        Me.ButtonNodeDelete.Enabled = True
                        Me.ButtonNodeMoveDown.Enabled = True
                        Me.ButtonNodeMoveUp.Enabled = True

                        Me.ButtonAddServer.Enabled = False
                        Me.ButtonAddGroup.Enabled = False
                    Else
                        Me.ButtonNodeDelete.Enabled = True
                        Me.ButtonNodeMoveDown.Enabled = True
                        Me.ButtonNodeMoveUp.Enabled = True
                        Me.ButtonAddServer.Enabled = True
                        Me.ButtonAddGroup.Enabled = True
                    End If
                    If isreadonly Then
                        Me.ButtonNodeDelete.Enabled = False
                        Me.ButtonNodeMoveDown.Enabled = False
                        Me.ButtonNodeMoveUp.Enabled = False
                        Me.ButtonAddServer.Enabled = False
                        Me.ButtonAddGroup.Enabled = False
                    End If

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the no-drop effect while hovering over a server, matching the cancel in
    ''' BeforeNodeDrop.
    ''' </summary>
    Private Sub AdvTreeSetting_NodeDragFeedback(sender As Object, e As TreeDragFeedbackEventArgs) Handles AdvTreeSetting.NodeDragFeedback
        If Not e.ParentNode Is Nothing AndAlso TypeOf e.ParentNode.Tag Is SQLServerNodeProperties Then
            e.Effect = DragDropEffects.None
        End If
    End Sub

End Class
