' Keeps a task store and refreshes a provider tree. The task store is a DataSet with a "Tasks"
' table of scripts and a "Properties" table whose row 0 holds the settings. It is saved to disk as
' gzip-compressed, encrypted XML. InsertScript swaps a task's script, saves the store and rebuilds
' the task grid. RefreshTree records which nodes of the selected subtree were expanded, clears
' that subtree, and has ProcessNodes rebuild it through Get-ChildItem queries sent to sqlrs.
' LoadTasksDatabase adds a Properties row when that table is empty, so it should run before
' GetSettingString and SetSettingString, which both read row 0.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Management.Automation
Imports ICSharpCode.SharpZipLib.GZip

Partial Public Class UserControlSQLExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Created by the first LoadTasksDatabase call and reused by later loads, which clear its rows.
    ''' InsertScript and SaveTasksDatabase work on the whole set.
    ''' </summary>
    Private _TasksDatabase As DataSet

    ''' <summary>
    ''' Passed to FormNewSQLTask.setupProperty when InsertScript opens the task dialog.
    ''' </summary>
    Private currentgc As System.Windows.Forms.GridItemCollection
    ''' <summary>
    ''' Raised during a tree refresh with progress text, and with "" to clear it.
    ''' </summary>
    Private Event eUpdateStatus As eUpdateStatusEventHandler

    Private WithEvents f2 As treeTooltip

