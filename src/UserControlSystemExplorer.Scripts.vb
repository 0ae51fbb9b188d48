' Fills the explorer tree with nodes built from PowerShell output and supplies the helpers that
' feed it. RefreshTree first makes sure the plugin's startup script has run, then runs each
' expanded top-level folder's script and turns every returned object into a child node. Each
' script call goes through _mainapp.ExecuteSilentWait after bExecuteSilentWait is set, and the
' code pumps messages until that shared flag drops back to False, so calls happen one at a time.
' GetAllGridEntries lists an object's properties for node labels, while GetParam and ParseProperty
' turn a script's param block or a delimited string into SystemParameterItem collections.
Imports System.Xml
Imports System.Reflection
Imports Microsoft.PowerShell
Imports System.Threading
Imports devcomponents.dotnetbar
Imports System.Collections.ObjectModel
Imports devcomponents.AdvTree
Imports DevComponents.DotNetBar.Controls
Imports System.Management.Automation
Partial Public Class UserControlSystemExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Rebuilds the dynamic children of every expanded top-level node. The toolbar, task grid and
    ''' tree are disabled for the whole run and re-enabled after the outer Try, so they come back
    ''' even when an exception is logged.
    ''' </summary>
    Public Sub RefreshTree()
        ' Returns at once while another execution is waiting, so two refreshes cannot overlap.
        If bExecuteWait = True Then Exit Sub
        Me.Cursor = Cursors.AppStarting
        AdvTreeObject.Enabled = False
        Me.ButtonItemStopBatchRun.Enabled = True
        Me.ButtonItemRun.Enabled = False
        Me.DataGridViewXTask.Enabled = False
        Me.ButtonItemConfiguration.Enabled = False

        Try
            RaiseEvent eUpdateStatus("Initializing...")
            ' With no startup script, folder scripts run straight away; otherwise the Boolean
            ' PowerShell variable PSPSystemExplorerError decides.
            Dim startupscript As String = TryCast(AdvTreeObject.Tag, SystemExplorerProperties).StartupScript
            Dim runscripts As Boolean = False
            If startupscript.Trim = "" Then
                runscripts = True
            Else
                Dim scoutput As Collection(Of PSObject) = Nothing
                bExecuteSilentWait = True
                ' Each ExecuteSilentWait call is bracketed the same way: set bExecuteSilentWait,
                ' call, then spin on Application.DoEvents until the flag becomes False, keeping
                ' the UI responsive while the script finishes.
                scoutput = _mainapp.ExecuteSilentWait("(Get-Variable -Name PSPSystemExplorerError).value")
                While bExecuteSilentWait = True
                    Application.DoEvents()
                End While

                ' The startup script is run when the variable is missing, holds no value, or is
                ' False; a True value means it has already succeeded and it is skipped.
                Dim runresults As Boolean = False
                If scoutput Is Nothing Then
                    runresults = True
                Else
                    If scoutput(0) Is Nothing Then
                        runresults = True
                    Else
                        Dim startupState As Boolean = CBool(scoutput(0).BaseObject)
                        If startupState = False Then runresults = True
                    End If
                End If

                If runresults = True Then
                    bExecuteSilentWait = True
                    isScriptExecuting = True
                    ' currentRunningScript and isScriptExecuting label this execution, so a
                    ' failure can be reported against the startup script of this plugin.
                    currentRunningScript = "Startup Script Error [" & TryCast(AdvTreeObject.Tag, SystemExplorerProperties).Name & "]"
                    _mainapp.ExecuteSilentWait(startupscript)
                    While bExecuteSilentWait = True
                        Application.DoEvents()
                    End While

                    ' Pumps messages twice more, 100 ms apart, about 200 ms in all, after the wait
                    ' flag clears and before the variable is read again.
                    For i As Integer = 1 To 2
                        Application.DoEvents()
                        Thread.Sleep(100)
                    Next i
                End If

                bExecuteSilentWait = True
                ' Re-reads the variable after the startup script. Its value now decides whether
                ' folder scripts run; if it is absent, a warning is shown and nothing is loaded
                ' this time.
                scoutput = _mainapp.ExecuteSilentWait("(Get-Variable -Name PSPSystemExplorerError).value")
                While bExecuteSilentWait = True
                    Application.DoEvents()
                End While

                If scoutput Is Nothing Then
                    MessageBoxEx.Show(Me, "Startup script did not execute correctly", "Startup Script", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Marks the startup script to be tried again on a later refresh.
                    _runscriptfirsttime = True
                ElseIf scoutput(0) Is Nothing Then
                    MessageBoxEx.Show(Me, "Startup script did not execute correctly", "Startup Script", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    _runscriptfirsttime = True
                Else
                    runscripts = CBool(scoutput(0).BaseObject)
                End If
            End If

            If runscripts = True Then
                ' Only expanded top-level nodes are refreshed; their own static children are
                ' refreshed first through ProcessNodes.
                For t As Integer = 0 To AdvTreeObject.Nodes.Count - 1
                    Try
                        If AdvTreeObject.Nodes(t).Expanded = True Then
                            AdvTreeObject.SelectedNode = AdvTreeObject.Nodes(t)
                            ProcessNodes(AdvTreeObject.Nodes(t))
                            Dim SNP As SystemNodeProperties = TryCast(AdvTreeObject.Nodes(t).Tag, SystemNodeProperties)
                            If Not SNP Is Nothing Then
                                RaiseEvent eUpdateStatus("Getting " & AdvTreeObject.Nodes(t).FullPath & " objects...")
                                ' Removes the previous dynamic children, walking backwards so
                                ' removals do not shift the indexes still to be visited.
                                For r As Integer = AdvTreeObject.Nodes(t).Nodes.Count - 1 To 0 Step -1
                                    Dim n As Node = AdvTreeObject.Nodes(t).Nodes(r)
                                    If TryCast(n.Tag, SystemNodeProperties)._Type.ToLower.Contains("dynamic") = True Then
                                        n.Remove()
                                    End If
                                Next
                                ' Counts the children that survived the removal, so the number of
                                ' new nodes can be worked out later for the partial sort.
                                Dim preNodeCount As Integer = AdvTreeObject.Nodes(t).Nodes.Count
                                ' A hidden PropertyGrid is reused for every returned object, so
                                ' GetAllGridEntries can list that object's properties by label.
                                Dim tempgrid As New PropertyGrid
                                Try
                                    If Not SNP._currentscript.Trim = "" Then
                                        bExecuteSilentWait = True
                                        isScriptExecuting = True
                                        currentRunningScript = "Folder Script Error [" & AdvTreeObject.Nodes(t).FullPath & "]"
                                        ' A Property containing "useapi" runs the script as
                                        ' written and collects no output. Otherwise the result is
                                        ' stored in $pstempobject and fetched in a second call.
                                        If SNP.Property.ToLower.Contains("useapi") Then
                                            _mainapp.ExecuteSilentWait(SNP._currentscript)
                                        Else
                                            _mainapp.ExecuteSilentWait("$pstempobject = " & SNP._currentscript)
                                        End If

                                        While bExecuteSilentWait = True
                                            Application.DoEvents()
                                        End While

                                        For i As Integer = 1 To 2
                                            Application.DoEvents()
                                            Thread.Sleep(100)
                                        Next i

                                        Dim psoutput As Collection(Of PSObject)

                                        If SNP.Property.ToLower.Contains("useapi") Then
                                            psoutput = Nothing
                                        Else
                                            bExecuteSilentWait = True
                                            psoutput = _mainapp.ExecuteSilentWait("(Get-Variable -Name pstempobject).value")
                                            While bExecuteSilentWait = True
                                                Application.DoEvents()
                                            End While
                                        End If
                                        ' No output is expected in "useapi" mode, so the warning
                                        ' about a missing object collection appears only for
                                        ' ordinary scripts.
                                        If psoutput Is Nothing Then
                                            If Not SNP.Property.ToLower.Contains("useapi") Then
                                                MessageBoxEx.Show(Me, "A PowerShell object collection was not returned by the folder script. Please modify the folder script using the Plugin Configuration. See examples in My Computer plugin to help guide you." & vbCrLf & "Script :" & vbCrLf & SNP.Script, "Script", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            End If
                                        Else
                                            For Each item As PSObject In psoutput
                                                tempgrid.SelectedObject = item
                                                ' fields is Nothing when the grid entries cannot be
                                                ' read; that object is skipped and no node is added
                                                ' for it.
                                                Dim fields As GridItemCollection = GetAllGridEntries(tempgrid)
                                                If Not fields Is Nothing Then
                                                    ' An empty Property labels the node with the
                                                    ' object's ToString text; otherwise the node shows
                                                    ' one property's value.
                                                    If SNP.Property = "" Then
                                                        'add nodes based on the object .ToString return value.
                                                        Dim newNode As New Node
                                                        newNode.CheckBoxVisible = True
                                                        newNode.CheckBoxThreeState = False

                                                        If SNP.Image Is Nothing Then
                                                            ' Image index 1 is used whenever the folder defines
                                                            ' no image of its own.
                                                            newNode.ImageIndex = 1
                                                        Else
                                                            newNode.Image = SNP.Image
                                                        End If
                                                        newNode.Text = item.ToString
                                                        ' The new node keeps the original PSObject and the
                                                        ' parent's Key in a "Dynamic" SystemNodeProperties,
                                                        ' so the next refresh removes it again.
                                                        newNode.Tag = New SystemNodeProperties("Dynamic", item.ToString, item, SNP.Key)
                                                        ' New children start with the same check state as
                                                        ' their folder.
                                                        newNode.Checked = AdvTreeObject.Nodes(t).Checked
                                                        ' New nodes are inserted at index 0, so after the
                                                        ' loop they occupy the front of the child list,
                                                        ' ahead of the surviving static children.
                                                        AdvTreeObject.Nodes(t).Nodes.Insert(0, newNode)
                                                    Else
                                                        'property lookup
                                                        Dim newNode As New Node
                                                        newNode.CheckBoxVisible = True
                                                        newNode.CheckBoxThreeState = False
                                                        If SNP.Image Is Nothing Then
                                                            newNode.ImageIndex = 1
                                                        Else
                                                            newNode.Image = SNP.Image
                                                        End If
                                                        Dim pvalue As String = ""
                                                        Try
                                                            ' Compares labels case-insensitively after removing
                                                            ' square brackets from Property, so "[Name]" matches
                                                            ' a grid label "name". When no label matches, the
                                                            ' index reaches fields.Count, which is past the end;
                                                            ' the resulting exception brings up the
                                                            ' missing-property message, and Exit For stops
                                                            ' processing the rest of the objects.
                                                            For x As Integer = 0 To fields.Count
                                                                If SNP.Property.Replace("[", "").Replace("]", "").ToLower.Trim = fields(x).Label.ToLower Then
                                                                    pvalue = CStr(fields(x).Value)
                                                                    Exit For
                                                                End If
                                                            Next
                                                        Catch ex As Exception
                                                            MessageBoxEx.Show(Me, "Property " & SNP.Property & " is missing from results when '" & AdvTreeObject.Nodes(t).Text & "' script was run.", "Plugin Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                            Exit For
                                                        End Try
                                                        newNode.Text = pvalue
                                                        newNode.Tag = New SystemNodeProperties("Dynamic", pvalue, item, SNP.Key)
                                                        newNode.Checked = AdvTreeObject.Nodes(t).Checked
                                                        AdvTreeObject.Nodes(t).Nodes.Insert(0, newNode)
                                                    End If
                                                End If
                                            Next
                                            ' Clears the fetched collection and deletes
                                            ' $pstempobject, so the variable does not carry over
                                            ' to the next folder script.
                                            If Not SNP.Property.ToLower.Contains("useapi") Then
                                                psoutput.Clear()
                                                bExecuteSilentWait = True
                                                _mainapp.ExecuteSilentWait("Remove-Variable -Name pstempobject")
                                                While bExecuteSilentWait = True
                                                    Application.DoEvents()
                                                End While
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' A failing folder script is logged, and the loop still sorts
                                    ' whatever nodes were added and moves on to the next top-level
                                    ' node.
                                    CLog.WriteLog("Error " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                                End Try
                                ' Sorts only the newly inserted block at the front. For example,
                                ' with 3 surviving children and 5 returned objects the count is 8,
                                ' so Sort(0, 5, …) orders the 5 new nodes and leaves the static
                                ' ones unchanged.
                                If (AdvTreeObject.Nodes(t).Nodes.Count - preNodeCount) > 0 Then
                                    AdvTreeObject.Nodes(t).Nodes.Sort(0, (AdvTreeObject.Nodes(t).Nodes.Count - preNodeCount), New SystemNodeSorter())
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                Next
            End If

            RaiseEvent eUpdateStatus("")
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            RaiseEvent eUpdateStatus("")

        End Try
        Me.Cursor = Cursors.Default
        Me.ButtonItemStopBatchRun.Enabled = False
        Me.ButtonItemRun.Enabled = True
        AdvTreeObject.Enabled = True
        Me.DataGridViewXTask.Enabled = True
        Me.ButtonItemConfiguration.Enabled = True
    End Sub
    Private Sub ButtonItemRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemRun.Click
        RefreshTree()
    End Sub

    Private Sub ButtonItemConfiguration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemConfiguration.Click
        EditSystemExplorer()
    End Sub
    ''' <summary>
    ''' Opens the configuration dialog for this plugin's XML file. A node path is passed only when
    ''' the selected node is of a "static" type; dynamic nodes and an empty selection pass an empty
    ''' path.
    ''' </summary>
    Public Sub EditSystemExplorer()
        Try
            Dim SystemExplorerConfigForm As New FormSystemExplorerConfiguration
            SystemExplorerConfigForm.xmlfilename = _curPath
            If AdvTreeObject.SelectedIndex >= 0 Then
                If TryCast(AdvTreeObject.SelectedNode.Tag, SystemNodeProperties)._Type.ToLower().Contains("static") Then
                    SystemExplorerConfigForm.setup(_readOnly, "", AdvTreeObject.SelectedNode.FullPath, _TasksDatabase)
                Else
                    SystemExplorerConfigForm.setup(_readOnly, "", "", _TasksDatabase)
                End If
            Else
                SystemExplorerConfigForm.setup(_readOnly, "", "", _TasksDatabase)
            End If
            ' After OK, the tree is reloaded from _curPath, the task grid is cleared, the startup
            ' script is marked to run again, and the hosting pane is told to update with the new
            ' tree properties.
            If SystemExplorerConfigForm.ShowDialog() = DialogResult.OK Then
                _runscriptfirsttime = True
                GlobalTreeView.DeserializeTreeViewRunSystem(AdvTreeObject, _curPath)
                DataGridViewXTask.Rows.Clear()
                RaiseEvent eUpdatePane(AdvTreeObject.Tag, _curPath)
            End If

        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Public Function GetAllGridEntries(ByVal grid As PropertyGrid) As System.Windows.Forms.GridItemCollection
        Dim ritems As System.Windows.Forms.GridItemCollection = Nothing
        Try
            ' This reads a private field and invokes a non-public method of the Windows Forms
            ' PropertyGrid. If either is missing, the exception is logged and Nothing is returned,
            ' because ritems is never assigned.
            ' Mono's grid has no gridView: there the entries are its root's categories and their
            ' properties, gathered into a collection of the same kind.
            If grid.[GetType]().GetField("gridView", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) Is Nothing Then
                ritems = CType(Activator.CreateInstance(GetType(GridItemCollection), True), GridItemCollection)
                Dim add As Reflection.MethodInfo = GetType(GridItemCollection).GetMethod("Add", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
                ' Only one level is walked: top-level entries are added, and for categories their
                ' direct children are added after them, without going deeper.
                For Each entry As GridItem In CType(grid.[GetType]().GetProperty("RootGridItem", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(grid, Nothing), GridItem).GridItems
                    add.Invoke(ritems, New Object() {entry})
                    If entry.GridItemType = GridItemType.Category Then
                        For Each item As GridItem In entry.GridItems
                            add.Invoke(ritems, New Object() {item})
                        Next
                    End If
                Next
                Return ritems
            End If
            Dim view As Object =
            grid.[GetType]().GetField("gridView", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(grid)
            ' TryCast returns Nothing if the member returns anything other than a
            ' GridItemCollection; the caller then skips that object.
            Return TryCast(view.[GetType]().InvokeMember("GetAllGridEntries", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.InvokeMethod, Nothing,
            view, Nothing), System.Windows.Forms.GridItemCollection)
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        Return ritems

    End Function
    ''' <summary>
    ''' Returns the chosen file path, or an empty string when the dialog is not confirmed with OK.
    ''' The shared OpenFileDialogsScript is reused, so its title and filter are reset on each call.
    ''' </summary>
    Private Function AskForPath(ByVal title As String, Optional ByVal filter As String = "XML Document|*.xml") As String
        Dim ret As String = ""
        With OpenFileDialogsScript
            .Title = title
            .FileName = ""
            .Filter = filter
            .FilterIndex = 0
            Dim r As DialogResult = .ShowDialog
            If r = Windows.Forms.DialogResult.OK Then
                ret = .FileName
            End If
        End With
        Return ret
    End Function

    ''' <summary>
    ''' Parses the first param( … ) block in a PowerShell script into parameter items with name,
    ''' type and default value. An empty collection is returned when there is no "param" text or no
    ''' "(" after it.
    ''' </summary>
    Private Function GetParam(ByVal def As String) As SystemParameterItemCollection
        Dim params As New SystemParameterItemCollection()
        Dim cc As Char
        ' Removes backtick line continuations so that a parameter split across lines is read as
        ' one.
        def = def.Replace("`" & vbCrLf, "")
        Dim m1 As Integer = def.ToLower.IndexOf("param")
        If m1 = -1 Then Return params
        m1 = def.ToLower.IndexOf("(", m1)
        If m1 = -1 Then Return params
        Dim m1str As String = ""
        Dim skip As Boolean = False
        ' Starts at 1 because the opening parenthesis of the param block has already been
        ' consumed. When the matching ")" brings the count to 0, the block is finished.
        Dim pindents As Integer = 1
        Dim fbrace As String = ""
        ' bracecount is the parser's mode: 0 idle, 1 collecting the $variable, 2 collecting the
        ' "=" default, 5 collecting a [type], and 4 once the block has closed. The Select at the
        ' end of the loop appends the current character to the buffer for that mode.
        Dim bracecount As Integer = 0
        Dim variable As String = ""
        Dim defaultString As String = ""
        Dim TypeLine As String = ""

        For i As Integer = m1 + 1 To def.Length - 1
            cc = Nothing
            Try
                cc = def.Substring(i, 1)
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

            ' Inside a quoted string, operators are ignored until the same quote character appears
            ' again. The quoted characters, quote marks included, still reach the bottom Select,
            ' so a quoted default keeps its quotes.
            If skip = True Then
                'skipped code meaning we are looking for the end of a " or '
                If CType(cc, String) = fbrace Then
                    skip = False
                    fbrace = ""
                Else
                    m1str += cc
                End If
            Else
                Select Case cc
                    Case "'"
                        skip = True
                        fbrace = "'"
                    Case """"c
                        skip = True
                        fbrace = """"
                    ' "[" starts type mode only when idle, and is itself appended. The closing "]"
                    ' resets to idle before the append, so TypeLine ends up looking like "[string"
                    ' with no closing bracket.
                    Case "["
                        If bracecount <> 0 Then Exit Select
                        bracecount = 5
                    Case "]"
                        bracecount = 0

                    Case "("
                        pindents += 1
                    Case ")"
                        pindents -= 1
                        ' A ")" that closes an inner parenthesis, such as the one in Parameter(…),
                        ' only lowers the depth.
                        If pindents > 0 Then Exit Select
                        bracecount = 4
                        Dim defaultvalue As String = ""
                        Dim ptype As String = ""
                        Dim charConversion As Boolean = False
                        If TypeLine <> "" Then
                            ' Restores an array suffix: for "[string[]]" the inner "[" is appended
                            ' but both "]" are not, giving "[string[" → "[string[]" → type
                            ' "string[]".
                            If TypeLine.EndsWith("[") Then TypeLine += "]"
                            ' With a Parameter(...) attribute, the type is taken from the text
                            ' after the attribute's last "[". For example,
                            ' "[Parameter(Mandatory=$true)][string]$x" leaves TypeLine
                            ' "[Parameter(Mandatory[string", so the type is "string". Its
                            ' "=$true)" was collected as a default, but the later "$" cleared it
                            ' again.
                            If TypeLine.ToLower.Contains("parameter(") Then charConversion = True
                            If charConversion = False Then
                                ptype = TypeLine.Substring(1)
                                ' Substring(1) removes the leading "=" that was captured when
                                ' default mode started.
                                If defaultString <> "" Then defaultvalue += defaultString.Trim.Substring(1).Trim
                            Else
                                If TypeLine.ToLower.IndexOf("parameter(") > 0 Then
                                    TypeLine = TypeLine.Substring(TypeLine.ToLower.IndexOf("parameter(") + 10)
                                    If TypeLine.Contains("[") Then
                                        ptype = TypeLine.Substring(TypeLine.IndexOf("[") + 1)
                                    Else
                                        ptype = ""
                                    End If

                                Else
                                    ptype = TypeLine.Substring(1)
                                End If

                                If defaultString <> "" Then defaultvalue += defaultString.Trim.Substring(1).Trim
                            End If

                        Else
                            If defaultString <> "" Then defaultvalue += defaultString.Trim.Substring(1).Trim
                        End If
                        Try
                            If variable <> "" Then
                                Dim punit As String = variable.Substring(1).Trim
                                ' Strips the ${…} form, so "${my var}" becomes "my var".
                                ' Substring(1) already removed the "$".
                                If punit.StartsWith("{") Then punit = punit.Substring(1, punit.LastIndexOf("}") - 1)

                                Dim pitem As New SystemParameterItem
                                pitem.sParameter = punit
                                pitem.sType = ptype
                                pitem.sDefault = defaultvalue
                                params.Add(pitem)
                                variable = ""
                                defaultString = ""
                                TypeLine = ""
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try

                        m1str = ""
                        defaultString = ""
                        TypeLine = ""
                        ' The closing parenthesis records the last parameter and ends the scan.
                        ' Anything after the param block is never read.
                        Exit For
                    ' A comma ends one parameter and records it in the same way, then returns to
                    ' idle for the next one.
                    Case ","
                        Dim defaultvalue As String = ""
                        Dim ptype As String = ""
                        Dim charConversion As Boolean = False
                        If TypeLine <> "" Then
                            If TypeLine.EndsWith("[") Then TypeLine += "]"
                            If TypeLine.ToLower.Contains("parameter(") Then charConversion = True
                            If charConversion = False Then
                                ptype = TypeLine.Substring(1)
                                If defaultString <> "" Then defaultvalue += defaultString.Trim.Substring(1).Trim
                            Else
                                If TypeLine.ToLower.IndexOf("parameter(") > 0 Then
                                    TypeLine = TypeLine.Substring(TypeLine.ToLower.IndexOf("parameter(") + 10)
                                    If TypeLine.Contains("[") Then
                                        ptype = TypeLine.Substring(TypeLine.IndexOf("[") + 1)
                                    Else
                                        ptype = ""
                                    End If
                                Else
                                    ptype = TypeLine.Substring(1)
                                End If
                                If defaultString <> "" Then defaultvalue += defaultString.Trim.Substring(1).Trim
                            End If

                        Else
                            If defaultString <> "" Then defaultvalue += defaultString.Trim.Substring(1).Trim
                        End If
                        Try
                            If variable <> "" Then
                                Dim punit As String = variable.Substring(1)
                                If punit.StartsWith("{") Then punit = punit.Substring(1, punit.LastIndexOf("}") - 1)

                                Dim pitem As New SystemParameterItem
                                pitem.sParameter = punit
                                pitem.sType = ptype
                                pitem.sDefault = defaultvalue
                                params.Add(pitem)
                                variable = ""
                                defaultString = ""
                                TypeLine = ""
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try

                        m1str = ""
                        defaultString = ""
                        TypeLine = ""
                        bracecount = 0
                    Case "$"
                        ' "$" starts a variable only when idle, so a "$" inside a type or default
                        ' text stays part of that text. Starting a variable also discards any
                        ' default text collected by an earlier attribute.
                        If bracecount <> 0 Then Exit Select
                        bracecount = 1
                        defaultString = ""
                    ' "=" always switches to default mode, including inside attribute text.
                    Case "="
                        defaultString = ""
                        bracecount = 2

                End Select
            End If

            Select Case bracecount
                Case 1
                    variable += cc
                Case 2
                    defaultString += cc
                Case 5
                    TypeLine += cc
            End Select

        Next

        Return params
    End Function
    ''' <summary>
    ''' Builds parameter items from a string where "|Z|" separates records and "|X|" separates the
    ''' fields name, type, default and property, in that order. For example, "a|X|string|X||X|p|Z|"
    ''' yields one item named "a" with type "string", an empty default and property "p". A record
    ''' with fewer than four fields throws, and nothing here catches it.
    ''' </summary>
    Private Function ParseProperty(ByVal paramstring As String) As SystemParameterItemCollection
        Dim sParameterItems As New SystemParameterItemCollection
        Dim sReturn As String = paramstring
        ' RemoveEmptyEntries ignores a trailing "|Z|". Fields use None, so an empty default stays
        ' in its position.
        For Each command As String In sReturn.Split(New String() {"|Z|"}, StringSplitOptions.RemoveEmptyEntries)
            Dim p As New SystemParameterItem
            p.sParameter = command.Split(New String() {"|X|"}, StringSplitOptions.None)(0)
            p.sType = command.Split(New String() {"|X|"}, StringSplitOptions.None)(1)
            p.sDefault = command.Split(New String() {"|X|"}, StringSplitOptions.None)(2)
            p.sProperty = command.Split(New String() {"|X|"}, StringSplitOptions.None)(3)
            sParameterItems.Add(p)
        Next
        Return sParameterItems
    End Function


    ''' <summary>
    ''' Handles the add-current-script menu item by opening the script editor through
    ''' AddScriptEditor.
    ''' </summary>
    Private Sub CurrentScriptToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddCurrentScriptToolStripMenuItemToolStripMenuItem.Click
        AddScriptEditor()
    End Sub


End Class
