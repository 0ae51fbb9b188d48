' Handles the menu commands and scripting-API entry points of the SQL explorer control. These
' cover exporting and importing the task list as XML, editing a task's properties, and inserting a
' Get-Item statement for the selected tree node. They also add tree nodes and tasks, and switch or
' copy the tree file together with its task file. Each task lives in two places: a row of the
' "Tasks" table in _TasksDatabase, and a grid row whose Tag holds a SQLTaskItem. Methods that
' change tasks update the table, call AcceptChanges and then SaveTasksDatabase(_curtaskfile).
' OpenAPI sets _curPath and _curtaskfile, which every file-based method here reads. Small helper
' types hold parameters and tasks and sort tree nodes by text.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Management
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.ComponentModel

Partial Public Class UserControlSQLExplorer
    Inherits System.Windows.Forms.UserControl

#Region "Task Variables"

#End Region

    Public Delegate Function _ListTask(ByVal _folderGuid As String) As SQLTaskItem()
    Public Delegate Sub _InvokeCall()
    Public Delegate Sub _Reset()
    ''' <summary>
    ''' The signature matches setPropertyAPI: a property name and its new string value.
    ''' </summary>
    Public Delegate Sub _SetProperty(ByVal ptype As String, ByVal value As String)
    ''' <summary>
    ''' The signature matches AddNodeAPI, which uses this delegate to marshal itself onto the UI
    ''' thread through Control.Invoke.
    ''' </summary>
    Public Delegate Function _InvokeCallAddNode(ByVal nodeinfo As SQLServerNodeProperties, ByVal parentpath As String) As String
    Friend Delegate Sub eUpdateStatusEventHandler(ByVal message As String)
    Public Delegate Sub ExecuteActionEventHandler(ByVal action As Integer)
    Public Delegate Sub ExecuteStatementAndReturnEventHandler(ByVal code As String)
    Public Delegate Sub FinishSetupSQLDriveEventHandler()

    ''' <summary>
    ''' Members carry explicit values from 0 to 9, so any integer form of them stays the same if the
    ''' list is reordered.
    ''' </summary>
    Friend Enum settingprops
        spdatabase = 0
        spfarm = 1
        spserviceapp = 2
        spserviceinst = 3
        spsite = 4
        spwebapp = 5
        spwebtemplate = 6
        spinforpath = 7
        spfeature = 8
        spprocessaccount = 9
    End Enum

    ''' <summary>
    ''' Exports the whole task DataSet. The proposed file name is the current task file path with
    ''' ".xml" appended, so "tree.bin" becomes "tree.bin.xml". Errors go only to the log and are not
    ''' shown to the user.
    ''' </summary>
    Private Sub WriteToXMLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WriteToXMLToolStripMenuItem.Click
        Try
            Dim DialogSaveFileOb As New SaveFileDialog

            DialogSaveFileOb.Filter = "XML Document|*.xml"
            DialogSaveFileOb.FilterIndex = 0
            DialogSaveFileOb.DefaultExt = ".xml"
            DialogSaveFileOb.FileName = _curtaskfile + ".xml"


            If DialogSaveFileOb.ShowDialog = DialogResult.OK Then
                Dim file As StreamWriter = New StreamWriter(DialogSaveFileOb.FileName)
                ' WriteSchema stores the table definitions in the file, which lets the import
                ' handler read it back with XmlReadMode.ReadSchema.
                _TasksDatabase.WriteXml(file, XmlWriteMode.WriteSchema)
                file.Close()
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)


        End Try
    End Sub

    ''' <summary>
    ''' Imports a file written by the export handler and replaces the current task list with its
    ''' contents. Any failure, such as a file without a matching schema, is logged and leaves the
    ''' user with no message.
    ''' </summary>
    Private Sub ReadFromXMLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReadFromXMLToolStripMenuItem.Click
        Try
            Dim DialogSaveFileOb As New OpenFileDialog

            DialogSaveFileOb.Filter = "XML Document|*.xml"
            DialogSaveFileOb.FilterIndex = 0
            DialogSaveFileOb.DefaultExt = ".xml"

            If DialogSaveFileOb.ShowDialog = DialogResult.OK Then
                ' The file is read into a separate set first, then the table is cleared so imported
                ' rows replace the current list instead of being merged with it. The import is then
                ' saved straight into the current task file.
                Dim importSet As New DataSet
                importSet.ReadXml(DialogSaveFileOb.FileName, XmlReadMode.ReadSchema)
                _TasksDatabase.Clear()
                _TasksDatabase.Merge(importSet)
                ' The grid is only emptied here, not refilled from the imported rows.
                DataGridViewXTask.Rows.Clear()
                SaveTasksDatabase(_curtaskfile)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)


        End Try
    End Sub

    Private Sub ExecuteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExecuteToolStripMenuItem.Click
        executeTask()
    End Sub

    ''' <summary>
    ''' Opens the property dialog for the first selected task and, on OK, replaces its table row and
    ''' saves the task file. It then rebuilds the grid for the current folder and reselects the
    ''' edited task. The task is found by the GUID kept in the grid row's SQLTaskItem tag, and only
    ''' the first matching table row is used.
    ''' </summary>
    Private Sub PropertyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PropertyToolStripMenuItem.Click
        Try
            If DataGridViewXTask.SelectedRows.Count > 0 Then
                Dim dr As DataGridViewRow = DataGridViewXTask.SelectedRows(0)
                Dim ti As SQLTaskItem = TryCast(dr.Tag, SQLTaskItem)
                Dim guid As Object = ti.GUID
                Dim qry As String = "GUID = '" & guid & "'"

                Dim mytable As DataTable = CType(_TasksDatabase.Tables("Tasks"), DataTable)
                Dim drc() As DataRow = mytable.Select(qry)

                If drc.Length > 0 Then

                    Dim spic As SQLParameterItemCollection = GetParam(drc(0).Item("Script"))
                    ' The stored Parameter string holds the saved bindings in the "|X|" and "|Z|"
                    ' format that the Add*API methods build. It is parsed here and handed to the
                    ' dialog with currentgc and the read-only flag.
                    Dim spseter As SQLParameterItemCollection = ParseProperty(drc(0).Item("Parameter"))

                    Dim ids As FormNewSQLTask = New FormNewSQLTask()
                    ids.setupProperty(spseter, currentgc, _readOnly)
                    ids.Taskname = drc(0).Item("Display")
                    ids.fullpath = drc(0).Item("Fullpath")
                    ids.Description = drc(0).Item("Description")
                    ids.Script = drc(0).Item("Script").ToString
                    ids.Confirm = drc(0).Item("Confirm").ToString
                    ids.Log = drc(0).Item("Log").ToString
                    ids.Key = drc(0).Item("FolderGUID")
                    If ids.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' A new row is built rather than editing drc(0) in place. The GUID and
                        ' Script are copied from the old row, so the dialog cannot change either,
                        ' while name, path, description, parameters, folder, confirm and log come
                        ' from the dialog.
                        Dim ndr As DataRow = _TasksDatabase.Tables("Tasks").NewRow
                        ndr.Item("Fullpath") = ids.fullpath
                        ndr.Item("GUID") = drc(0).Item("GUID")
                        ndr.Item("Display") = ids.Taskname
                        ndr.Item("Description") = ids.Description
                        ndr.Item("Script") = drc(0).Item("Script")
                        ndr.Item("Parameter") = ids.Parameter
                        ndr.Item("FolderGUID") = ids.Key
                        ndr.Item("Confirm") = ids.Confirm
                        ndr.Item("Log") = ids.Log
                        ' The new row is added before the old one is removed. AcceptChanges then
                        ' commits both steps, so the saved file holds no pending row states.
                        _TasksDatabase.Tables("Tasks").Rows.Add(ndr)
                        _TasksDatabase.Tables("Tasks").Rows.Remove(drc(0))
                        _TasksDatabase.AcceptChanges()
                        SaveTasksDatabase(_curtaskfile)

                        Dim drcnew() As DataRow
                        Dim querynew As String

                        ' With no current path, every task is listed. Otherwise a task is listed
                        ' if its Fullpath equals the current path or its FolderGUID equals the
                        ' current folder GUID. Single quotes are doubled for the filter syntax, so
                        ' Ops\O'Neil becomes 'Ops\O''Neil'.
                        If currentfullpath = "" Then
                            drcnew = mytable.Select()
                        Else
                            querynew = "Fullpath = '" & currentfullpath.Replace("'", "''") & "' OR FolderGUID = '" & currentguid.Replace("'", "''") & "'"

                            drcnew = mytable.Select(querynew)
                        End If


                        DataGridViewXTask.Rows.Clear()
                        For Each cdr As DataRow In drcnew
                            Dim newti As New SQLTaskItem
                            newti.FullPath = cdr.Item("Fullpath").ToString
                            newti.GUID = cdr.Item("GUID").ToString
                            newti.Display = cdr.Item("Display").ToString
                            newti.Description = cdr.Item("Description").ToString
                            newti.Script = cdr.Item("Script").ToString
                            newti.Parameter = cdr.Item("Parameter").ToString
                            newti.FolderGUID = cdr.Item("FolderGUID").ToString
                            newti.Confirm = cdr.Item("Confirm").ToString
                            newti.Log = cdr.Item("Log").ToString


                            Dim rowidx As Integer
                            rowidx = DataGridViewXTask.Rows.Add()

                            ' The grid columns are 0 image, 1 Display, 2 Description, 3 GUID, 4
                            ' Script and 5 FolderGUID. The edit, property and reselect code reads
                            ' columns 3 and 1 and the row Tag by these positions.
                            TryCast(DataGridViewXTask.Rows(rowidx).Cells(0), DataGridViewImageCell).Value = imageList1.Images(0)
                            DataGridViewXTask.Rows(rowidx).Cells(1).Value = newti.Display
                            DataGridViewXTask.Rows(rowidx).Cells(2).Value = newti.Description
                            DataGridViewXTask.Rows(rowidx).Cells(3).Value = newti.GUID
                            DataGridViewXTask.Rows(rowidx).Cells(4).Value = newti.Script
                            DataGridViewXTask.Rows(rowidx).Cells(5).Value = newti.FolderGUID


                            ' The Tag carries the full SQLTaskItem, which the edit and property
                            ' handlers read instead of the cells.
                            DataGridViewXTask.Rows(rowidx).Tag = newti
                            DataGridViewXTask.Rows(rowidx).Cells(1).ToolTipText = newti.Script
                            DataGridViewXTask.Update()

                        Next
                        DataGridViewXTask.Update()


                        ' Rows are added in table order, so sorting on the Display column
                        ' afterwards shows them by name.
                        DataGridViewXTask.Sort(DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)

                        ' Row 0 is selected first as a fallback, and the loop then also selects
                        ' the row whose GUID cell equals the edited task's GUID.
                        If DataGridViewXTask.Rows.Count > 0 Then
                            DataGridViewXTask.Rows(0).Selected = True
                            For Each r As DataGridViewRow In DataGridViewXTask.Rows
                                If r.Cells(3).Value = guid Then
                                    r.Selected = True
                                End If
                            Next
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            CLog.WriteLog("Error displaying properties: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one PowerShell line, "$Name = Get-Item 'path'", for the selected node and loads it
    ''' into the script editor. Spaces and hyphens are stripped from the node name before
    ''' MakeValidFileName, so "My-DB 1" becomes "$MyDB1" if that call leaves it unchanged.
    ''' </summary>
    Private Sub InsertSelectScripttToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertSelectScripttToolStripMenuItem.Click
        Try
            Dim node As DevComponents.AdvTree.Node = AdvTreeObject.SelectedNode
            If node Is Nothing Then
                Return
            End If
            Dim itm As SQLServerNodeProperties = TryCast(node.Tag, SQLServerNodeProperties)
            Dim varName As String
            varName = "$" + GlobalTreeViewSQL.MakeValidFileName(itm.Name.Replace(" ", "").Replace("-", ""))
            ' The PSPath sits inside a single-quoted PowerShell string, so each ' is doubled. For
            ' example, Data\O'Neil is written as 'Data\O''Neil'.
            GlobalVars._mainapp.LoadTextInEditor(varName + " = Get-Item '" + itm.PSPath.Replace("'", "''") + "'" + vbCrLf)

        Catch ex As Exception
            CLog.WriteLog("Error inserting cmdlet statement: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same Get-Item line as the editor insert, but sends it to the host console control
    ''' instead of the script editor.
    ''' </summary>
    Private Sub InsertCmdletFragmentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertCmdletFragmentToolStripMenuItem.Click
        Try
            Dim node As DevComponents.AdvTree.Node = AdvTreeObject.SelectedNode
            If node Is Nothing Then
                Return
            End If
            Dim itm As SQLServerNodeProperties = TryCast(node.Tag, SQLServerNodeProperties)
            Dim varName As String
            varName = "$" + GlobalTreeViewSQL.MakeValidFileName(itm.Name.Replace(" ", "").Replace("-", ""))
            PSP.Components.PlusHost.main._hostControl.SendText(varName + " = Get-Item '" + itm.PSPath.Replace("'", "''") + "'" + vbCrLf)

        Catch ex As Exception
            CLog.WriteLog("Error inserting cmdlet statement: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        deleteTask()
    End Sub

    ''' <summary>
    ''' Opens the selected task's script in the editor as an embedded .ps1 entry. The identifier
    ''' GUID + "||" + tree file path ties the editor content back to this task and tree file, and
    ''' the display name is passed along with it.
    ''' </summary>
    Private Sub EditInEditorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditInEditorToolStripMenuItem.Click
        Dim row As DataGridViewRow


        Try
            If DataGridViewXTask.SelectedRows.Count > 0 Then
                row = DataGridViewXTask.SelectedRows(0)

                Dim ti As SQLTaskItem = TryCast(row.Tag, SQLTaskItem)

                Dim strAll As String = ""
                strAll = ti.Script

                ' Only the first selected row is used. Its SQLTaskItem tag supplies the script,
                ' GUID and display name, not the grid cells.
                GlobalVars._mainapp.ExecuteStatement(strAll, True, TreeEntry.EntryType.EmbeddedScript, TreeViewSelector.InsertMode.EditorInsert, ".ps1", 0, ti.GUID + "||" + _curPath, ti.Display)
            End If


        Catch ex As Exception
            CLog.WriteLog("Error error editing task: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try




    End Sub

    ''' <summary>
    ''' The context menu item and the toolbar button both reload the tree through RefreshTree.
    ''' </summary>
    Private Sub RefreshThisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshToolStripMenuItem.Click
        RefreshTree()
    End Sub

    Private Sub ButtonItemRefresh_Click(sender As Object, e As EventArgs) Handles ButtonItemRefresh.Click
        RefreshTree()

    End Sub

    Private Sub ButtonItemConfiguration_Click(sender As Object, e As EventArgs) Handles ButtonItemConfiguration.Click
        EditSystemExplorer()


    End Sub

    Private Sub CurrentScriptToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddCurrentScriptToolStripMenuItemToolStripMenuItem.Click
        AddScriptEditor()
    End Sub

    Private Sub ScriptFromFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddNewToolStripMenuItem.Click
        AddScriptFile()
    End Sub

    ''' <summary>
    ''' Sets one explorer property and writes it to the tree file at _curPath. Only "Author",
    ''' "Description" and "StartupScript" are recognised, matched case-sensitively. Any other name
    ''' changes nothing, but the file is still rewritten.
    ''' </summary>
    Public Sub setPropertyAPI(ByVal ptype As String, ByVal value As String)
        Try
            ' The file is reloaded into a setup control and saved from there, so the saved tree
            ' holds only the configured servers and folders, not nodes added while connected.
            Dim ss As New UserControlSQLExplorerSetup
            ss.xmlfilename = _curPath
            ss.loadXML()
            ' The tree's Tag holds the SQLExplorerProperties object, which is updated and written
            ' back so the live control and the saved file agree.
            Dim SQLProperties As SQLExplorerProperties = AdvTreeObject.Tag
            Select Case ptype
                Case "Author"
                    SQLProperties.Author = value
                Case "Description"
                    SQLProperties.Description = value
                Case "StartupScript"
                    SQLProperties.StartupScript = value
            End Select
            AdvTreeObject.Tag = SQLProperties
            ' SaveXML writes _nsep as the properties of the saved tree.
            ss._nsep = SQLProperties
            ss.SaveXML()
            ss.Dispose()
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a node for nodeinfo under the node found at parentpath and returns the new node's full
    ''' path, joined with the separator set by OpenAPI. If parentpath is empty or is not found, the
    ''' node goes under the selected node instead, or at the root when nothing is selected.
    ''' </summary>
    Public Function AddNodeAPI(ByVal nodeinfo As SQLServerNodeProperties, ByVal parentpath As String) As String
        Dim addedpath As String = ""
        Try
            ' Invoke runs the call on the UI thread and waits for it, so a caller on another
            ' thread gets back the path of the node that was added.
            If Me.InvokeRequired Then
                Dim d As New _InvokeCallAddNode(AddressOf AddNodeAPI)

                addedpath = CStr(Me.Invoke(d, New Object() {nodeinfo, parentpath}))
            Else
                Dim node As New DevComponents.AdvTree.Node()
                Dim parent As DevComponents.AdvTree.Node
                parent = findnode(AdvTreeObject.Nodes, parentpath)


                If parentpath = "" Or parent Is Nothing Then
                    ' Nodes get a two-state checkbox and a visible expand sign, and start
                    ' collapsed. The Tag keeps nodeinfo, which the Get-Item inserts later read for
                    ' Name and PSPath.
                    node.CheckBoxVisible = True
                    node.CheckBoxThreeState = False
                    node.Text = nodeinfo.Name
                    node.Image = nodeinfo.Image
                    node.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Visible
                    node.Tag = nodeinfo
                    node.Expanded = False
                    Dim snode As DevComponents.AdvTree.Node = AdvTreeObject.SelectedNode
                    If snode Is Nothing Then
                        node.Checked = False
                        AdvTreeObject.Nodes.Add(node)
                    Else
                        ' A child takes its check state from the node it is added under. A root
                        ' node starts unchecked.
                        node.Checked = snode.Checked

                        AdvTreeObject.SelectedNode.Nodes.Add(node)
                    End If


                    addedpath = node.FullPath
                Else
                    node.CheckBoxVisible = True
                    node.CheckBoxThreeState = False
                    node.Text = nodeinfo.Name
                    node.Image = nodeinfo.Image
                    node.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Visible
                    node.Tag = nodeinfo
                    node.Checked = parent.Checked
                    node.Expanded = False

                    parent.Nodes.Add(node)
                    addedpath = node.FullPath
                End If
            End If
        Catch ex As Exception
            ' Any failure reaches the API caller as a new exception with the message prefixed.
            Throw New Exception("Error adding a folder: " & ex.Message)
        End Try

        Return addedpath
    End Function

    ''' <summary>
    ''' Creates a task from a script file and returns its new GUID. The file is read in full and
    ''' rejected if blank, and its parameters are parsed with GetParam. The task is added to the
    ''' grid and to the Tasks table, then the task file is saved. The file location becomes the
    ''' description, the folder GUID becomes the task's folder, and Confirm and Log start as "true".
    ''' </summary>
    Public Function AddTaskFileAPI(ByVal sName As String, ByVal sguid As String, ByVal slocation As String, ByVal sbinding As String) As String
        Dim returnguid = ""
        Try

            Dim sr As StreamReader

            Dim buff As String

            sr = New StreamReader(slocation)
            buff = sr.ReadToEnd()
            sr.Close()

            If buff.Trim() = "" Then Throw New Exception("No script selected.")


            ' sbinding is a comma-separated list of values matched to the script's parameters by
            ' position.
            Dim sort() As String = sbinding.Split(","c)


            Dim tobesaved As SQLParameterItemCollection

            tobesaved = GetParam(buff)

            Dim binding As String = ""

            Dim counter As Integer = 0
            ' Each parameter adds "name|X|type|X|default|X|value|Z|". With sbinding "a,b" and
            ' parameters p1, p2 and p3, p3 gets an empty value, giving
            ' "p3|X|type|X|default|X||Z|". An empty sbinding splits into one empty entry, so p1
            ' also gets an empty value.
            For Each spi As SQLParameterItem In tobesaved
                Try
                    If sort.Length > counter Then
                        binding = binding & spi.sParameter & "|X|" & spi.sType & "|X|" & spi.sDefault & "|X|" & sort(counter) & "|Z|"
                    Else
                        binding = binding & spi.sParameter & "|X|" & spi.sType & "|X|" & spi.sDefault & "|X||Z|"
                    End If
                    counter = counter + 1
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
            Next


            Dim ti As New SQLTaskItem
            Dim rowidx As Integer

            ' An empty FullPath means the task is tied to its folder only through FolderGUID.
            ti.FullPath = ""
            ti.GUID = GlobalVars.getGUID()
            ti.Display = sName
            ti.Description = slocation
            ti.Script = buff
            ti.Parameter = binding
            ti.FolderGUID = sguid
            ti.Confirm = "true"
            ti.Log = "true"

            rowidx = DataGridViewXTask.Rows.Add()

            TryCast(DataGridViewXTask.Rows(rowidx).Cells(0), DataGridViewImageCell).Value = imageList1.Images(0)
            DataGridViewXTask.Rows(rowidx).Cells(1).Value = ti.Display
            DataGridViewXTask.Rows(rowidx).Cells(2).Value = ti.Description
            DataGridViewXTask.Rows(rowidx).Cells(3).Value = ti.GUID
            DataGridViewXTask.Rows(rowidx).Cells(4).Value = ti.Script
            DataGridViewXTask.Rows(rowidx).Cells(5).Value = ti.FolderGUID

            DataGridViewXTask.Rows(rowidx).Tag = ti
            DataGridViewXTask.Rows(rowidx).Cells(1).ToolTipText = ti.Script
            DataGridViewXTask.Update()


            ' After sorting, row 0 is the first task alphabetically, not necessarily the one just
            ' added.
            DataGridViewXTask.Sort(DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)

            If DataGridViewXTask.Rows.Count > 0 Then
                DataGridViewXTask.Rows(0).Selected = True
            End If

            Try

                ' The table row copies the same fields as the grid row, so the saved file and the
                ' grid match.
                Dim ndr As DataRow = _TasksDatabase.Tables("Tasks").NewRow
                ndr.Item("Fullpath") = ti.FullPath
                ndr.Item("GUID") = ti.GUID
                ndr.Item("Display") = ti.Display
                ndr.Item("Description") = ti.Description
                ndr.Item("Script") = ti.Script
                ndr.Item("Parameter") = ti.Parameter
                ndr.Item("FolderGUID") = ti.FolderGUID
                ndr.Item("Confirm") = ti.Confirm
                ndr.Item("Log") = ti.Log

                _TasksDatabase.Tables("Tasks").Rows.Add(ndr)
                _TasksDatabase.AcceptChanges()

                SaveTasksDatabase(_curtaskfile)

                returnguid = ti.GUID

            Catch ex As Exception
                ' Save errors are wrapped here and wrapped again by the outer handler, so the
                ' caller sees both prefixes.
                Throw New Exception("Error saving task: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

        Catch ex As Exception
            Throw New Exception("Error inserting script from file: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        Return returnguid

    End Function

    ''' <summary>
    ''' Creates a task from the script currently open in the editor, following the same steps as the
    ''' file-based version, and returns the new GUID. The script text comes back through the name
    ''' argument of GetScriptPath, and that text is what is checked for blank, parsed for parameters
    ''' and stored.
    ''' </summary>
    Public Function AddTaskEditorAPI(ByVal sName As String, ByVal sguid As String, ByVal slocation As String, ByVal sbinding As String) As String

        Dim returnguid = ""
        Try
            Dim npath As String = "", name As String = "", filecode As String = ""

            GlobalVars._mainapp.GetScriptPath(npath, name, True, filecode)

            If name.Trim() = "" Then Throw New Exception("No script selected.")


            ' The binding values are matched to parameters by position, as in the file-based
            ' version.
            Dim sort() As String = sbinding.Split(","c)


            Dim tobesaved As SQLParameterItemCollection

            tobesaved = GetParam(name)


            Dim binding As String = ""
            Dim counter As Integer = 0
            For Each spi As SQLParameterItem In tobesaved
                Try
                    If sort.Length > counter Then
                        binding = binding & spi.sParameter & "|X|" & spi.sType & "|X|" & spi.sDefault & "|X|" & sort(counter) & "|Z|"
                    Else
                        binding = binding & spi.sParameter & "|X|" & spi.sType & "|X|" & spi.sDefault & "|X||Z|"
                    End If
                    counter = counter + 1
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
            Next


            Dim ti As New SQLTaskItem
            Dim rowidx As Integer

            ti.FullPath = ""
            ti.GUID = GlobalVars.getGUID()
            ti.Display = sName
            ti.Description = slocation
            ti.Script = name
            ti.Parameter = binding
            ti.FolderGUID = sguid
            ti.Confirm = "true"
            ti.Log = "true"

            rowidx = DataGridViewXTask.Rows.Add()

            TryCast(DataGridViewXTask.Rows(rowidx).Cells(0), DataGridViewImageCell).Value = imageList1.Images(0)
            DataGridViewXTask.Rows(rowidx).Cells(1).Value = ti.Display
            DataGridViewXTask.Rows(rowidx).Cells(2).Value = ti.Description
            DataGridViewXTask.Rows(rowidx).Cells(3).Value = ti.GUID
            DataGridViewXTask.Rows(rowidx).Cells(4).Value = ti.Script
            DataGridViewXTask.Rows(rowidx).Cells(5).Value = ti.FolderGUID

            DataGridViewXTask.Rows(rowidx).Tag = ti
            DataGridViewXTask.Rows(rowidx).Cells(1).ToolTipText = ti.Script
            DataGridViewXTask.Update()

            DataGridViewXTask.Sort(DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)

            If DataGridViewXTask.Rows.Count > 0 Then
                DataGridViewXTask.Rows(0).Selected = True
            End If

            Try

                Dim ndr As DataRow = _TasksDatabase.Tables("Tasks").NewRow
                ndr.Item("Fullpath") = ti.FullPath
                ndr.Item("GUID") = ti.GUID
                ndr.Item("Display") = ti.Display
                ndr.Item("Description") = ti.Description
                ndr.Item("Script") = ti.Script
                ndr.Item("Parameter") = ti.Parameter
                ndr.Item("FolderGUID") = ti.FolderGUID
                ndr.Item("Confirm") = ti.Confirm
                ndr.Item("Log") = ti.Log

                _TasksDatabase.Tables("Tasks").Rows.Add(ndr)
                _TasksDatabase.AcceptChanges()

                SaveTasksDatabase(_curtaskfile)
                returnguid = ti.GUID

            Catch ex As Exception
                Throw New Exception("Error saving task: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try


        Catch ex As Exception
            Throw New Exception("Error inserting script from editor: " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

        Return returnguid
    End Function

    ''' <summary>
    ''' Switches the control to another tree file. The task file path is made by replacing the text
    ''' after the last dot with ".bin", so "C:\t\farm.xml" gives "C:\t\farm.bin". A path with no dot
    ''' makes LastIndexOf return -1, and Substring then throws. The task table is reloaded, and the
    ''' grid is emptied until a folder fills it again.
    ''' </summary>
    Friend Sub OpenAPI(ByVal path As String)
        _curPath = path
        _curtaskfile = path.Substring(0, path.LastIndexOf(".")) & ".bin"
        AdvTreeObject.PathSeparator = "\"
        _runscriptfirsttime = True

        LoadTasksDatabase(_curtaskfile)
        DataGridViewXTask.Rows.Clear()

    End Sub

    ''' <summary>
    ''' Copies the current task file, then the tree file, to the new location, and from then on
    ''' points the control at the copies. The new .bin name is derived from the path the same way as
    ''' in OpenAPI.
    ''' </summary>
    Friend Sub SaveAPI(ByVal path As String)

        Dim newpath As String
        newpath = path.Substring(0, path.LastIndexOf(".")) & ".bin"
        FileIO.FileSystem.CopyFile(_curtaskfile, newpath, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)
        FileIO.FileSystem.CopyFile(_curPath, path, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)

        _curtaskfile = newpath
        _curPath = path

    End Sub

End Class

''' <summary>
''' Holds one parsed script parameter. Fields start as empty strings, so building a binding string
''' never concatenates Nothing. sParameter, sType and sDefault form the first three "|X|" segments
''' of a binding entry.
''' </summary>
Friend Class SQLParameterItem
    Public sParameter As String
    Public sType As String
    Public sDefault As String
    Public sProperty As String

    Public Sub New()
        sParameter = ""
        sType = ""
        sDefault = ""
        sProperty = ""
    End Sub
End Class

''' <summary>
''' A typed list of parameter items on CollectionBase. The indexer casts each stored object back to
''' SQLParameterItem.
''' </summary>
Friend Class SQLParameterItemCollection
    Inherits CollectionBase
    Default Public ReadOnly Property Item(ByVal index As Integer) As SQLParameterItem
        Get
            Return CType(MyBase.List(index), SQLParameterItem)
        End Get
    End Property

    Public Sub Add(ByVal pi As SQLParameterItem)
        MyBase.List.Add(pi)
    End Sub

    Public Sub Remove(ByVal index As Integer)
        ' Check to see if there is an item at the supplied index.
        If index > MyBase.Count - 1 Or index < 0 Then
            ' If no item exists at that index, display an error message.
            MessageBox.Show("Index not valid!")
        Else
            MyBase.List.RemoveAt(index)
        End If
    End Sub
End Class

''' <summary>
''' A plain holder whose fields mirror the columns of the Tasks table one to one. Confirm and Log
''' are kept as strings, and new tasks set them to "true".
''' </summary>
Public Class SQLTaskItem
    Public FullPath As String = ""
    Public GUID As String = ""
    Public Display As String = ""
    Public Description As String = ""
    Public Script As String = ""
    Public Parameter As String = ""
    Public FolderGUID As String = ""
    Public Confirm As String = ""
    Public Log As String = ""
End Class

''' <summary>
''' Orders tree nodes by their Text with String.Compare, which is case- and culture-sensitive.
''' </summary>
Public Class SQLNodeSorter
    Implements System.Collections.IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

        Try
            Dim asource As DevComponents.AdvTree.Node
            Dim atarget As DevComponents.AdvTree.Node
            asource = CType(x, DevComponents.AdvTree.Node)
            atarget = CType(y, DevComponents.AdvTree.Node)

            Return String.Compare(asource.Text, atarget.Text)
        Catch ex As Exception
            ' If an argument is not an AdvTree node, the cast fails and the pair is reported as
            ' equal.
            Return 0
        End Try
    End Function
End Class