#Region "Data structure is here."

    ''' <summary>
    ''' Finds the task by GUID and replaces its Script, keeping the other fields, unless the user
    ''' cancels the dialog. Returns True after the grid is rebuilt. Returns False when no task has
    ''' the GUID, when the dialog is cancelled, or when an exception occurs, which is logged.
    ''' </summary>
    Public Function InsertScript(ByVal guid As String, ByVal code As String) As Boolean
        Try
            ' Doubling single quotes escapes the value for a DataTable.Select filter, so ab'c
            ' becomes 'ab''c'.
            Dim _scriptguid As String = "GUID = '" & Replace(guid, "'", "''") & "'"
            Dim dt As DataTable = _TasksDatabase.Tables("Tasks")
            Dim _datarows() As DataRow = dt.Select(_scriptguid)
            If _datarows.Length > 0 Then
                ' New parameters come from parsing the code, and current ones from the stored
                ' Parameter string. The two lists are compared below.
                Dim newparams As SQLParameterItemCollection = GetParam(code)
                Dim curparams As SQLParameterItemCollection = ParseProperty(_datarows(0).Item("Parameter"))
                Dim hasnewvariables As Boolean = False
                For Each newparam As SQLParameterItem In newparams
                    Dim hasparam As Boolean = False
                    For Each curparam As SQLParameterItem In curparams
                        ' A new parameter only counts as existing if its name, type and default
                        ' all match. For example, stored @id int default 0 against new @id int
                        ' default 1 finds no match, which opens the dialog. Parameters dropped
                        ' from the code never set the flag.
                        If newparam.sParameter = curparam.sParameter AndAlso _
                            newparam.sType = curparam.sType AndAlso _
                            newparam.sDefault = curparam.sDefault Then
                            hasparam = True
                            Exit For
                        End If
                    Next
                    If Not hasparam Then
                        hasnewvariables = True
                    End If
                Next


                If hasnewvariables Then
                    ' The dialog is filled from the stored row plus the new code, so the user can
                    ' review the changed parameters.
                    Dim f As New FormNewSQLTask
                    f.setupProperty(newparams, currentgc, Me._readOnly)
                    f.Taskname = _datarows(0).Item("Display")
                    f.fullpath = _datarows(0).Item("Fullpath")
                    f.Description = _datarows(0).Item("Description")
                    f.Script = code
                    f.Confirm = _datarows(0).Item("Confirm").ToString
                    f.Log = _datarows(0).Item("Log").ToString
                    f.Key = _datarows(0).Item("FolderGUID")
                    If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' The task is replaced, not edited in place: a new row with the same GUID
                        ' is added and the old one is removed. The task therefore moves to the end
                        ' of the table.
                        Dim newrow As DataRow = _TasksDatabase.Tables("Tasks").NewRow()

                        newrow.Item("Fullpath") = f.fullpath
                        newrow.Item("GUID") = _datarows(0).Item("GUID")
                        newrow.Item("Display") = f.Taskname
                        newrow.Item("Description") = f.Description

                        newrow.Item("Script") = code
                        newrow.Item("Parameter") = f.Parameter
                        newrow.Item("FolderGUID") = f.Key
                        newrow.Item("Confirm") = f.Confirm
                        newrow.Item("Log") = f.Log


                        _TasksDatabase.Tables("Tasks").Rows.Add(newrow)
                        _TasksDatabase.Tables("Tasks").Rows.Remove(_datarows(0))
                        ' AcceptChanges commits the add and the removal before the whole set is
                        ' written to _curtaskfile.
                        _TasksDatabase.AcceptChanges()
                        SaveTasksDatabase(_curtaskfile)
                    Else
                        Return False
                    End If
                Else
                    ' With no new or changed parameters, every field is copied over unchanged
                    ' except Script.
                    Dim newrow As DataRow = _TasksDatabase.Tables("Tasks").NewRow()

                    newrow.Item("Fullpath") = _datarows(0).Item("Fullpath")
                    newrow.Item("GUID") = _datarows(0).Item("GUID")
                    newrow.Item("Display") = _datarows(0).Item("Display")
                    newrow.Item("Description") = _datarows(0).Item("Description")

                    newrow.Item("Script") = code
                    newrow.Item("Parameter") = _datarows(0).Item("Parameter")
                    newrow.Item("FolderGUID") = _datarows(0).Item("FolderGUID")
                    newrow.Item("Confirm") = _datarows(0).Item("Confirm")
                    newrow.Item("Log") = _datarows(0).Item("Log")

                    _TasksDatabase.Tables("Tasks").Rows.Add(newrow)
                    _TasksDatabase.Tables("Tasks").Rows.Remove(_datarows(0))
                    _TasksDatabase.AcceptChanges()
                    SaveTasksDatabase(_curtaskfile)
                End If

                ' The grid shows every task when no path is current. Otherwise it shows tasks
                ' whose Fullpath equals currentfullpath or whose FolderGUID equals currentguid.
                Dim _basequery As String
                Dim _queryrows() As DataRow
                If currentfullpath = "" Then
                    _queryrows = dt.Select()
                Else
                    _basequery = "Fullpath = '" & Replace(currentfullpath, "'", "''") & "' OR FolderGUID = '" & Replace(currentguid, "'", "''") & "'"
                    _queryrows = dt.Select(_basequery)
                End If

                ' Each grid row keeps a SQLTaskItem copy of its task in Tag, and its Display cell
                ' shows the script as a tooltip.
                DataGridViewXTask.Rows.Clear()
                For Each _row As DataRow In _queryrows
                    Dim _draggingtask As New SQLTaskItem
                    _draggingtask.FullPath = _row("Fullpath").ToString
                    _draggingtask.GUID = _row("GUID").ToString
                    _draggingtask.Display = _row("Display").ToString
                    _draggingtask.Description = _row("Description").ToString
                    _draggingtask.Script = _row("Script").ToString
                    _draggingtask.Parameter = _row("Parameter").ToString
                    _draggingtask.FolderGUID = _row("FolderGUID").ToString
                    _draggingtask.Confirm = _row("Confirm").ToString
                    _draggingtask.Log = _row("Log").ToString

                    ' Cell order is 0 image, 1 Display, 2 Description, 3 GUID, 4 Script, 5
                    ' FolderGUID. The GUID match below reads cell 3.
                    Dim _addrow As Integer = DataGridViewXTask.Rows.Add()
                    TryCast(DataGridViewXTask.Rows(_addrow).Cells(0), DataGridViewImageCell).Value = Me.imageList1.Images(0)
                    DataGridViewXTask.Rows(_addrow).Cells(1).Value = _draggingtask.Display
                    DataGridViewXTask.Rows(_addrow).Cells(2).Value = _draggingtask.Description
                    DataGridViewXTask.Rows(_addrow).Cells(3).Value = _draggingtask.GUID
                    DataGridViewXTask.Rows(_addrow).Cells(4).Value = _draggingtask.Script
                    DataGridViewXTask.Rows(_addrow).Cells(5).Value = _draggingtask.FolderGUID
                    DataGridViewXTask.Rows(_addrow).Tag = _draggingtask
                    DataGridViewXTask.Rows(_addrow).Cells(1).ToolTipText = _draggingtask.Script
                    DataGridViewXTask.Update()
                Next
                DataGridViewXTask.Update()
                ' Sorts by Display, so row order no longer follows table order.
                DataGridViewXTask.Sort(Me.DataGridViewXTask.Columns.Item(1), System.ComponentModel.ListSortDirection.Ascending)
                If Me.DataGridViewXTask.Rows.Count > 0 Then
                    ' Row 0 is selected first as a fallback. Then the row whose GUID cell equals
                    ' the guid argument is selected. Whether row 0 stays selected depends on the
                    ' grid's selection mode.
                    Me.DataGridViewXTask.Rows(0).Selected = True
                    For Each row As DataGridViewRow In Me.DataGridViewXTask.Rows
                        If row.Cells(3).Value = guid Then
                            row.Selected = True
                        End If
                    Next
                End If
                Return True
            End If
            Return False
        Catch ex As Exception
            CLog.WriteLog("Error inserting script into task: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes into row 0 of Properties, in the column named after the enum member. Nothing is saved
    ''' here, so the value stays in memory until SaveTasksDatabase runs. Errors, such as a missing
    ''' row, are only logged.
    ''' </summary>
    Friend Sub SetSettingString(ByVal field As settingprops, ByVal value As String)
        Try
            Dim _rowcol As System.Data.DataRowCollection = _TasksDatabase.Tables("Properties").Rows
            ' Enum names are lowercased to match the columns CreateTaskDatabase builds from the
            ' same enum.
            Dim _field As String = System.Enum.GetName(GetType(settingprops), field).ToLower
            Dim _row As Data.DataRow = _rowcol(0)
            _row.Item(_field) = value
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" when the column holds DBNull, when Properties has no rows, or when reading throws
    ''' (the error is logged).
    ''' </summary>
    Friend Function GetSettingString(ByVal field As settingprops) As String
        Dim _tmpstring As String = ""
        Try
            Dim _rowcol As System.Data.DataRowCollection = _TasksDatabase.Tables("Properties").Rows
            If _rowcol IsNot Nothing And _rowcol.Count > 0 Then
                Dim _field As String = System.Enum.GetName(GetType(settingprops), field).ToLower
                Dim _row As Data.DataRow = _rowcol(0)
                If _row.Item(_field) Is DBNull.Value Then
                    _tmpstring = ""
                Else
                    _tmpstring = _row.Item(_field)
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        Return _tmpstring
    End Function


    ''' <summary>
    ''' Builds the empty schema. Tasks gets nine string columns. Properties gets one string column
    ''' per settingprops member and starts with no rows. If an error occurs, the partly built set is
    ''' still returned.
    ''' </summary>
    Function CreateTaskDatabase() As DataSet
        Dim ds As New DataSet()

        Try
            Dim tmptaskdt As New DataTable("Tasks")

            Dim column As System.Data.DataColumn
            ' Column names are stored lowercased. Lookups elsewhere such as "Fullpath" still
            ' resolve because DataTable column lookup falls back to case-insensitive matching.
            For Each _colname As String In "Fullpath;GUID;Display;Description;Script;Parameter;FolderGUID;Confirm;Log".Split(";"c)
                column = New System.Data.DataColumn(_colname.ToLower, System.Type.GetType("System.String"))
                tmptaskdt.Columns.Add(column)
            Next
            ds.Tables.Add(tmptaskdt)

            Dim tmpproptable As New DataTable("Properties")

            For Each _propname As String In System.Enum.GetNames(GetType(settingprops))
                column = New System.Data.DataColumn(_propname.ToLower, System.Type.GetType("System.String"))
                tmpproptable.Columns.Add(column)
            Next
            ds.Tables.Add(tmpproptable)
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        Return ds
    End Function


    ''' <summary>
    ''' Reverses SaveTasksDatabase: gunzip, decrypt with ClassEncrypt, then read the resulting XML
    ''' into the existing tables. Errors are logged, not thrown.
    ''' </summary>
    Public Sub LoadTasksDatabase(ByVal _strdbname As String)
        ' The schema is created only once; later loads keep the same DataSet object.
        If _TasksDatabase Is Nothing Then
            _TasksDatabase = CreateTaskDatabase()
            If _TasksDatabase Is Nothing Then
                Exit Sub
            End If
        End If

        CLog.WriteLog("Checking for existance of " & _strdbname)
        If IO.File.Exists(_strdbname) Then
            Try
                CLog.WriteLog(_strdbname & " exists, loading.")
                ' File.Open with only a FileMode asks for read-write access, which a read-only
                ' file refuses. The attribute is therefore reset to Normal first.
                If IO.File.Exists(_strdbname) AndAlso _
                  (IO.File.GetAttributes(_strdbname) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                    Try
                        IO.File.SetAttributes(_strdbname, IO.FileAttributes.Normal)
                    Catch ex2 As Exception
                        CLog.WriteLog("Error: " & ex2.Message & vbCrLf & ex2.Source & vbCrLf & ex2.StackTrace)
                    End Try
                End If
                Dim oFileStream As FileStream = IO.File.Open(_strdbname, FileMode.Open)
                Dim oSteamRead As Stream = New GZipInputStream(oFileStream)
                Dim sr As New StreamReader(oSteamRead)
                Try
                    Dim _tmpstring As String = sr.ReadToEnd()
                    ' Decryption runs before Clear, so if it throws, the rows already in memory
                    ' remain.
                    Dim _decrytext As String = ClassEncrypt.Decrypt(_tmpstring)
                    Dim xdr As XmlReader = XmlReader.Create(New StringReader(_decrytext))

                    ' Clear makes the loaded rows replace the current ones instead of being
                    ' appended to them.
                    _TasksDatabase.Clear()
                    _TasksDatabase.ReadXml(xdr, XmlReadMode.Auto)
                Catch txtex As Exception
                    CLog.WriteLog("Error: " & txtex.Message & vbCrLf & txtex.Source & vbCrLf & txtex.StackTrace)
                End Try

                oSteamRead.Close()
                oFileStream.Close()

                ' Guarantees one Properties row so the settings accessors can index row 0.
                If _TasksDatabase.Tables("Properties").Rows.Count = 0 Then
                    _TasksDatabase.Tables("Properties").Rows.Add(_TasksDatabase.Tables("Properties").NewRow())
                End If
            Catch ex As Exception
                CLog.WriteLog("Loading " & _strdbname & " failed: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        Else
            ' With no file on disk the tasks are left as they are (empty on the first call), and
            ' only the Properties row is ensured.
            If _TasksDatabase.Tables("Properties").Rows.Count = 0 Then
                _TasksDatabase.Tables("Properties").Rows.Add(_TasksDatabase.Tables("Properties").NewRow())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the whole set as DataSet XML from GetXml, encrypted with ClassEncrypt, encoded as
    ''' ASCII and gzip-compressed. LoadTasksDatabase reads this format back. Does nothing when no
    ''' set exists, and errors are logged.
    ''' </summary>
    Public Sub SaveTasksDatabase(ByVal _strdbname As String)
        If _TasksDatabase Is Nothing Then Exit Sub
        Try
            ' Opening a read-only file for writing fails, so the attribute is cleared first, as in
            ' LoadTasksDatabase.
            If IO.File.Exists(_strdbname) AndAlso _
                (IO.File.GetAttributes(_strdbname) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                Try
                    IO.File.SetAttributes(_strdbname, IO.FileAttributes.Normal)
                Catch ex2 As Exception
                    CLog.WriteLog("Error: " & ex2.Message & vbCrLf & ex2.Source & vbCrLf & ex2.StackTrace)
                End Try
            End If
            ' FileMode.Create truncates any existing file before new content is written.
            Dim oFileStream As FileStream = IO.File.Open(_strdbname, FileMode.Create)
            Dim oSteamOut As Stream
            oSteamOut = New GZipOutputStream(oFileStream)
            Dim _toxml As String
            Try
                _toxml = _TasksDatabase.GetXml
                Dim _encryptxt As String = ClassEncrypt.Encrypt(_toxml)
                ' Encoding.ASCII turns any character above 127 into '?'. The StreamReader in
                ' LoadTasksDatabase reads ASCII bytes back unchanged.
                Dim bytes As Byte() = Encoding.ASCII.GetBytes(_encryptxt)
                oSteamOut.Write(bytes, 0, bytes.Length)
            Catch tex As Exception
                CLog.WriteLog("Error: " & tex.Message & vbCrLf & tex.Source & vbCrLf & tex.StackTrace)
            End Try

            ' Closing the gzip stream writes the end of the compressed data. Without it the file
            ' cannot be read back.
            oSteamOut.Close()
            oFileStream.Close()
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Rebuilds the children of snode, but only when its path appears in currentexpend. Two
    ''' Get-ChildItem queries run through sqlrs: the first gets the children's .NET type names, the
    ''' second gets their properties. A child node is made for each result, and each child is then
    ''' processed the same way, so previously expanded descendants are reloaded.
    ''' </summary>
    Private Sub ProcessNodes(ByVal snode As DevComponents.AdvTree.Node, ByVal currentexpend As String)
        Try
            ' The "|" delimiters force whole-path matches. "|R\D|" is not found in "|R\DB|", so a
            ' sibling with a longer name is not mistaken for this node.
            If currentexpend.Contains("|" & snode.FullPath & "|") Then
                Dim strongpath As SQLServerNodeProperties = TryCast(snode.Tag, SQLServerNodeProperties)

                ' A disconnected node with no object is not queried. The controls are re-enabled
                ' and the method returns with no children.
                If strongpath._connected = False AndAlso strongpath._object Is Nothing Then
                    Me.AdvTreeObject.ResumeLayout()
                    ButtonItemStopBatchRun.Enabled = False
                    AdvTreeObject.Enabled = True
                    DataGridViewXTask.Enabled = True
                    ButtonItemConfiguration.Enabled = True
                    Cursor = Cursors.Default
                    Exit Sub
                End If

                RaiseEvent eUpdateStatus("Getting " & snode.FullPath & " objects...")

                Dim forcestr As String = ""
                If Me.ForceToolStripMenuItem.Checked Then
                    ' -Force makes Get-ChildItem also list hidden items.
                    forcestr = " -Force "
                Else
                    forcestr = ""
                End If
                snode.Expanded = True

                ' Doubling quotes escapes the path inside a PowerShell single-quoted string. The
                ' pipeline emits one type name per child.
                Dim querystring As Object = "Get-ChildItem '" & strongpath.PSPath.Replace("'", "''") & "' " & forcestr & " | % { $_.GetType().FullName }"
                GlobalVars.isScriptExecuting = True
                sqlrs.bExecuteSilentWaitSQL = True
                sqlrs.ExecuteCmd(querystring, snode.Text, "", False)
                strongpath._currentscript = querystring
                ' Pumps messages until sqlrs sets bExecuteSilentWaitSQL back to False, then pumps
                ' twice more with 100 ms pauses before _results is read.
                While sqlrs.bExecuteSilentWaitSQL
                    Application.DoEvents()
                End While
                For i = 1 To 2
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                Next
                Dim _results As Collections.ObjectModel.Collection(Of PSObject) = sqlrs._results
                Dim _objtype As String = ""
                If _results.Count > 0 Then
                    ' Only the first child's type name is kept, and it is applied to every child
                    ' created below.
                    _objtype = _results(0).ToString

                    querystring = "Get-ChildItem '" & strongpath.PSPath.Replace("'", "''") & "' " & forcestr & " |Select *"
                    GlobalVars.isScriptExecuting = True
                    sqlrs.bExecuteSilentWaitSQL = True
                    sqlrs.ExecuteCmd(querystring, snode.Text, "", False)
                    strongpath._currentscript = querystring
                    While sqlrs.bExecuteSilentWaitSQL
                        Application.DoEvents()
                    End While
                    For i = 1 To 2
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)
                    Next
                    ' An off-screen PropertyGrid lists the properties of each PSObject, and
                    ' PSChildName gives the child's name.
                    Dim _objprop As New PropertyGrid
                    Dim invokeresult As Collections.ObjectModel.Collection(Of PSObject) = sqlrs._results
                    If Not invokeresult Is Nothing Then
                        For Each psobject As PSObject In invokeresult
                            Application.DoEvents()
                            _objprop.SelectedObject = psobject
                            Dim lstgridentires As Windows.Forms.GridItemCollection = GetAllGridEntries(_objprop)
                            If Not lstgridentires Is Nothing Then
                                Dim spp As New SQLServerNodeProperties("Dynamic")

                                Dim node As New DevComponents.AdvTree.Node
                                node.CheckBoxVisible = True
                                node.CheckBoxThreeState = False
                                spp._root = strongpath._root

                                Dim _nodevalue As String = ""
                                _nodevalue = lstgridentires.Item("PSChildName").Value

                                spp.Name = _nodevalue
                                spp._objecttype = _objtype
                                spp._object = psobject

                                ' String children get a key extended with "-name" and image 0, and
                                ' are left unchecked. Others keep the parent's key, get image 1
                                ' and copy the parent's check state.
                                If _objtype = "System.String" Then
                                    spp.Key = strongpath.Key & "-" & _nodevalue
                                    node.ImageIndex = 0
                                Else
                                    spp.Key = strongpath.Key
                                    node.ImageIndex = 1
                                    node.Checked = snode.Checked
                                End If
                                ' Avoids a doubled separator: "C:\" plus "Data" gives "C:\Data",
                                ' and "C:\Data" plus "x" gives "C:\Data\x".
                                If strongpath.PSPath.EndsWith("\") Then
                                    spp.PSPath = strongpath.PSPath & _nodevalue
                                Else
                                    spp.PSPath = strongpath.PSPath & "\" & _nodevalue
                                End If

                                node.Text = _nodevalue
                                node.Tag = spp
                                ' The expand arrow is shown even though no children are loaded
                                ' yet, so the node can be expanded later.
                                node.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Visible
                                node.Expanded = False
                                snode.Nodes.Add(node)

                            End If
                        Next
                        ' Recursion stops at any child whose path is absent from currentexpend,
                        ' because the containment check fails there.
                        For Each node As DevComponents.AdvTree.Node In snode.Nodes
                            ProcessNodes(node, currentexpend)
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the "|path|" list that ProcessNodes matches against, children first. A node is listed
    ''' if it has loaded children, whether or not it is expanded, or if it has none but is expanded.
    ''' For root R with child A (which has one collapsed, childless child) and an expanded,
    ''' childless child B, the tokens come out in the order A, B, R.
    ''' </summary>
    Public Function getexpendedNodes(ByVal snode As DevComponents.AdvTree.Node) As String
        Dim _tmpstring As String = ""
        If snode.Nodes.Count > 0 Then
            For Each node As DevComponents.AdvTree.Node In snode.Nodes
                _tmpstring += getexpendedNodes(node)
            Next
            _tmpstring += "|" & snode.FullPath & "|"
        ElseIf snode.Expanded Then
            _tmpstring += "|" & snode.FullPath & "|"
        End If

        Return _tmpstring
    End Function

    ''' <summary>
    ''' Refreshes the selected subtree on the UI thread, re-posting itself with BeginInvoke when
    ''' called from another thread. Controls are disabled for the duration and re-enabled
    ''' afterwards, even if an error is logged.
    ''' </summary>
    Public Sub RefreshTree()
        If Me.InvokeRequired Then
            BeginInvoke(New _InvokeCall(AddressOf RefreshTree))
        Else
            ' Skips the refresh while a sqlrs query is still being waited on, which prevents a
            ' second refresh starting during ProcessNodes' message pumping.
            If sqlrs.bExecuteSilentWaitSQL Then Exit Sub
            Cursor = Cursors.AppStarting
            AdvTreeObject.Enabled = False
            ButtonItemStopBatchRun.Enabled = True
            ButtonItemRefresh.Enabled = False
            RefreshToolStripMenuItem.Enabled = False
            DataGridViewXTask.Enabled = False
            ButtonItemConfiguration.Enabled = False

            Dim _stringexp As String = ""
            ' The expanded list must be taken before Nodes.Clear, which removes the nodes it is
            ' built from.
            _stringexp = getexpendedNodes(AdvTreeObject.SelectedNode)
            Try
                RaiseEvent eUpdateStatus("Initializing...")
                ' inprocessnode stays True while the subtree is rebuilt and is set back to False
                ' once ProcessNodes returns.
                inprocessnode = True
                AdvTreeObject.SelectedNode.Nodes.Clear()
                ProcessNodes(Me.AdvTreeObject.SelectedNode, _stringexp)
                inprocessnode = False
                RaiseEvent eUpdateStatus("")

            Catch ex As Exception
                CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                RaiseEvent eUpdateStatus("")

            End Try
            Cursor = Cursors.Default
            ButtonItemStopBatchRun.Enabled = False
            ButtonItemRefresh.Enabled = True
            RefreshToolStripMenuItem.Enabled = True
            AdvTreeObject.Enabled = True
            DataGridViewXTask.Enabled = True
            ButtonItemConfiguration.Enabled = True
        End If
    End Sub
End Class
