' Connects and disconnects SQL Server tree nodes by running PowerShell commands through the sqlrs
' runner and through GlobalVars._mainapp, and keeps the task grid's and tree's menus and buttons
' in step with node and row state. Connecting a static server has three steps: it removes any
' existing PSDrive of the server's name in both sessions, runs New-PSDrive against
' SQLSERVER:\SQL\<instance>, then reads the drive item with get-item and, when a result comes
' back, stores it as the node's object and shows it in the property grid. Each sqlrs command
' follows the same pattern: set bExecuteSilentWaitSQL, call ExecuteCmd, pump messages until the
' flag reads False, then pause briefly before reading _results. Folder nodes are walked
' recursively for bulk connect and disconnect. getcheckedNodes fills _CheckedNodes, which the task
' grid reads to decide whether a task that names a server can be executed.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.IO
Imports System.Security
Imports System.Text
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Management.Automation.Provider
Imports System.Management.Automation.Runspaces
Imports CommunityScripts

Partial Public Class UserControlSQLExplorer
    Inherits System.Windows.Forms.UserControl

#Region "Global Parameter for PS"
#End Region

#Region "Node_header"
    ''' <summary>
    ''' Only nodes whose _type contains "staticserver" (any case) are connected, and folder nodes
    ''' return at once. Any other tag that is not SQLServerNodeProperties makes the DirectCast
    ''' throw, which the Catch logs. The node ends with _connected True and the connected image only
    ''' when get-item returns at least one result; otherwise it gets the error image and its drive
    ''' is removed again.
    ''' </summary>
    Private Sub connectServer(ByVal nnode As DevComponents.AdvTree.Node)
        Try

            If TypeOf (nnode.Tag) Is SQLFolderNodeProperties Then
                Return
            End If
            Dim nodeserver As SQLServerNodeProperties = DirectCast(nnode.Tag, SQLServerNodeProperties)

            If nodeserver._type.ToLower.Contains("staticserver") = True Then

                ' The flag is raised before ExecuteCmd so the loop below can spin until it reads
                ' False again.
                sqlrs.bExecuteSilentWaitSQL = True
                Dim tdriveexistexp As Object = "Test-Path " & nodeserver.PSPath & " "
                sqlrs.ExecuteCmd(tdriveexistexp, nnode.Text, "", False)

                ' Application.DoEvents dispatches pending UI messages during the wait, so other
                ' event handlers of this control can run before the command finishes.
                While sqlrs.bExecuteSilentWaitSQL
                    Application.DoEvents()
                End While

                ' Two 100 ms pauses, about 200 ms in all, with message pumping before _results is
                ' read.
                For j As Integer = 1 To 2
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                Next
                ' The same Test-Path also runs in the main application's session, because a drive
                ' of this name may exist in either session and New-PSDrive fails on a name that
                ' already exists.
                Dim tdriveexist As Object = GlobalVars._mainapp.ExecuteSilentReturnString(tdriveexistexp)
                Dim removepspath As Object = "Remove-PSDrive """ & nodeserver.Name & """ "
                ' _results(0) is the Test-Path output from the sqlrs run; when its string form is
                ' "True" the drive exists there, so it is removed before being recreated.
                If sqlrs._results(0).ToString = "True" Then
                    sqlrs.bExecuteSilentWaitSQL = True
                    sqlrs.ExecuteCmd(removepspath, nnode.Text, "", False)

                    While sqlrs.bExecuteSilentWaitSQL
                        Application.DoEvents()
                    End While

                    For j As Integer = 1 To 2
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)
                    Next
                End If
                ' tdriveexist is an Object, so it is converted to Boolean at run time; a True
                ' result removes the drive from the main application's session too.
                If tdriveexist Then
                    GlobalVars._mainapp.ExecuteSilentReturnString(removepspath)
                End If
                Dim exectext As String = ""
                sqlrs.bExecuteSilentWaitSQL = True
                exectext = ""
                ' SQL authentication (any Authentication value containing "sql", any case) adds a
                ' -Credential argument; other modes connect without one.
                If nodeserver.Authentication.ToLower.Contains("sql") Then

                    ' The stored password is copied into a StringBuilder and moved character by
                    ' character into a SecureString, with each copied character overwritten by
                    ' ChrW(0) as the loop goes.
                    Dim decryptedpwd As New StringBuilder(nodeserver._password, 256)
                    Dim secureString2 As SecureString = New SecureString()

                    For i As Integer = 0 To decryptedpwd.Length - 1
                        secureString2.AppendChar(decryptedpwd(i))
                        decryptedpwd(i) = ChrW(0)
                    Next i

                    ' The credential is kept in GlobalVars.storeCredential, and the command text
                    ' refers to $psplus.PSCredential instead of embedding the password.
                    GlobalVars.storeCredential = New PSCredential(nodeserver.Username, secureString2)

                    ' Double quotes in the description become spaces so they cannot end the quoted
                    ' -Description argument early; for example, Prod "main" becomes Prod  main
                    ' with a trailing space.
                    exectext = "New-PSDrive """ & nodeserver.Name & """ -PSProvider SqlServer -Root """ &
                        "SQLSERVER:\SQL\" & nodeserver.ServerInstance & """  -Credential " &
                        "$psplus.PSCredential -Description """ & nodeserver.Description.Replace("""", " ") & """"

                Else
                    exectext = "New-PSDrive """ & nodeserver.Name & """ -PSProvider SqlServer -Root """ &
                        "SQLSERVER:\SQL\" & nodeserver.ServerInstance & """ -Description """ & nodeserver.Description.Replace("""", " ") & """"
                End If

                sqlrs.ExecuteCmd(exectext, nnode.Text, "", True)

                ' A fixed pause of one second (10 × 100 ms) comes before waiting on the flag, so
                ' drive creation has that long before get-item runs.
                For j As Integer = 1 To 10
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                Next


                While sqlrs.bExecuteSilentWaitSQL = True
                    Application.DoEvents()
                End While

                For j As Integer = 1 To 2
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                Next
                ' get-item on the server's PSPath, piped to Select *, returns the server item; a
                ' non-empty _results is taken as a successful connection.
                sqlrs.bExecuteSilentWaitSQL = True
                Dim gp As Object = "get-item " & nodeserver.PSPath & " |Select *"
                sqlrs.ExecuteCmd(gp, nnode.Text, "", True)


                While sqlrs.bExecuteSilentWaitSQL = True
                    Application.DoEvents()
                End While


                For j As Integer = 1 To 2
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                Next

                ' The flag is reset first so that every failure path below leaves the node marked
                ' disconnected.
                nodeserver._connected = False
                If sqlrs._results IsNot Nothing Then
                    If sqlrs._results.Count > 0 Then

                        nodeserver._objecttype = "Microsoft.SqlServer.Management.Smo.Server"
                        ' A separate, undisplayed PropertyGrid gets the same object so
                        ' GetAllGridEntries can read its entries by name, such as PSPath, apart
                        ' from the visible grid.
                        Dim grid As New PropertyGrid()

                        Application.DoEvents()
                        nodeserver._object = sqlrs._results(0)

                        Me.PropertyGridMain.SelectedObject = nodeserver._object
                        grid.SelectedObject = nodeserver._object

                        currentgc = GetAllGridEntries(grid)

                        nodeserver._connected = True

                        If currentgc IsNot Nothing Then
                            ' _root takes the PSPath value read from the grid entries.
                            nodeserver._root = currentgc("PSPath").Value
                            Me.currentgc = currentgc
                        Else
                            Me.currentgc = Nothing
                        End If


                        nnode.Image = My.Resources.server_state_connected

                        ' After a successful connect, the same New-PSDrive runs in the main
                        ' application's session so the drive exists there as well, and Test-Path
                        ' is then rerun there.
                        GlobalVars._mainapp.ExecuteSilentReturnString(exectext)

                        tdriveexist = GlobalVars._mainapp.ExecuteSilentReturnString(tdriveexistexp)
                        nodeserver._connected = True
                        ButtonItemDisconnect.Enabled = True
                    Else

                        ' When get-item returned no results, the drive just created in the sqlrs
                        ' session is removed again.
                        nnode.Image = My.Resources.server_error
                        nodeserver._connected = False


                        sqlrs.bExecuteSilentWaitSQL = True

                        sqlrs.ExecuteCmd(removepspath, nnode.Text, "", False)


                        While sqlrs.bExecuteSilentWaitSQL = True
                            Application.DoEvents()
                        End While

                        For j As Integer = 1 To 2
                            Application.DoEvents()
                            Threading.Thread.Sleep(100)
                        Next

                    End If
                Else

                    ' A _results of Nothing is handled like an empty result: the node gets the
                    ' error image and its drive is removed.
                    nnode.Image = My.Resources.server_error
                    nodeserver._connected = False

                    sqlrs.bExecuteSilentWaitSQL = True

                    sqlrs.ExecuteCmd(removepspath, nnode.Text, "", False)


                    While sqlrs.bExecuteSilentWaitSQL = True
                        Application.DoEvents()
                    End While

                    For j As Integer = 1 To 2
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)
                    Next

                End If



            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)


        End Try
    End Sub
    ''' <summary>
    ''' Depth-first walk: folder nodes with children are descended into and empty folders are
    ''' skipped. Every other node goes to connectServer, which acts only on static servers.
    ''' </summary>
    Private Sub connectServers(ByVal nodes As DevComponents.AdvTree.NodeCollection)


        For Each nnode As DevComponents.AdvTree.Node In nodes


            If TypeOf (nnode.Tag) Is SQLFolderNodeProperties Then
                If nnode.Nodes.Count > 0 Then

                    connectServers(nnode.Nodes)

                End If
            Else
                connectServer(nnode)
            End If

        Next
    End Sub



    ''' <summary>
    ''' Appends every checked node in the subtree to _CheckedNodes, children before their parent. It
    ''' never clears the list, so callers clear it first to avoid duplicates, as the task grid's
    ''' MouseDown does.
    ''' </summary>
    Public Sub getcheckedNodes(ByVal nodes As DevComponents.AdvTree.NodeCollection)


        For Each nnode As DevComponents.AdvTree.Node In nodes

            If nnode.Nodes.Count > 0 Then
                getcheckedNodes(nnode.Nodes)
            End If
            If nnode.Checked Then
                _CheckedNodes.Add(nnode)
            End If
        Next
    End Sub

