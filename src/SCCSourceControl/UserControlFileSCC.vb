Namespace Global.SCCSourceControl

    ''' <summary>
    ''' The source-control panel: the files of the open project with their state, and the
    ''' commands of the plug-in in msscci. Messages go out through eLogEvent as
    ''' "operation#C#code#C#text"; finished operations through eSCCstatus (CKOPASS, CKINPASS,
    ''' UCOPASS with the file path; SETTING to open the options; SCS and SCSS around the plug-in's
    ''' own dialogs).
    ''' </summary>
    Public Class UserControlFileSCC

        Public Event eLogEvent(ByVal stext As String)
        Public Event eOpenFile(ByVal stext As String)
        Public Event eSCCstatus(ByVal status As String, ByVal path As String)

        Public WithEvents msscci As New SccProvider

        Private Sub msscci_LogEvent(ByVal text As String) Handles msscci.LogEvent
            RaiseEvent eLogEvent(text)
        End Sub

        ''' <summary>
        ''' True once a plug-in is loaded and initialized: the setup and connect commands become
        ''' available. False turns every command off.
        ''' </summary>
        Public Sub enableSCC(ByVal enable As Boolean)
            ' Setup needs only a loaded plug-in. Connect is offered only while no project is open,
            ' so a second open cannot start over a live one.
            buttonItemSetup.Enabled = enable
            buttonItemConnect.Enabled = enable AndAlso Not msscci.openpass
            ' The file commands need both a loaded plug-in and an open project. With enable False
            ' all of them go off, whatever openpass says.
            Dim connected As Boolean = enable AndAlso msscci.openpass
            buttonItemGet.Enabled = connected
            buttonItemCheckOut.Enabled = connected
            buttonItemCheckIn.Enabled = connected
            buttonItemUndoCheckOut.Enabled = connected
            buttonItemRefresh.Enabled = connected
        End Sub

        ''' <summary>
        ''' Checks the file out of the open project. True when the plug-in reports success.
        ''' </summary>
        Public Function CheckOutFile(ByVal path As String) As Boolean
            ' Without an open project the plug-in is not called and no status event fires.
            If Not msscci.openpass Then Return False
            ' Only SCC_OK counts as success. Any other code leaves the tree and the host
            ' untouched.
            If RunPluginCommand(Function() msscci.Checkout(path, Me.Handle)) = SccProvider.SCC_OK Then
                RaiseEvent eSCCstatus("CKOPASS", path)
                ' The node is redrawn from QueryInfo rather than assumed checked out, so it shows
                ' the state the plug-in reports.
                UpdateNode(path)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Plug-in commands may show their own dialogs; the main window is disabled meanwhile.
        ''' </summary>
        Private Function RunPluginCommand(ByVal command As Func(Of Integer)) As Integer
            ' SCS asks the host to disable its window before the plug-in may open a modal dialog.
            RaiseEvent eSCCstatus("SCS", "")
            Try
                ' The Finally runs after command returns or throws, so SCSS re-enables the host in
                ' both cases while the result still reaches the caller.
                Return command()
            Finally
                RaiseEvent eSCCstatus("SCSS", "")
            End Try
        End Function

        Private Sub buttonItemSetup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonItemSetup.Click
            RaiseEvent eSCCstatus("SETTING", "")
        End Sub

        Private Sub buttonItemConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonItemConnect.Click
            ' OpenProject answers with a Boolean. Mapping it to 1 or 0 lets it run through
            ' RunPluginCommand, which expects an integer, and comparing with 1 turns it back.
            Dim opened As Boolean = RunPluginCommand(Function() If(msscci.OpenProject(Me.Handle), 1, 0)) = 1
            ' initpass is unchanged, but openpass may now differ, so the buttons are recomputed:
            ' after a successful open Connect goes off and the file commands come on.
            enableSCC(msscci.initpass)
            ' The tree is rebuilt only after a successful open; a failed one keeps what was shown.
            If opened Then LoadProjectFiles()
        End Sub

        Private Sub buttonItemRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonItemRefresh.Click
            LoadProjectFiles()
        End Sub

        Private Sub buttonItemCheckOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonItemCheckOut.Click
            Dim path As String = SelectedFile()
            ' An empty path means no selection, a folder or a file gone from disk; the check-out
            ' is then skipped.
            If path <> "" Then CheckOutFile(path)
        End Sub

        Private Sub buttonItemCheckIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonItemCheckIn.Click
            Dim path As String = SelectedFile()
            If path = "" Then Return
            ' Same pattern as check-out: only SCC_OK reports CKINPASS and refreshes the node.
            If RunPluginCommand(Function() msscci.Checkin(path, Me.Handle)) = SccProvider.SCC_OK Then
                RaiseEvent eSCCstatus("CKINPASS", path)
                UpdateNode(path)
            End If
        End Sub

        Private Sub buttonItemUndoCheckOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonItemUndoCheckOut.Click
            Dim path As String = SelectedFile()
            If path = "" Then Return
            If RunPluginCommand(Function() msscci.Uncheckout(path, Me.Handle)) = SccProvider.SCC_OK Then
                RaiseEvent eSCCstatus("UCOPASS", path)
                UpdateNode(path)
            End If
        End Sub

        Private Sub buttonItemGet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonItemGet.Click
            Dim path As String = SelectedFile()
            If path = "" Then Return
            ' The plug-in's result code is not checked. The node is refreshed either way, so it
            ' shows the file's state after the attempt.
            RunPluginCommand(Function() msscci.GetLatest(path, Me.Handle))
            UpdateNode(path)
        End Sub

        Private Sub treeViewDirFile_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles treeViewDirFile.NodeMouseDoubleClick
            ' Only file nodes carry a path in Tag. The project root and folders have none, so
            ' TryCast gives Nothing and they open nothing.
            Dim path As String = TryCast(e.Node.Tag, String)
            If path IsNot Nothing AndAlso IO.File.Exists(path) Then RaiseEvent eOpenFile(path)
        End Sub

        Private Function SelectedFile() As String
            ' Every case that is not an existing file gives an empty string rather than Nothing,
            ' so callers test a single value.
            If treeViewDirFile.SelectedNode Is Nothing Then Return ""
            Dim path As String = TryCast(treeViewDirFile.SelectedNode.Tag, String)
            If path Is Nothing OrElse Not IO.File.Exists(path) Then Return ""
            Return path
        End Function

        ''' <summary>
        ''' Fills the tree with the folders and files under the project's local path.
        ''' </summary>
        Private Sub LoadProjectFiles()
            ' BeginUpdate holds off redrawing while many nodes are added. EndUpdate comes after
            ' the Try, so the tree redraws even after an error.
            treeViewDirFile.BeginUpdate()
            treeViewDirFile.Nodes.Clear()
            Try
                ' With no open project, or a local path missing on disk, the tree stays empty.
                If msscci.openpass AndAlso IO.Directory.Exists(msscci.LocalPath) Then
                    Dim root As TreeNode = treeViewDirFile.Nodes.Add(msscci.ProjectName)
                    AddFolder(root, msscci.LocalPath)
                    root.Expand()
                End If
            Catch ex As Exception
                ' An exception while walking the folders, such as a directory that cannot be read,
                ' is logged and keeps the nodes added so far.
                RaiseEvent eLogEvent("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
            treeViewDirFile.EndUpdate()
        End Sub

        Private Sub AddFolder(ByVal parent As TreeNode, ByVal folder As String)
            ' Under each parent, sub-folders come before files. Recursion goes as deep as the
            ' folder tree does.
            For Each d As String In IO.Directory.GetDirectories(folder)
                Dim node As TreeNode = parent.Nodes.Add(IO.Path.GetFileName(d))
                AddFolder(node, d)
            Next
            For Each f As String In IO.Directory.GetFiles(folder)
                Dim node As TreeNode = parent.Nodes.Add(IO.Path.GetFileName(f))
                ' Tag and Name both hold the lower-cased full path. Tag is what the commands read;
                ' Name is the key Nodes.Find searches. So C:\Proj\A.vb is found as c:\proj\a.vb
                ' whatever case the caller passes.
                node.Tag = f.ToLower
                node.Name = f.ToLower
                SetNodeState(node)
            Next
        End Sub

        Private Sub UpdateNode(ByVal path As String)
            ' Find with True searches every level by Name. A path not in the tree matches nothing,
            ' and nothing changes.
            For Each node As TreeNode In treeViewDirFile.Nodes.Find(path.ToLower, True)
                SetNodeState(node)
            Next
        End Sub

        Private Sub SetNodeState(ByVal node As TreeNode)
            ' QueryInfo returns bit flags. They are tested in order, so a checked-out file gets
            ' the checked-out mark even though it is also controlled.
            Dim status As Integer = msscci.QueryInfo(CStr(node.Tag))
            Dim name As String = IO.Path.GetFileName(CStr(node.Tag))
            If (status And SccProvider.SCC_STATUS_CHECKEDOUT) <> 0 Then
                node.Text = name & " (checked out)"
                node.ForeColor = Color.DarkRed
            ElseIf (status And SccProvider.SCC_STATUS_CONTROLLED) <> 0 Then
                node.Text = name
                node.ForeColor = SystemColors.WindowText
            Else
                node.Text = name
                node.ForeColor = SystemColors.GrayText
            End If
        End Sub

    End Class

End Namespace
