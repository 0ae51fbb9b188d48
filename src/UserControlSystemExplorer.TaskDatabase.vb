' Stores and edits the explorer's task data set, held in _TasksDatabase: a "Tasks" table of
' scripts with their parameters, and a "Properties" table whose row 0 holds the settings. The data
' set is saved to a gzip-compressed file after passing through ClassEncrypt. InsertScript replaces
' a task's script, saves the file through SaveTasksDatabase and reloads the task grid for the
' current folder. LoadTasksDatabase builds the empty schema through CreateTaskDatabase when needed
' and adds a settings row when none exists, so the setting getter and setter can use row 0.
' ProcessNodes and RefreshNode rebuild dynamic tree children by running each expanded folder's
' script in the host.
Imports TracerX
Imports System.Management.Automation
Imports System.Threading
Imports System.Collections.ObjectModel
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar

Partial Public Class UserControlSystemExplorer
    Inherits System.Windows.Forms.UserControl

#Region "Assoc Task"
    ' insert script into task
    Public Function InsertScript(ByVal guid As String, ByVal code As String) As Boolean
        Try
            ' Look up task in database
            Dim sb As String = "GUID = '" & Replace(guid, "'", "''") & "'"


            Dim dt As DataTable = _TasksDatabase.Tables("Tasks")
            ' The filter above doubles single quotes, so a GUID such as a'b becomes 'a''b' and
            ' cannot end the filter literal early. Only the first match, dr(0), is edited; any
            ' other rows with the same GUID are left as they are.
            Dim dr() As DataRow = dt.Select(sb)

            ' row exists for this task
            If dr.Length > 0 Then

                ' GetParam gives the parameters declared by the new script, and ParseProperty
                ' reads the ones stored in the row's Parameter column. Comparing the two decides
                ' whether the user must review the parameters.
                Dim spic As SystemParameterItemCollection = GetParam(code)

                ' look up to see if this task has any existing parameters
                Dim spi As SystemParameterItemCollection = ParseProperty(dr(0).Item("Parameter"))

                ' no target properties
                Dim hasNewProperties As Boolean = False

                ' loop through items in new spi, flag if any items are not contained in old spi
                For Each t As SystemParameterItem In spic

                    Dim sfound As Boolean = False ' does this item already exist?
                    For Each k As SystemParameterItem In spi
                        ' A new item counts as known only when its name, type and default all
                        ' match one stored item. For example, a stored parameter x of type int
                        ' with default 1 does not match a new x of type int with default 2, so the
                        ' dialog is shown. Only additions are detected: stored parameters that the
                        ' script no longer declares do not set the flag.
                        If (t.sParameter = k.sParameter) AndAlso (t.sType = k.sType) AndAlso (t.sDefault = k.sDefault) Then
                            sfound = True
                            Exit For
                        End If
                    Next

                    If Not sfound Then
                        ' did not find this item in existing properties
                        hasNewProperties = True
                    End If
                Next
                If hasNewProperties Then
                    ' task arguments has differences, pop up frmNewTask and review additional
                    ' arguments before adding script to task with new arguments

                    Dim frm As New FormNewTask
                    ' The dialog gets the script's parameter list rather than the stored one, plus
                    ' the row's other fields. The new row's Parameter value is therefore whatever
                    ' the user confirmed.
                    frm.setupProperty(spic, currentgc, _readOnly)

                    frm.Taskname = dr(0).Item("Display")
                    frm.fullpath = dr(0).Item("Fullpath")
                    frm.Description = dr(0).Item("Description")
                    frm.Script = code
                    frm.Confirm = dr(0).Item("Confirm").ToString
                    frm.Log = dr(0).Item("Log").ToString
                    frm.Key = dr(0).Item("FolderGUID")

                    If frm.ShowDialog = DialogResult.OK Then

                        ' The row is replaced rather than edited in place. A fresh row keeps the
                        ' old GUID and is added, the old row is removed, and AcceptChanges then
                        ' marks every row unchanged before the file is written.
                        Dim newTaskItem As DataRow = _TasksDatabase.Tables("Tasks").NewRow

                        newTaskItem.Item("Fullpath") = frm.fullpath
                        newTaskItem.Item("GUID") = dr(0).Item("GUID")
                        newTaskItem.Item("Display") = frm.Taskname
                        newTaskItem.Item("Description") = frm.Description
                        newTaskItem.Item("Script") = code
                        newTaskItem.Item("Parameter") = frm.Parameter
                        newTaskItem.Item("FolderGUID") = frm.Key
                        newTaskItem.Item("Confirm") = frm.Confirm
                        newTaskItem.Item("Log") = frm.Log

                        _TasksDatabase.Tables("Tasks").Rows.Add(newTaskItem) ' add to dataset
                        _TasksDatabase.Tables("Tasks").Rows.Remove(dr(0)) ' remove original
                        _TasksDatabase.AcceptChanges()

                        ' The file is written at once. A cancelled dialog takes the Else branch,
                        ' which leaves both the table and the file untouched and returns False.
                        SaveTasksDatabase(_curtaskfile)

                    Else
                        ' user canceled
                        Return False
                    End If

                Else
                    ' task arguments is subset of current arguments, update code only

                    Dim newTaskItem As DataRow = _TasksDatabase.Tables("Tasks").NewRow
                    ' No new parameters were found, so every column except Script is copied from
                    ' the old row and the stored parameter set is kept.
                    newTaskItem.Item("Fullpath") = dr(0).Item("Fullpath")
                    newTaskItem.Item("GUID") = dr(0).Item("GUID")
                    newTaskItem.Item("Display") = dr(0).Item("Display")
                    newTaskItem.Item("Description") = dr(0).Item("Description")
                    newTaskItem.Item("Script") = code
                    newTaskItem.Item("Parameter") = dr(0).Item("Parameter")
                    newTaskItem.Item("FolderGUID") = dr(0).Item("FolderGUID")
                    newTaskItem.Item("Confirm") = dr(0).Item("Confirm")
                    newTaskItem.Item("Log") = dr(0).Item("Log")

                    _TasksDatabase.Tables("Tasks").Rows.Add(newTaskItem) ' add to dataset
                    _TasksDatabase.Tables("Tasks").Rows.Remove(dr(0)) ' remove original
                    _TasksDatabase.AcceptChanges()

                    SaveTasksDatabase(_curtaskfile)

                End If

                ' The grid is rebuilt from the tasks whose Fullpath equals the current folder path
                ' or whose FolderGUID equals the current folder GUID. Both values are
                ' quote-escaped in the same way as the lookup above.
                dr = dt.Select("Fullpath = '" & Replace(currentfullpath, "'", "''") & "'" & " OR FolderGUID = '" & Replace(currentguid, "'", "''") & "'")

                ' update datagrid
                DataGridViewXTask.Rows.Clear()
                For Each r As DataRow In dr
                    ' Each row is copied into a SystemTaskItem kept in the grid row's Tag.
                    ' ToString turns DBNull columns into empty strings.
                    Dim t As New SystemTaskItem

                    t.Fullpath = r.Item("Fullpath").ToString
                    t.GUID = r.Item("GUID").ToString
                    t.Display = r.Item("Display").ToString
                    t.Description = r.Item("Description").ToString
                    t.Script = r.Item("Script").ToString
                    t.Parameter = r.Item("Parameter").ToString
                    t.FolderGUID = r.Item("FolderGUID").ToString
                    t.Confirm = r.Item("Confirm").ToString
                    t.Log = r.Item("Log").ToString

                    Dim i As Int32 = DataGridViewXTask.Rows.Add()

                    ' The cell order is fixed: 0 icon, 1 name, 2 description, 3 GUID, 4 script, 5
                    ' folder GUID. The selection loop below reads the GUID back from cell 3.
                    TryCast(DataGridViewXTask.Rows(i).Cells(0), DataGridViewImageCell).Value = imageList1.Images(0)
                    DataGridViewXTask.Rows(i).Cells(1).Value = t.Display
                    DataGridViewXTask.Rows(i).Cells(2).Value = t.Description
                    DataGridViewXTask.Rows(i).Cells(3).Value = t.GUID
                    DataGridViewXTask.Rows(i).Cells(4).Value = t.Script
                    DataGridViewXTask.Rows(i).Cells(5).Value = t.FolderGUID
                    DataGridViewXTask.Rows(i).Tag = t
                    DataGridViewXTask.Rows(i).Cells(1).ToolTipText = t.Script
                    DataGridViewXTask.Update()


                Next
                DataGridViewXTask.Update()

                ' After sorting by name, row 0 is selected first. Then any row whose GUID cell
                ' equals the edited task's GUID is selected, so that task is highlighted after the
                ' refresh.
                DataGridViewXTask.Sort(DataGridViewXTask.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                If DataGridViewXTask.Rows.Count > 0 Then
                    DataGridViewXTask.Rows(0).Selected = True

                    For Each r As DataGridViewRow In DataGridViewXTask.Rows
                        If r.Cells(3).Value = guid Then
                            r.Selected = True
                        End If
                    Next
                End If

                Return True
            Else
                ' no row exists for this GUID, Exit
                Return False
            End If

        Catch ex As Exception
            ' Any exception, including one from the dialog or the save, is logged and reported as
            ' False. Callers therefore get the same result as for an unknown GUID or a cancelled
            ' dialog.
            CLog.WriteLog("Error inserting script into task: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Return False
        End Try
    End Function
#End Region

#Region "settings_specific"
    ''' <summary>
    ''' Each setting is a string column in row 0 of Properties, named by the lowercased settingprops
    ''' member. The row must already exist, which LoadTasksDatabase ensures. The value stays in
    ''' memory until SaveTasksDatabase runs, and a failure is only logged.
    ''' </summary>
    Friend Sub SetSettingString(ByVal field As settingprops, ByVal value As String)
        Try
            Dim drc As DataRowCollection = _TasksDatabase.Tables("Properties").Rows
            Dim fname As String = System.Enum.GetName(GetType(settingprops), field).ToLower
            Dim dr As DataRow = drc(0)

            dr.Item(fname) = value
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Returns "" when the table has no rows, when the column holds DBNull, or when the lookup
    ''' throws. Callers cannot tell a missing setting from an empty one.
    ''' </summary>
    Friend Function GetSettingString(ByVal field As settingprops) As String
        GetSettingString = ""
        Try
            Dim drc As DataRowCollection = _TasksDatabase.Tables("Properties").Rows

            If drc Is Nothing = False And drc.Count > 0 Then
                Dim fname As String = System.Enum.GetName(GetType(settingprops), field).ToLower
                Dim dr As DataRow = drc(0)
                If dr.Item(fname) Is DBNull.Value Then
                    GetSettingString = ""
                Else
                    GetSettingString = dr.Item(fname)
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Function
#End Region

#Region "TaskDatabaseFileHandling"

    ''' <summary>
    ''' Builds the empty schema: nine lowercase string columns in Tasks, and one lowercase string
    ''' column per settingprops member in Properties. Callers that use "Fullpath" or "GUID" still
    ''' resolve these columns, because DataTable column lookup ignores case when the match is
    ''' unique. On an exception, the partly built DataSet is still returned after the error is
    ''' logged.
    ''' </summary>
    Public Function CreateTaskDatabase() As DataSet
        CreateTaskDatabase = New DataSet
        Try
            ' tasks
            Dim dt As New DataTable("Tasks")
            Dim dc As DataColumn
            For Each s As String In "Fullpath;GUID;Display;Description;Script;Parameter;FolderGUID;Confirm;Log".Split(";")
                dc = New DataColumn(s.ToLower, System.Type.GetType("System.String"))
                dt.Columns.Add(dc)

            Next
            CreateTaskDatabase.Tables.Add(dt)

            ' Properties
            Dim dt2 As New DataTable("Properties")
            For Each s As String In [Enum].GetNames(GetType(settingprops))
                dc = New DataColumn(s.ToLower, System.Type.GetType("System.String"))
                dt2.Columns.Add(dc)
            Next
            CreateTaskDatabase.Tables.Add(dt2)

        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' The steps run in order: make the schema if needed, replace the rows with the file's content,
    ''' then ensure a settings row exists.
    ''' </summary>
    Public Sub LoadTasksDatabase(ByVal _strdbname As String)
        If _TasksDatabase Is Nothing Then
            _TasksDatabase = CreateTaskDatabase()
            If _TasksDatabase Is Nothing Then
                Return
            End If
        End If

        CLog.WriteLog("Checking for existance of " & _strdbname)
        If IO.File.Exists(_strdbname) Then
            Try
                CLog.WriteLog(_strdbname & " exists, loading.")
                If IO.File.Exists(_strdbname) Then
                    ' A read-only file has its attributes reset to Normal first, because File.Open
                    ' with only a mode asks for read/write access. If clearing fails, the error is
                    ' logged and loading goes on.
                    If (IO.File.GetAttributes(_strdbname) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                        Try
                            IO.File.SetAttributes(_strdbname, IO.FileAttributes.Normal)
                        Catch ex As Exception
                            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                    End If
                End If

                ' The file is read as gzip text, passed through ClassEncrypt.Decrypt and parsed as
                ' the data set's XML. The result must match what SaveTasksDatabase wrote with
                ' GetXml.
                Dim fs As IO.FileStream = IO.File.Open(_strdbname, IO.FileMode.Open)
                Dim s As IO.Stream = New ICSharpCode.SharpZipLib.GZip.GZipInputStream(fs)
                Dim streader As New IO.StreamReader(s)
                Try
                    Dim output As String = streader.ReadToEnd()
                    Dim ds As String = ClassEncrypt.Decrypt(output)
                    Dim reader As Xml.XmlReader = Xml.XmlReader.Create(New IO.StringReader(ds))
                    ' empty existing dataset
                    _TasksDatabase.Clear()
                    _TasksDatabase.ReadXml(reader, XmlReadMode.Auto)
                Catch ex As Exception
                    CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try
                ' The streams are closed outside the inner Try, so they are released even when
                ' parsing failed. An exception while opening skips this step and goes to the outer
                ' catch.
                s.Close()
                fs.Close()

                ' Row 0 must exist for GetSettingString and SetSettingString. This covers both a
                ' file that held no settings and content that failed to load.
                If _TasksDatabase.Tables("Properties").Rows.Count = 0 Then
                    _TasksDatabase.Tables("Properties").Rows.Add(_TasksDatabase.Tables("Properties").NewRow)
                End If

            Catch ex As Exception
                CLog.WriteLog("Loading " & _strdbname & " failed: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        Else
            ' a fresh database
            If _TasksDatabase.Tables("Properties").Rows.Count = 0 Then
                ' No file exists yet, so the data set starts with the empty schema and one blank
                ' settings row.
                _TasksDatabase.Tables("Properties").Rows.Add(_TasksDatabase.Tables("Properties").NewRow)
            End If
        End If
    End Sub

    ' save database
    Public Sub SaveTasksDatabase(ByVal _strdbname As String)
        ' There is nothing to write before the data set has been created.
        If _TasksDatabase Is Nothing Then
            Return
        End If

        Try

            If IO.File.Exists(_strdbname) Then
                ' if readonly then clear attribute to try and save
                If (IO.File.GetAttributes(_strdbname) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                    Try
                        IO.File.SetAttributes(_strdbname, IO.FileAttributes.Normal)

                    Catch ex As Exception
                        CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                End If
            End If

            ' FileMode.Create truncates an existing file as soon as it opens, which happens before
            ' the XML is built.
            Dim fs As IO.FileStream = IO.File.Open(_strdbname, IO.FileMode.Create)
            Dim s As IO.Stream = New ICSharpCode.SharpZipLib.GZip.GZipOutputStream(fs)
            Try
                ' get dataset as xml
                Dim doc As String = _TasksDatabase.GetXml
                Dim p() As Byte
                Dim encrypt As String = ClassEncrypt.Encrypt(doc)

                ' The encrypted text is written as ASCII bytes into the gzip stream.
                ' LoadTasksDatabase reads it back with a StreamReader and ClassEncrypt.Decrypt, so
                ' the two methods must stay in step.
                p = System.Text.Encoding.ASCII.GetBytes(encrypt)
                s.Write(p, 0, p.Length)
            Catch ex As Exception
                CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
            ' Closing s finishes the gzip output; fs is closed after it.
            s.Close()
            fs.Close()
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub
#End Region

#Region "Dynamic_project_nodes"

    ''' <summary>
    ''' First removes every child of snode that is not tagged as static. Then, for each remaining
    ''' expanded child, it recurses and reruns that child's folder script, adding one node per
    ''' returned PowerShell object. Everything runs on the UI thread, which pumps messages with
    ''' DoEvents while the host executes.
    ''' </summary>
    Private Sub ProcessNodes(ByVal snode As Node)

        Try
            ' remove all dynamic nodes and then refresh
            Dim i As Integer
            For i = snode.Nodes.Count - 1 To 0 Step -1
                Dim snodex As Node = snode.Nodes.Item(i)

                ' make sure it isnt a folder node
                Dim snp As SystemNodeProperties = TryCast(snodex.Tag, SystemNodeProperties)
                ' A child whose SystemNodeProperties type lacks "static" counts as dynamic and is
                ' removed. Walking backwards keeps the indexes valid during removal. A child
                ' without such a tag makes TryCast return Nothing, and the exception that follows
                ' ends this pass in the outer log.
                If snp._Type.ToLower.Contains("static") = False Then
                    ' dynamic (new objects), remove
                    snodex.Remove()
                End If

            Next

            Application.DoEvents()
            Dim index As Integer
            ' Only static children are left at this point. Index access stays valid because new
            ' nodes are inserted into each child's own collection, not into snode's.
            For index = 0 To snode.Nodes.Count - 1

                Try
                    Dim tnode As Node = snode.Nodes(index) ' top node
                    ' Collapsed folders are skipped, so their dynamic children stay removed until
                    ' the folder is processed while expanded.
                    If tnode.Expanded Then ' only process nodes for expanded tree nodes

                        If tnode.Nodes.Count > 0 Then
                            ' The recursion runs before this node's own script, so deeper expanded
                            ' folders are refreshed first.
                            ProcessNodes(tnode)
                        End If

                        Dim tsnp As SystemNodeProperties = TryCast(tnode.Tag, SystemNodeProperties)

                        If Not tsnp Is Nothing Then

                            ' ncount is the child count before the script runs. New nodes are
                            ' inserted at index 0, so the first Count - ncount entries are exactly
                            ' the new ones. For example, with 2 static children and 3 returned
                            ' objects, Count becomes 5 and the sort below covers indexes 0 to 2.
                            Dim ncount = tnode.Nodes.Count

                            RaiseEvent eUpdateStatus("Getting " & tnode.FullPath & " objects...")
                            Dim pg As New PropertyGrid
                            ' get new nodes

                            Try
                                If tsnp._currentscript.Trim <> "" Then

                                    ' Each host call sets bExecuteSilentWait to True, then spins
                                    ' with DoEvents until the flag becomes False, so the flag must
                                    ' be cleared elsewhere when execution completes.
                                    ' currentRunningScript labels any error with this folder's
                                    ' path.
                                    bExecuteSilentWait = True
                                    isScriptExecuting = True
                                    currentRunningScript = "Folder Script Error [" & tnode.FullPath & "]"

                                    ' Without "useapi", the script's output is assigned to
                                    ' $pstempobject in the host session, read back with
                                    ' Get-Variable in a second call and removed afterwards. With
                                    ' "useapi", the script runs once and its output is ignored.
                                    If tsnp.Property.ToLower.Contains("useapi") Then
                                        ' no return value, just execute script and ignore results.
                                        _mainapp.ExecuteSilentWait(tsnp._currentscript)
                                    Else
                                        ' need to create a temp ps object since script alone produces no command object return
                                        _mainapp.ExecuteSilentWait("$pstempobject = " & tsnp._currentscript)
                                    End If
                                    While bExecuteSilentWait 'wait
                                        Application.DoEvents()

                                    End While

                                    ' need to let this complete
                                    For i2 As Integer = 1 To 2
                                        ' Two extra rounds of DoEvents and a 100 ms sleep, about
                                        ' 200 ms in total, come before the variable is read.
                                        Application.DoEvents()
                                        System.Threading.Thread.Sleep(100)
                                    Next

                                    Dim sc As Collection(Of PSObject)
                                    If tsnp.Property.ToLower.Contains("useapi") Then
                                        ' no data to capture...
                                        sc = Nothing
                                    Else
                                        bExecuteSilentWait = True
                                        sc = _mainapp.ExecuteSilentWait("(Get-Variable -Name pstempobject).value")
                                        ' need to let this complete
                                        While bExecuteSilentWait
                                            Application.DoEvents()
                                        End While

                                    End If


                                    ' A null collection without "useapi" means the script returned
                                    ' nothing readable. The user is shown the script, and no nodes
                                    ' are added.
                                    If sc Is Nothing Then
                                        ' no results expected from a No Property value or when using an API
                                        If tsnp.Property.ToLower.Contains("useapi") = False Then
                                            MessageBoxEx.Show(Me, "A PowerShell object collection was not returned by the folder script. Please modify the folder script using the Plugin Configuration. See examples in My Computer plugin to help guide you." & vbCrLf & "Script :" & vbCrLf & tsnp.Script, "Script", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        End If
                                    Else

                                        For Each ps As PSObject In sc ' iterate through all returned objects from ps script
                                            Application.DoEvents()
                                            ' The property grid lists the object's properties as
                                            ' grid entries, and GetAllGridEntries returns those
                                            ' entries so they can be matched by label.
                                            pg.SelectedObject = ps
                                            Dim gc As GridItemCollection = GetAllGridEntries(pg)
                                            If gc Is Nothing = False Then
                                                ' When Property is empty, the node text is
                                                ' ps.ToString(). Otherwise Property names the one
                                                ' value to show, with brackets stripped and case
                                                ' ignored; for example, "[Name]" matches the label
                                                ' "name".
                                                If tsnp.Property = "" Then
                                                    ' default behavior
                                                    'create a new node
                                                    Dim newpsnode As New Node
                                                    newpsnode.CheckBoxVisible = True
                                                    newpsnode.CheckBoxThreeState = False
                                                    If tsnp.Image Is Nothing Then
                                                        ' use default image
                                                        newpsnode.ImageIndex = 1
                                                    Else
                                                        newpsnode.Image = tsnp.Image
                                                    End If
                                                    newpsnode.Text = ps.ToString()
                                                    ' NOTE: adding the ps to the tag of the new node
                                                    newpsnode.Tag = New SystemNodeProperties("Dynamic", ps.ToString(), ps, tsnp.Key)
                                                    ' inherit parent checkbox state
                                                    newpsnode.Checked = tnode.Checked
                                                    ' add new node to parent node
                                                    tnode.Nodes.Insert(0, newpsnode)
                                                Else
                                                    ' show only the single property from the single object
                                                    ' get property from ps object
                                                    Dim newpsnode As New Node
                                                    newpsnode.CheckBoxVisible = True
                                                    newpsnode.CheckBoxThreeState = False
                                                    If tsnp.Image Is Nothing Then
                                                        ' use default image
                                                        newpsnode.ImageIndex = 1
                                                    Else
                                                        newpsnode.Image = tsnp.Image
                                                    End If

                                                    Dim s As String = ""
                                                    Try
                                                        ' The loop bound includes gc.Count itself, so when
                                                        ' no label matches, the indexer goes past the last
                                                        ' entry and throws. The catch then shows the
                                                        ' missing-property message, and Exit For leaves the
                                                        ' loop over the returned objects, so no further
                                                        ' nodes are added for this folder.
                                                        For i2 As Integer = 0 To gc.Count
                                                            If tsnp.Property.Replace("[", "").Replace("]", "").ToLower.Trim = gc(i2).Label.ToLower Then
                                                                s = gc(i2).Value
                                                                Exit For
                                                            End If
                                                        Next
                                                    Catch ex As Exception
                                                        MessageBoxEx.Show(Me, "Property " & tsnp.Property & " is missing from results when '" & tnode.Text & "' script was run.", "Plugin Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                        Exit For
                                                    End Try


                                                    ' Each new node takes the parent's checked state.
                                                    ' Its tag, typed "Dynamic", carries the PSObject and
                                                    ' the folder's key, and that type is what later
                                                    ' removal tests for.
                                                    newpsnode.Text = s
                                                    ' NOTE: adding the ps to the tag of the new node
                                                    newpsnode.Tag = New SystemNodeProperties("Dynamic", s, ps, tsnp.Key)
                                                    ' inherit parent checkbox state
                                                    newpsnode.Checked = tnode.Checked
                                                    ' add new node to parent node
                                                    tnode.Nodes.Insert(0, newpsnode)

                                                End If
                                            End If

                                        Next
                                    End If


                                    ' Removes $pstempobject so the next folder script starts
                                    ' without it. This is skipped for "useapi", because no
                                    ' variable was created.
                                    If tsnp.Property.ToLower.Contains("useapi") = False Then
                                        If sc IsNot Nothing Then sc.Clear()
                                        bExecuteSilentWait = True
                                        _mainapp.ExecuteSilentWait("Remove-Variable -Name pstempobject")
                                        While bExecuteSilentWait
                                            Application.DoEvents()
                                        End While
                                    End If

                                End If

                            Catch ex As Exception
                                CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

                            End Try
                            ' Only the inserted block is sorted, so the static children keep their
                            ' places after it.
                            If tnode.Nodes.Count - ncount > 0 Then
                                ' sort only the newly added nodes
                                tnode.Nodes.Sort(0, tnode.Nodes.Count - ncount, New SystemNodeSorter)
                            End If

                        End If
                    End If
                Catch ex As Exception
                    CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try

            Next

        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Refresh the selected node.
    ''' </summary>
    Friend Sub RefreshNode()
        ' Only the selected node is refreshed. The new content comes from whatever the tree's
        ' expand handling does after the toggle below.
        Try
            ' refresh this node by collapsing and expanding
            Dim currnode As Node = AdvTreeObject.SelectedNode
            If currnode Is Nothing Then
                Return
            End If

            'collapse and expand to shortcut update everything for this node
            If currnode.Expanded Then
                Dim i As Integer
                For i = currnode.Nodes.Count - 1 To 0 Step -1
                    Dim tnode As Node = currnode.Nodes.Item(i)
                    Dim tsnp As SystemNodeProperties = TryCast(tnode.Tag, SystemNodeProperties)
                    ' remove old dynamic nodes
                    If tsnp._Type.ToLower.Contains("dynamic") Then
                        tnode.Remove()
                    End If
                Next

                currnode.Collapse()
                currnode.Expand()
            Else
                currnode.Expand()
            End If

        Catch ex As Exception
            ' Errors are rethrown as a new Exception that carries the original message and stack
            ' trace as text, so they reach the caller rather than the log. The click handler below
            ' does not catch them.
            Throw New Exception("Error refreshing current node: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Menu"

    ''' <summary>
    ''' The menu entry refreshes the tree node that is currently selected.
    ''' </summary>
    Private Sub RefreshThisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripMenuItem.Click
        RefreshNode()
    End Sub
#End Region
End Class