#Region "New Server PP 2014"

    ''' <summary>
    ''' Acts only on static servers marked connected. It removes the server's PSDrive from both the
    ''' sqlrs and the main application sessions, then marks the node disconnected and drops its
    ''' loaded child nodes. A folder tag here fails the DirectCast and is only logged;
    ''' disconnectServers filters folders out before calling.
    ''' </summary>
    Private Sub disconnectServer(ByVal nnode As DevComponents.AdvTree.Node)
        Try

            ' The property grid is cleared first, even when the node is not connected and nothing
            ' else changes.
            Me.PropertyGridMain.SelectedObject = Nothing

            Dim ssnode As SQLServerNodeProperties = DirectCast(nnode.Tag, SQLServerNodeProperties)

            If ssnode._type.ToLower().Contains("staticserver") Then
                If ssnode._connected Then
                    sqlrs.bExecuteSilentWaitSQL = True
                    Dim tdriveexistexp As Object = "Test-Path " & ssnode.PSPath & " "
                    sqlrs.ExecuteCmd(tdriveexistexp, nnode.Text, "", False)

                    While sqlrs.bExecuteSilentWaitSQL
                        Application.DoEvents()
                    End While

                    For j As Integer = 1 To 2
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)
                    Next
                    ' Drive existence is checked in both sessions, as in connectServer, because
                    ' the drive may have been created in each.
                    Dim tdriveexist As Object = GlobalVars._mainapp.ExecuteSilentReturnString(tdriveexistexp)
                    Dim removepspath As Object = "Remove-PSDrive """ & ssnode.Name & """ "
                    If sqlrs._results(0).ToString = "True" Then
                        sqlrs.bExecuteSilentWaitSQL = True
                        sqlrs.ExecuteCmd(removepspath, nnode.Text, "", False)

                        While sqlrs.bExecuteSilentWaitSQL
                            Application.DoEvents()
                        End While

                        For j As Integer = 1 To 2
                            Application.DoEvents()
                            Threading.Thread.Sleep(100)
                        Next
                    End If

                    If tdriveexist Then
                        GlobalVars._mainapp.ExecuteSilentReturnString(removepspath)
                    End If


                    sqlrs.bExecuteSilentWaitSQL = True

                    ssnode._connected = False
                    nnode.Image = My.Resources.server_disconnect
                    ' Child nodes loaded under the server are discarded and the node is collapsed.
                    nnode.Nodes.Clear()
                    nnode.Expanded = False

                End If
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same recursion as connectServers, passing each non-folder node to disconnectServer.
    ''' </summary>
    Private Sub disconnectServers(ByVal nodes As DevComponents.AdvTree.NodeCollection)
        Try


            For Each nnode As DevComponents.AdvTree.Node In nodes


                If TypeOf (nnode.Tag) Is SQLFolderNodeProperties Then
                    If nnode.Nodes.Count > 0 Then

                        disconnectServers(nnode.Nodes)

                    End If
                Else
                    disconnectServer(nnode)
                End If

            Next
        Catch ex As Exception

            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try
    End Sub
#End Region
#End Region

#Region "DataGridView_task"

    ''' <summary>
    ''' A click on a row selects it and sets the task context menu: Edit and Delete follow
    ''' _readOnly. Execute is enabled only when the task needs no server, or when a checked server
    ''' node matches the task and has a loaded object. A click outside any row disables those three
    ''' items.
    ''' </summary>
    Private Sub DataGridViewXTask_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles DataGridViewXTask.MouseDown
        PropertyToolStripMenuItem.Enabled = True
        Dim ht As DataGridView.HitTestInfo = DataGridViewXTask.HitTest(e.X, e.Y)

        If ht.RowIndex > -1 Then
            ' Execute starts disabled so that, for a task needing a server, only a matching
            ' checked node below can enable it.
            ExecuteToolStripMenuItem.Enabled = False
            DataGridViewXTask.Rows(ht.RowIndex).Selected = True
            Dim ts As SQLTaskItem = DataGridViewXTask.Rows(ht.RowIndex).Tag
            If _readOnly Then
                EditInEditorToolStripMenuItem.Enabled = False
                DeleteToolStripMenuItem.Enabled = False
            Else
                EditInEditorToolStripMenuItem.Enabled = True
                DeleteToolStripMenuItem.Enabled = True

            End If

            ' A parameter whose trimmed sProperty is wrapped in brackets, for example " [Server]
            ' ", marks the task as needing a server; one such item is enough.
            Dim sPitems As SQLParameterItemCollection = ParseProperty(ts.Parameter)
            Dim bhassrv As Boolean = False
            For Each sPitem As SQLParameterItem In sPitems

                If sPitem.sProperty.Trim().StartsWith("[") And sPitem.sProperty.Trim().EndsWith("]") Then
                    bhassrv = True

                End If
            Next

            If bhassrv Then
                ' The checked-node list is rebuilt from the whole tree on each click.
                _CheckedNodes.Clear()
                Me.getcheckedNodes(AdvTreeObject.Nodes)

                For Each node As DevComponents.AdvTree.Node In _CheckedNodes

                    If TypeOf (node.Tag) Is SQLServerNodeProperties Then
                        Dim snode As SQLServerNodeProperties = DirectCast(node.Tag, SQLServerNodeProperties)
                        ' A node matches when its Key equals the task's FolderGUID; a non-Nothing
                        ' _object means connectServer's get-item succeeded for it.
                        If snode.Key = ts.FolderGUID AndAlso Not snode._object Is Nothing Then
                            ExecuteToolStripMenuItem.Enabled = True
                        End If
                    End If
                Next

            Else
                ExecuteToolStripMenuItem.Enabled = True

            End If



        Else
            EditInEditorToolStripMenuItem.Enabled = False
            DeleteToolStripMenuItem.Enabled = False
            ExecuteToolStripMenuItem.Enabled = False

        End If
        ContextMenuStripTask.Refresh()
    End Sub


    ''' <summary>
    ''' The task context menu opens only on a right-button release, and only while the tree is
    ''' enabled, non-empty and has a selected node.
    ''' </summary>
    Private Sub DataGridViewXTask_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles DataGridViewXTask.MouseUp


        If Not AdvTreeObject.Enabled Then
            Return
        End If
        If AdvTreeObject.Nodes.Count = 0 Then
            Exit Sub
        End If
        If AdvTreeObject.SelectedNode Is Nothing Then
            Exit Sub
        End If
        If e.Button = MouseButtons.Right Then

            ' Control.MousePosition is in screen coordinates, while Show(Me, pt) expects
            ' coordinates relative to this control, hence PointToClient.
            Dim pt As Point = Control.MousePosition
            pt = Me.PointToClient(pt)
            ContextMenuStripTask.Show(Me, pt)
        End If
    End Sub

    ''' <summary>
    ''' KeyData includes modifier flags, so only a plain Delete key deletes the task; Shift+Delete
    ''' does not match.
    ''' </summary>
    Private Sub DataGridViewXTask_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridViewXTask.KeyDown
        If Not isReadOnly Then
            If e.KeyData = Keys.Delete Then
                deleteTask()
            End If
        End If
    End Sub

#End Region

#Region "TreeView_Treeview"
    ''' <summary>
    ''' Copies the checked state of the node whose cell changed onto its direct children that hold
    ''' server properties, skipping those whose _objecttype is "System.String". Grandchildren are
    ''' not visited here, and children already in the right state are left alone.
    ''' </summary>
    Private Sub AdvTreeObject_AfterCheck(sender As Object, e As DevComponents.AdvTree.AdvTreeCellEventArgs) Handles AdvTreeObject.AfterCheck
        AdvTreeObject.SuspendLayout()

        ' e.Cell.Parent is the node that owns the changed cell.
        If e.Cell.Parent.Nodes.Count > 0 Then
            For Each nno As DevComponents.AdvTree.Node In e.Cell.Parent.Nodes

                If (TypeOf nno.Tag Is SQLServerNodeProperties) Then
                    If DirectCast(nno.Tag, SQLServerNodeProperties)._objecttype <> "System.String" Then
                        If nno.Checked <> e.Cell.Parent.Checked Then
                            nno.Checked = e.Cell.Parent.Checked
                        End If
                    End If

                End If
            Next
        End If

        AdvTreeObject.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Selects the pressed node and sets toolbar buttons and menu items by node kind. Folders allow
    ''' only connect and disconnect, and only when getserverlist returns a non-empty string for
    ''' their children. Nodes keyed "Server" switch items by _connected. Other server-property nodes
    ''' get refresh, insert and PSPath items but no connect or disconnect. With no node, everything
    ''' is disabled.
    ''' </summary>
    Private Sub AdvTreeObject_NodeMouseDown(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles AdvTreeObject.NodeMouseDown
        Try
            HideTooltip()
            If Not e.Node Is Nothing Then

                Me.AdvTreeObject.SelectedNode = e.Node
                If TypeOf (e.Node.Tag) Is SQLFolderNodeProperties Then
                    Me.ButtonItemRefresh.Enabled = False

                    Me.ConnectServerToolStripMenuItem.Enabled = False
                    Me.DisconnectServerToolStripMenuItem.Enabled = False
                    Me.RefreshToolStripMenuItem.Enabled = False

                    InsertSelectScripttToolStripMenuItem.Enabled = False
                    InsertCmdletFragmentToolStripMenuItem.Enabled = False
                    Me.SetPSPathToolStripMenuItem.Enabled = False

                    If GlobalTreeViewSQL.getserverlist(Me.AdvTreeObject.SelectedNode.Nodes) <> "" Then
                        ButtonItemConnect.Enabled = True
                        ButtonItemDisconnect.Enabled = True
                    Else
                        ButtonItemConnect.Enabled = False
                        ButtonItemDisconnect.Enabled = False
                    End If

                Else


                    ' Any non-folder tag is cast to SQLServerNodeProperties; a different tag type
                    ' throws and is logged by the Catch.
                    If DirectCast(e.Node.Tag, SQLServerNodeProperties).Key = "Server" Then
                        If DirectCast(e.Node.Tag, SQLServerNodeProperties)._connected Then
                            Me.ButtonItemConnect.Enabled = False
                            Me.ButtonItemDisconnect.Enabled = True
                            Me.ButtonItemRefresh.Enabled = True

                            Me.RefreshToolStripMenuItem.Enabled = True

                            Me.ConnectServerToolStripMenuItem.Enabled = False
                            Me.DisconnectServerToolStripMenuItem.Enabled = True
                            InsertSelectScripttToolStripMenuItem.Enabled = True
                            InsertCmdletFragmentToolStripMenuItem.Enabled = True

                            Me.SetPSPathToolStripMenuItem.Enabled = True
                        Else
                            Me.ButtonItemConnect.Enabled = True
                            Me.ButtonItemDisconnect.Enabled = False
                            Me.ButtonItemRefresh.Enabled = False

                            Me.RefreshToolStripMenuItem.Enabled = False

                            Me.ConnectServerToolStripMenuItem.Enabled = True
                            Me.DisconnectServerToolStripMenuItem.Enabled = False
                            InsertSelectScripttToolStripMenuItem.Enabled = False
                            InsertCmdletFragmentToolStripMenuItem.Enabled = False

                            Me.SetPSPathToolStripMenuItem.Enabled = False
                        End If
                    Else
                        Me.ButtonItemConnect.Enabled = False
                        Me.ButtonItemDisconnect.Enabled = False

                        Me.ButtonItemRefresh.Enabled = True

                        Me.RefreshToolStripMenuItem.Enabled = True

                        Me.ConnectServerToolStripMenuItem.Enabled = False
                        Me.DisconnectServerToolStripMenuItem.Enabled = False
                        InsertSelectScripttToolStripMenuItem.Enabled = True
                        InsertCmdletFragmentToolStripMenuItem.Enabled = True

                        Me.SetPSPathToolStripMenuItem.Enabled = True

                    End If

                End If
            Else
                Me.ButtonItemConnect.Enabled = False
                Me.ButtonItemDisconnect.Enabled = False
                InsertSelectScripttToolStripMenuItem.Enabled = False
                InsertCmdletFragmentToolStripMenuItem.Enabled = False
                Me.ButtonItemRefresh.Enabled = False
                Me.RefreshToolStripMenuItem.Enabled = False
                Me.ConnectServerToolStripMenuItem.Enabled = False
                Me.DisconnectServerToolStripMenuItem.Enabled = False
                Me.SetPSPathToolStripMenuItem.Enabled = False
            End If

        Catch ex As Exception
            CLog.WriteLog("Error saving task: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub


#End Region

End Class
