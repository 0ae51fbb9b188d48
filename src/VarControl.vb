' Shows the variables of a PowerShell session, or the objects of the last pipeline, in a property
' grid, and marks each variable as new, changed, unchanged or system between refreshes. The host
' passes variable collections to SetVarList or RefreshInfo. RefreshInfo compares each variable
' with a name-to-value snapshot taken on the previous automatic refresh, records a status for it
' in varmonitor, and re-adds only the marked ones to the grid. SetSystemVars must run before the
' first variable refresh so built-in names can be placed in the System category. A flag on
' PlusHost.main picks between the two views; toolbar buttons flip it, filter names by regular
' expression and toggle category display.
Imports System.Windows.Forms
Imports System.Linq
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports PSP.Components
Imports PSP.NativeAPI

Class VarControl

#Region "Constructor"
    ''' <summary>
    ''' InitializeComponent creates the child controls that every other member uses (PsObjectGrid1,
    ''' the toolbar and the filter box), so it must run before any of them is touched.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
#End Region


#Region "Gloabal Variables/Properties"

#Region "Events Declarations..."
    ''' <summary>
    ''' Event is raised when you single click on a variable
    ''' </summary>
    ''' <param name="info"></param>
    ''' <remarks></remarks>
    Public Event onItemClick(ByVal info As Object)

    ''' <summary>
    ''' Event is raised when you doubleClick on a variable
    ''' </summary>
    ''' <param name="info"></param>
    ''' <remarks></remarks>
    Public Event onItemDblClick(ByVal info As GridItem)

    ''' <summary>
    ''' Event is raised when the mode tab expansion is turned on/off
    ''' </summary>
    ''' <param name="setting"></param>
    ''' <remarks></remarks>
    Public Event onTabExpansionChanged(ByVal setting As Boolean)

    ''' <summary>
    ''' Event is raised when the default Tab handler is turned on/off?
    ''' </summary>
    ''' <param name="defaultmenu"></param>
    ''' <remarks></remarks>
    Public Event onTabMenuChanged(ByVal defaultmenu As Boolean)
#End Region

    ''' <summary>
    ''' Last seen Enabled value from the Config table of the dstabexpansion variable.
    ''' onTabExpansionChanged is raised only when a refresh reads a different value.
    ''' </summary>
    Public _mowCurrentSetting As Boolean
    ''' <summary>
    ''' True when the DefaultHandler row of that Config table reads "default" in any case. A change
    ''' raises onTabMenuChanged unless SkipNextIntellisenseEvent armed a skip.
    ''' </summary>
    Public _mowCurrentHandler As Boolean
    ''' <summary>
    ''' True while the grid holds pipeline items. The next variable redraw clears the grid first and
    ''' resets this flag.
    ''' </summary>
    Public _isPipelineContent As Boolean

    ''' <summary>
    ''' Pipeline objects behind the virtual list items, taken from PlusHost.main._pipeline in
    ''' pipeline mode.
    ''' </summary>
    Private ListVar As Collection(Of PSObject)
    ''' <summary>
    ''' Status of each variable name for the current refresh: "New", "Changed" or "Unchanged". It is
    ''' cleared at the start of every variable refresh, and for a repeated name only the first
    ''' status is kept.
    ''' </summary>
    Dim varmonitor As New SortedList(Of String, String)
    ''' <summary>
    ''' Baseline snapshot of name to value from the last automatic refresh; current values are
    ''' compared with it. An empty baseline makes every variable count as changed.
    ''' </summary>
    Dim varchanger As New SortedList(Of String, Object)
    ''' <summary>
    ''' The baseline before the current one. A forced refresh assigns it to varchanger so both
    ''' refresh paths compare against the same baseline; after that assignment both fields refer to
    ''' the same list.
    ''' </summary>
    Dim varchangercopy As New SortedList(Of String, Object)
    ''' <summary>
    ''' Lowercased names of built-in variables, filled by SetSystemVars; it stays Nothing until that
    ''' is called.
    ''' </summary>
    Dim systemvars As SortedList(Of String, String) = Nothing
    ''' <summary>
    ''' Last variable collection received, reused by the parameterless RefreshInfo and by the
    ''' toolbar handlers.
    ''' </summary>
    Dim _result As Collection(Of PSObject)
    ''' <summary>
    ''' When set, the next detected change of the default-handler setting updates state silently
    ''' instead of raising onTabMenuChanged.
    ''' </summary>
    Dim _skipnextchange As Boolean = False
    Dim currentSelection As String = ""
#End Region


#Region "Common Functions needed by outside world..."

    ''' <summary>
    ''' Builds a lookup of lowercased variable names from result. Only the keys matter, since every
    ''' value is an empty string. A name repeated in any letter case is added once, and each call
    ''' replaces the previous set.
    ''' </summary>
    Public Overloads Sub SetSystemVars(ByVal result As Collection(Of PSObject))
        systemvars = New SortedList(Of String, String)
        For Each obj As PSObject In result
            If Not systemvars.ContainsKey(obj.Members("Name").Value.ToString().ToLower()) Then
                systemvars.Add(obj.Members("Name").Value.ToString().ToLower(), "")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sends message 11 with False to this control's own window handle. It is paired with EndUpdate
    ''' around bulk grid changes so the control repaints once, at the end.
    ''' </summary>
    Public Overloads Sub BeginUpdate()
        Native.SendMessage(Handle, 11, False, 0)
    End Sub


    Public Overloads Sub EndUpdate()
        ' Sends the same message with True, then invalidates this control and all its children so
        ' the batched changes are painted.
        Native.SendMessage(Handle, 11, True, 0)
        Invalidate(True)
    End Sub

    ''' <summary>
    ''' Supplies list view items on demand from ListVar. In pipeline mode the columns are a display
    ''' name, the short type name of the base object and its full type name. In variable mode they
    ''' are "$" plus the name, a text form of the value, and the description, which is also the
    ''' tooltip.
    ''' </summary>
    Private Sub ListView1_RetrieveVirtualItem(ByVal sender As Object, _
                                              ByVal e As RetrieveVirtualItemEventArgs)
        ' Provide data for the item's at the given index.
        Dim outputinfo As New ListViewItem
        ' An index beyond the collection's count gets a placeholder row with the no-data message
        ' instead of a read from ListVar.
        If ListVar.Count < e.ItemIndex Then
            outputinfo.Text = My.Resources.Messages.TxtNoData
            outputinfo.SubItems.Add("(Nothing)")  'type
            outputinfo.SubItems.Add("") 'value
            e.Item = outputinfo
        Else
            Dim obj As PSObject = ListVar(e.ItemIndex)
            ' Null entries in the pipeline list show the no-pipeline-data message.
            If obj Is Nothing Then
                outputinfo.Text = My.Resources.Messages.TxtNoPipelineData
                outputinfo.SubItems.Add("(Nothing)")  'type
                outputinfo.SubItems.Add("") 'value
                e.Item = outputinfo
            Else
                If PlusHost.main._showPipelineContent Then
                    ' The display name falls back in order: the value of a Name member, then the
                    ' base object itself when it is a string, then the object's ToString. A Name
                    ' member whose value can't be read shows as unnamed.
                    If Not obj.Members("Name") Is Nothing Then
                        Try
                            outputinfo.Text = obj.Members("Name").Value
                        Catch ex As Exception
                            outputinfo.Text = My.Resources.Messages.TxtUnnamed
                        End Try
                    ElseIf TypeOf obj.BaseObject Is String Then
                        outputinfo.Text = CType(obj.BaseObject, String)
                    Else
                        outputinfo.Text = obj.ToString
                    End If
                    outputinfo.SubItems.Add(obj.BaseObject.GetType.Name.ToString)
                    outputinfo.SubItems.Add(obj.BaseObject.GetType.FullName.ToString)
                Else
                    outputinfo.Text = "$" & obj.Members("Name").Value
                    ' The image index is looked up by name in varmonitor. An empty map, a missing
                    ' name or a failed conversion all leave the row without an image (-1).
                    If varmonitor.Count = 0 Then
                        outputinfo.ImageIndex = -1
                    Else
                        Try
                            outputinfo.ImageIndex = varmonitor(obj.Members("Name").Value)
                        Catch ex As Exception
                            outputinfo.ImageIndex = -1
                        End Try
                    End If
                    ' Value column: "(Nothing)" for a null value, "(PSObject)" for a nested
                    ' PSObject, otherwise the value's ToString, or "(Object)" when ToString
                    ' throws.
                    If obj.Members("Value").Value Is Nothing Then
                        outputinfo.SubItems.Add("(Nothing)")  'type
                    Else
                        Try
                            If TypeOf obj.Members("Value").Value Is PSObject Then
                                outputinfo.SubItems.Add("(PSObject)")
                            Else
                                outputinfo.SubItems.Add(obj.Members("Value").Value.ToString)
                            End If
                        Catch ex As Exception
                            outputinfo.SubItems.Add("(Object)")
                        End Try
                    End If
                    outputinfo.SubItems.Add(obj.Members("Description").Value.ToString)
                    outputinfo.ToolTipText = obj.Members("Description").Value.ToString
                End If
                e.Item = outputinfo
                obj = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' Arms _skipnextchange. The next refresh that sees the default-handler setting change then
    ''' updates _mowCurrentHandler without raising onTabMenuChanged. The flag stays armed until such
    ''' a change is actually seen.
    ''' </summary>
    Friend Sub SkipNextIntellisenseEvent()
        _skipnextchange = True
    End Sub

    ''' <summary>
    ''' Only stores the collection. Nothing is drawn until RefreshInfo runs.
    ''' </summary>
    Sub SetVarList(ByVal result As Collection(Of PSObject))
        _result = result
    End Sub

    ''' <summary>
    ''' Forced refresh of the stored collection. needsUpdate True always redraws, and it reuses the
    ''' previous baseline instead of taking a new snapshot.
    ''' </summary>
    Sub RefreshInfo()
        RefreshInfo(_result, True)
    End Sub


    ''' <summary>
    ''' Automatic refresh. needsUpdate False redraws the grid only if something changed, and
    ''' afterwards the current values become the new baseline. result is passed ByRef but is never
    ''' reassigned.
    ''' </summary>
    Sub RefreshInfo(ByRef result As Collection(Of PSObject))
        RefreshInfo(result, False)
    End Sub

    ''' <summary>
    ''' Returns True for Int16, Int32, Int64, Guid, Boolean, String and Double, whose ToString text
    ''' is compared with the baseline. Null values reach here as the String "(Nothing)", so they are
    ''' compared by text too. Any other type makes a known variable count as changed on every
    ''' refresh.
    ''' </summary>
    Private Function useRealType(ByVal obj As Object) As Boolean
        If TypeOf obj Is Int16 Then
            Return True
        ElseIf TypeOf obj Is Int32 Then
            Return True
        ElseIf TypeOf obj Is Int64 Then
            Return True
        ElseIf TypeOf obj Is Guid Then
            Return True
        ElseIf TypeOf obj Is Boolean Then
            Return True
        ElseIf TypeOf obj Is String Then
            Return True
        ElseIf TypeOf obj Is Double Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Serializes RefreshInfo so overlapping calls cannot interleave their grid and baseline
    ''' updates.
    ''' </summary>
    Private locker As Object = New Object

    ''' <summary>
    ''' PlusHost.main._showPipelineContent chooses the path. The pipeline path rebuilds the grid
    ''' from the host's pipeline, with every object in the "Pipeline" category. The variable path
    ''' classifies each variable, removes names that are gone, re-adds collected items when
    ''' needsUpdate is set (by the caller, or by any change or removal), and then clears the host's
    ''' dirty flag. Errors at each step are logged to CLog and processing continues.
    ''' </summary>
    Sub RefreshInfo(ByRef result As Collection(Of PSObject), ByVal needsUpdate As Boolean)
        SyncLock locker
            Try
                If PlusHost.main._showPipelineContent Then
                    ' With a pipeline, each non-null object is added under "Pipeline" using the
                    ' same name fallback as the virtual list. A failure on one object is logged
                    ' and the rest still load.
                    If Not PlusHost.main._pipeline Is Nothing Then
                        _isPipelineContent = True
                        ListVar = PlusHost.main._pipeline
                        Me.Cursor = Cursors.WaitCursor
                        Try
                            BeginUpdate()
                            SuspendLayout()
                            PsObjectGrid1.GetGrid.SuspendLayout()
                            PsObjectGrid1.SuspendLayout()
                            PsObjectGrid1.ClearAll()
                            For Each obj As PSObject In ListVar

                                Try
                                    If Not obj Is Nothing Then
                                        Dim name As String = ""
                                        If Not obj.Members("Name") Is Nothing Then
                                            Try
                                                name = CType(obj.Members("Name").Value, String)
                                            Catch ex As Exception
                                                name = My.Resources.Messages.TxtUnnamed
                                            End Try
                                        ElseIf TypeOf obj.BaseObject Is String Then
                                            name = CType(obj.BaseObject, String)
                                        Else
                                            name = obj.ToString
                                        End If
                                        PsObjectGrid1.AddKeyValuePair(New KeyValuePair(name, obj, "Pipeline"))
                                    End If
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                                End Try
                            Next
                            PsObjectGrid1.UpdateView()
                            PsObjectGrid1.ResumeLayout()
                            PsObjectGrid1.GetGrid.ResumeLayout()
                            ResumeLayout()
                            EndUpdate()

                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                        Cursor = Cursors.Default
                    Else
                        ' Without a pipeline the grid is only emptied, but it is still flagged as
                        ' pipeline content so the next variable redraw starts clean.
                        _isPipelineContent = True
                        Me.Cursor = Cursors.WaitCursor
                        Try
                            BeginUpdate()
                            SuspendLayout()

                            PsObjectGrid1.GetGrid.SuspendLayout()
                            PsObjectGrid1.SuspendLayout()

                            PsObjectGrid1.ClearAll()


                            PsObjectGrid1.ResumeLayout()
                            PsObjectGrid1.GetGrid.ResumeLayout()
                            ResumeLayout()
                            EndUpdate()
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                    End If
                Else
                    Me.Cursor = Cursors.WaitCursor
                    Dim grabdata As Boolean = False
                    ' A forced refresh sets grabdata, so no new snapshot is taken below, and it
                    ' reuses the older baseline when one exists. Trace: automatic refresh 2
                    ' compares with S1, then stores S1 in varchangercopy and S2 in varchanger. A
                    ' forced refresh after that compares with S1 again and reproduces the marks of
                    ' refresh 2.
                    If needsUpdate Then
                        grabdata = True
                        If varchangercopy.Count > 0 Then
                            varchanger = varchangercopy
                        End If
                    End If
                    _result = result
                    Dim collect As New System.Collections.ObjectModel.Collection(Of PSObject)
                    ' Names seen in this pass, wrapped in semicolons like ";a;b;", so the removal
                    ' step can match a whole name with a substring search.
                    Dim listnames As String = ";" 'to delete entries
                    varmonitor.Clear()
                    Dim reg As String = inpRegEx.Text
                    ' With a filter, the grid and the baseline are emptied. Every matching
                    ' variable then counts as changed and is re-added, and non-matching ones are
                    ' not shown.
                    If reg <> "" Then
                        PsObjectGrid1.ClearAll()
                        varchanger.Clear()
                    End If

                    Try

                        ' A null collection ends the refresh before anything is compared or drawn.
                        ' The cursor is reset here because this exit skips the reset at the end.
                        If result Is Nothing Then
                            Cursor = Cursors.Default
                            Exit Sub
                        End If
                        For Each info In result
                            Try
                                Dim x As PSObject
                                Try
                                    x = CType(info, PSObject)
                                Catch ex As Exception
                                    x = CType(info, PSObject)
                                End Try
                                ' as_s holds the value to compare: the Value member, or
                                ' "(Nothing)" when that is null.
                                Dim as_s As Object = "(Nothing)"
                                If (TypeOf (x) Is PSObject) Then
                                    If x.Members("Value").Value Is Nothing Then
                                        as_s = "(Nothing)"
                                    Else
                                        as_s = x.Members("Value").Value
                                    End If
                                Else
                                    Try
                                        as_s = x.ToString
                                    Catch ex As Exception
                                        as_s = "(Unknown)"
                                    End Try
                                End If

                                Dim checkname As String = x.Members("Name").Value
                                ' Every name is recorded, filtered or not, so the removal step
                                ' below keeps it in the grid.
                                listnames &= checkname & ";"

                                ' A variable named dstabexpansion (any case) holds a settings
                                ' table. Its Enabled and DefaultHandler rows are read from column
                                ' index 2, and changes are announced through events. A missing
                                ' table or row throws and is only logged.
                                If checkname.ToLower = "dstabexpansion" Then
                                    Try
                                        Dim custstabobj As PSObject = x.Members("Value").Value
                                        Dim row As DataRow = custstabobj.BaseObject.Tables("Config").Select("Name='Enabled'")(0)
                                        If _mowCurrentSetting <> row(2).ToString Then
                                            _mowCurrentSetting = CType(row(2).ToString, Boolean)
                                            RaiseEvent onTabExpansionChanged(_mowCurrentSetting)
                                        End If
                                        row = custstabobj.BaseObject.Tables("Config").Select("Name='DefaultHandler'")(0)
                                        ' The handler counts as default only when the text is
                                        ' "default", in any case.
                                        Dim default_handler As Boolean = (row(2).ToString.ToLower = "default")
                                        If _mowCurrentHandler <> default_handler Then
                                            _mowCurrentHandler = default_handler
                                            If _skipnextchange = True Then
                                                _skipnextchange = False
                                            Else
                                                RaiseEvent onTabMenuChanged(default_handler)
                                            End If
                                        End If

                                    Catch ex As Exception
                                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                                    End Try
                                End If


                                ' Variables named pipeline (any case) are never classified or
                                ' shown.
                                If checkname.ToLower <> "pipeline" Then
                                    ' Empty baseline (first refresh, or a filter is set): every
                                    ' variable is marked "Changed" and collected if it matches the
                                    ' filter.
                                    If varchanger.Count = 0 Then
                                        If Not varmonitor.ContainsKey(checkname) Then
                                            varmonitor.Add(checkname, "Changed")
                                        End If
                                        needsUpdate = True
                                        If reg = "" Then
                                            collect.Add(x)
                                        ElseIf System.Text.RegularExpressions.Regex.IsMatch(checkname, reg, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                                            collect.Add(x)
                                        End If
                                    Else
                                        If varchanger.ContainsKey(checkname) Then
                                            ' Values outside the useRealType types can't be
                                            ' compared by text, so a known name holding one is
                                            ' always treated as changed.
                                            If Not useRealType(as_s) Then
                                                If Not varmonitor.ContainsKey(checkname) Then
                                                    varmonitor.Add(checkname, "Changed")
                                                End If
                                                needsUpdate = True
                                                If reg = "" Then
                                                    collect.Add(x)
                                                ElseIf System.Text.RegularExpressions.Regex.IsMatch(checkname, reg, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                                                    collect.Add(x)
                                                End If
                                            Else
                                                ' Values are compared by ToString text. For example,
                                                ' baseline 5 and current 6 give "5" <> "6", so the
                                                ' variable is Changed. Equal text falls through to
                                                ' the grid check.
                                                If varchanger(checkname).ToString <> as_s.ToString Then
                                                    If Not varmonitor.ContainsKey(checkname) Then
                                                        varmonitor.Add(checkname, "Changed")
                                                    End If
                                                    needsUpdate = True

                                                    If reg = "" Then
                                                        collect.Add(x)
                                                    ElseIf System.Text.RegularExpressions.Regex.IsMatch(checkname, reg, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                                                        collect.Add(x)
                                                    End If
                                                Else
                                                    Dim y As KeyValuePair
                                                    ' An unchanged value still shown under "New" is
                                                    ' marked Changed so it is re-added and leaves that
                                                    ' category. Otherwise it is marked Unchanged and not
                                                    ' collected, so its grid row stays as it is.
                                                    y = PsObjectGrid1.FindKeyValuePair(checkname)
                                                    If Not y Is Nothing Then
                                                        If y.Category = "New" Then
                                                            If Not varmonitor.ContainsKey(checkname) Then
                                                                varmonitor.Add(checkname, "Changed")
                                                            End If
                                                            needsUpdate = True
                                                            If reg = "" Then
                                                                collect.Add(x)
                                                            ElseIf System.Text.RegularExpressions.Regex.IsMatch(checkname, reg, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                                                                collect.Add(x)
                                                            End If
                                                        Else
                                                            If Not varmonitor.ContainsKey(checkname) Then
                                                                varmonitor.Add(checkname, "Unchanged")
                                                            End If
                                                        End If
                                                    Else
                                                        If Not varmonitor.ContainsKey(checkname) Then
                                                            varmonitor.Add(checkname, "Unchanged")
                                                        End If
                                                    End If
                                                End If

                                            End If
                                        Else
                                            ' A name absent from the baseline is marked "New".
                                            If Not varmonitor.ContainsKey(checkname) Then
                                                varmonitor.Add(checkname, "New")
                                            End If
                                            needsUpdate = True
                                            If reg = "" Then
                                                collect.Add(x)
                                            ElseIf System.Text.RegularExpressions.Regex.IsMatch(checkname, reg, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                                                collect.Add(x)
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                            End Try
                        Next
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                    ' Only an automatic refresh rotates the baselines: the old one moves to
                    ' varchangercopy, and a fresh name-to-value snapshot of result becomes
                    ' varchanger. For a repeated name the first occurrence wins.
                    If grabdata = False Then
                        varchangercopy = varchanger
                        varchanger = New SortedList(Of String, Object)
                        Try


                            For Each info In result
                                Try
                                    Dim as_s As Object = "(Nothing)"
                                    ' Uses the same value rule as the comparison pass, so the
                                    ' snapshot and later comparisons use the same text forms.
                                    If (TypeOf (info) Is PSObject) Then
                                        If info.Members("Value").Value Is Nothing Then
                                            as_s = "(Nothing)"
                                        Else
                                            as_s = info.Members("Value").Value
                                        End If
                                    Else
                                        Try
                                            as_s = info.ToString
                                        Catch ex As Exception
                                            as_s = "(Unknown)"
                                        End Try
                                    End If

                                    If Not varchanger.ContainsKey(CType(info.Members("Name").Value, String)) Then
                                        varchanger.Add(CType(info.Members("Name").Value, String), as_s)
                                    End If
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                                End Try
                            Next
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                    End If
                    ' Delete  All not found listname units in grid

                    Try
                        ' Walks the grid from the last index down to 0 so removals don't shift
                        ' items not yet visited. Any grid name missing from listnames is removed
                        ' and forces a redraw.
                        For listvalue As Integer = PsObjectGrid1.Count - 1 To 0 Step -1

                            Try
                                If listnames.Contains(";" & PsObjectGrid1.GetKeyValuePairName(listvalue) & ";") = False Then
                                    PsObjectGrid1.RemoveKeyValuePair(PsObjectGrid1.GetKeyValuePairName(listvalue))
                                    needsUpdate = True
                                End If
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                            End Try
                        Next
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                    ' Redraws only when something was new, changed or removed, or when the caller
                    ' forced it.
                    If needsUpdate Then
                        Try
                            SuspendLayout()

                            PsObjectGrid1.GetGrid.SuspendLayout()
                            PsObjectGrid1.SuspendLayout()
                            BeginUpdate()
                            ' When leaving pipeline mode, pipeline items are dropped before
                            ' variables are added.
                            If _isPipelineContent Then
                                _isPipelineContent = False
                                PsObjectGrid1.ClearAll()
                            End If

                            ' On an empty grid every collected item is added directly, with no
                            ' prior removal and no skip check.
                            Dim emptygrid As Boolean = False
                            If PsObjectGrid1.Count = 0 Then emptygrid = True
                            For Each info In collect

                                Try

                                    Dim namo As String = ""
                                    Dim multi As String = "Misc"
                                    Dim valueo As Object = "(Nothing)"
                                    Try
                                        namo = info.Members("Name").Value
                                        valueo = info.Members("Value").Value
                                        ' The category comes from varmonitor. "Misc" stays if a
                                        ' lookup throws, and the error is logged.
                                        multi = varmonitor(namo)
                                    Catch ex As Exception
                                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                                    End Try
                                    ' Built-in names and "profile" go to System whatever their
                                    ' status, and Changed is shown as User. systemvars must
                                    ' already be set by SetSystemVars; otherwise this line throws
                                    ' and the item is logged and skipped.
                                    Dim iscomp As Boolean = systemvars.ContainsKey(namo.ToLower)
                                    If iscomp Or namo.ToLower = "profile" Then
                                        multi = "System"
                                    End If
                                    If multi = "Changed" Then multi = "User"
                                    Dim tmp As KeyValuePair = PsObjectGrid1.FindKeyValuePair(namo)

                                    ' Items in User, New or System are always replaced. Any other
                                    ' category is skipped when the grid already holds the name
                                    ' under that same category.
                                    If multi = "User" Or multi = "New" Or multi = "System" Or emptygrid Then
                                    Else
                                        If Not tmp Is Nothing Then
                                            If tmp.Category = multi Then
                                                Continue For
                                            End If
                                        End If
                                    End If

                                    If info.Members("Name").Value.ToString.ToLower = "pipeline" Then
                                        ' Do nothing
                                    Else
                                        Dim tmpinfoObj As KeyValuePair = New KeyValuePair(info.Members("Name").Value, info.Members("Value").Value, multi)
                                        'check if array and grid has size > 10, then resize to unforce scroll
                                        If TypeOf (tmpinfoObj.Value) Is Array AndAlso CType(tmpinfoObj.Value, Array).Length > 10 Then
                                            ' Array.Resize builds a new array on each call, first
                                            ' cut to 11 elements and then padded with default
                                            ' values back to the original length. For example, 25
                                            ' elements become 11, then 25 again with indexes 11 to
                                            ' 24 empty. The variable's own array object is not
                                            ' modified.
                                            Dim tmpsize As Integer = CType(tmpinfoObj.Value, Array).Length
                                            Array.Resize(tmpinfoObj.Value, 11)
                                            Array.Resize(tmpinfoObj.Value, tmpsize)
                                        End If

                                        ' Any existing row with that name is removed first, so the
                                        ' item moves into its new category instead of appearing
                                        ' twice.
                                        If Not emptygrid Then
                                            PsObjectGrid1.RemoveKeyValuePair(tmpinfoObj.Name)
                                        End If
                                        PsObjectGrid1.AddKeyValuePair(tmpinfoObj)

                                    End If
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                                End Try
                            Next
                            PsObjectGrid1.UpdateView()
                            EndUpdate()
                            PsObjectGrid1.ResumeLayout()
                            PsObjectGrid1.GetGrid.ResumeLayout()
                            ResumeLayout()
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                        ' The host's dirty flag is cleared only after a redraw; a refresh that
                        ' found nothing to draw leaves it as it was.
                        PlusHost.main.isVariablesDirty = False
                    End If
                End If
                Cursor = Cursors.Default
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Switches between pipeline and variable view. The button is disabled during the switch so a
    ''' click can't start a second toggle mid-refresh. Its checked state becomes the global flag.
    ''' The pipeline view hides the filter and its clear button, disables the category buttons and
    ''' shows the label. A forced refresh then redraws the grid in the new mode.
    ''' </summary>
    Private Sub ToggleMode()
        'Change Mode
        ToolStripButton1.Enabled = False 'settings disabled
        ToolStripButton1.Checked = Not ToolStripButton1.Checked
        PlusHost.main._showPipelineContent = ToolStripButton1.Checked
        If ToolStripButton1.Checked Then
            inpRegEx.Visible = False
            ButtonCat.Enabled = False
            ButtonNoCat.Enabled = False
            ButtonItem1.Visible = False
            LabelItem1.Visible = True
            ToolStrip1.Refresh()
        Else
            inpRegEx.Visible = True
            ButtonCat.Enabled = True
            ButtonNoCat.Enabled = True
            ButtonItem1.Visible = True
            LabelItem1.Visible = False
        End If
        RefreshInfo(_result, True)
        ToolStripButton1.Enabled = True 'settings enabled
    End Sub

    ''' <summary>
    ''' A click sets the selection length to the full text length.
    ''' </summary>
    Private Sub inpRegEx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inpRegEx.Click
        inpRegEx.SelectionLength = inpRegEx.Text.Length
    End Sub

    Private Sub inpRegEx_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles inpRegEx.KeyPress

        ' The Enter key (character 13) forces a refresh with the current filter.
        If e.KeyChar = ChrW(13) Then
            RefreshInfo(_result, True)
        End If
    End Sub

    ''' <summary>
    ''' Every edit of the filter enables the clear button only when text is present, and forces a
    ''' refresh so the grid follows the filter as it is typed.
    ''' </summary>
    Private Sub inpRegEx_InputTextChanged(ByVal sender As Object) Handles inpRegEx.InputTextChanged
        ButtonItem1.Enabled = (inpRegEx.Text <> "")
        RefreshInfo(_result, True)
    End Sub

    ''' <summary>
    ''' Forces a refresh of the stored collection.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RefreshInfo(_result, True)
    End Sub

    ''' <summary>
    ''' A click on the mode button runs ToggleMode.
    ''' </summary>
    Private Sub ToolStripButton1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        'Change Mode
        ToggleMode()
    End Sub

    ''' <summary>
    ''' Hides categories and saves the choice to the user setting that is read on load.
    ''' </summary>
    Private Sub ButtonNoCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNoCat.Click
        PsObjectGrid1.ShowCategories = False
        ButtonNoCat.Checked = True
        ButtonCat.Checked = False
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ShowPropCategories, False)
    End Sub

    ''' <summary>
    ''' Shows categories and saves the choice to the same user setting.
    ''' </summary>
    Private Sub ButtonCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCat.Click
        PsObjectGrid1.ShowCategories = True
        ButtonNoCat.Checked = False
        ButtonCat.Checked = True
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ShowPropCategories, True)
    End Sub

    ''' <summary>
    ''' Restores the saved category choice and checks the matching button so the toolbar agrees with
    ''' the grid.
    ''' </summary>
    Private Sub varcontrol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PsObjectGrid1.ShowCategories = False
        Dim setting As Boolean = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ShowPropCategories)
        PsObjectGrid1.ShowCategories = setting
        ButtonCat.Checked = setting
        ButtonNoCat.Checked = Not setting
    End Sub

    ''' <summary>
    ''' Clears the filter and forces a refresh, then disables the clear button because no filter
    ''' remains.
    ''' </summary>
    Private Sub ButtonItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem1.Click
        inpRegEx.Text = ""
        RefreshInfo(_result, True)
        ButtonItem1.Enabled = False
    End Sub

#Region "Drag n Drop inside PowerShell"

    ''' <summary>
    ''' Passes the grid's double-click on to this control's onItemDblClick subscribers.
    ''' </summary>
    Private Sub PsObjectGrid1_onItemDblClick(ByVal item As GridItem) Handles PsObjectGrid1.onItemDblClick
        RaiseEvent onItemDblClick(item)
    End Sub

    ''' <summary>
    ''' Starts a copy drag of a PowerShell expression for the pressed item. Root and category rows
    ''' start no drag.
    ''' </summary>
    Private Sub PsObjectGrid1_onMouseItemDown(ByVal item As System.Windows.Forms.GridItem) Handles PsObjectGrid1.onMouseItemDown

        Select Case item.GridItemType
            Case GridItemType.Root, GridItemType.Category
            Case Else
                Dim currentItem As Object = item
                Dim name As String = ""
                Dim p As String = ""
                ' Climbs the parents and joins their labels with dots until a category or root is
                ' reached. For example, item Length under item Name under a category gives
                ' "Name.Length", and "$Name.Length" is dragged.
                While currentItem IsNot Nothing AndAlso TypeOf (currentItem) Is GridItem
                    Dim g As GridItem = TryCast(currentItem, GridItem)
                    If g Is Nothing OrElse g.GridItemType = GridItemType.Category OrElse g.GridItemType = GridItemType.Root Then
                        Exit While
                    Else
                        name = g.Label & p & name
                        p = "."
                        currentItem = g.Parent
                    End If
                End While

                DoDragDrop("$" & name, DragDropEffects.Copy)
        End Select

    End Sub

#End Region


#End Region




End Class
