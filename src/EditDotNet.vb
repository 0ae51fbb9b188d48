' Hosts a code editor for C# or VB.NET source with live error checking, a reference list and build
' or run commands. The constructor fills the shared project resolver with framework references and
' binds it to a language chosen by mode. Every editor UI update runs CompileCode in check mode,
' which fills both the error list view and _ErrorList and redraws the error indicators. The Run
' and Create Exe buttons go through the same CompileCode with a real output path. The reference
' menu edits the resolver's external references, and each compile reads them again. ShowMenu and
' HideMenu merge the control's ribbon bars into the host ribbon and remove them again, and they
' must be called in that order.
Imports Microsoft.CSharp
Imports ActiproSoftware.SyntaxEditor
Imports System.CodeDom.Compiler

Partial Friend Class EditDotNet
    Inherits PSP.UserControlEditorBase
    ''' <summary>
    ''' Chooses the syntax language, the compiler, the icon and the file extension; project mode
    ''' gets no language and cannot compile.
    ''' </summary>
    Public Enum EditorMode
        csharp
        vbnet
        project
    End Enum

    ''' <summary>
    ''' Shared by the editor (as its language data) and by CompileCode, so references added for
    ''' IntelliSense are also passed to the compiler.
    ''' </summary>
    Friend dotNetProjectResolver As New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver

    Friend languageCSharp As ActiproSoftware.SyntaxEditor.Addons.CSharp.CSharpSyntaxLanguage
    Friend languageVB As ActiproSoftware.SyntaxEditor.Addons.VB.VBSyntaxLanguage
    Private _selectedTab As String
    Private _mode As EditorMode
#Region "Initialize"
    ''' <summary>
    ''' Stays False until Load finishes, so the auto-hide handler does not write settings back while
    ''' the stored value is being applied.
    ''' </summary>
    Private _isLoaded As Boolean = False
    Public Sub New(ByVal parent As Object, ByVal mode As EditorMode)
        MyBase.New()
        Try
            ' _parent must be set before ShowMenu or HideMenu, which reach the host ribbon through
            ' it.
            _parent = parent
            _mode = mode
            Me.InitializeComponent()
            Me.SuspendLayout()

            Me.SyntaxEditorMain.Dock = DockStyle.Fill
            Me.typeMemberDropDownList.BringToFront()
            Me.SyntaxEditorMain.BringToFront()
            ' Error display and the error layer are set up before any compile, because CompileCode
            ' writes into the list and adds indicators on that layer.
            UserControlErrorList1.ErrorOn = True
            Me.AddErrorLayer()

            ' Start the semantic parsing service
            SemanticParserService.Start()
            ' The splash is shown while references load, which can be slow the first time; Refresh
            ' paints it before the blocking calls start.
            Dim cs As New CacheSplash
            cs.Show()
            cs.Refresh()

            ' Set the cache path
            dotNetProjectResolver.CachePath = CType(cGetFolder.GetAppFolder(PSP.PermissionCheck.PermissionChecker.FolderType.Cache), String)

            ' Reference the following common system assemblies
            dotNetProjectResolver.AddExternalReferenceForMSCorLib()
            ' These references take part in both code completion and compilation, because
            ' CompileCode reads this same collection.
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System")
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.Data")
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.Drawing")
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.Windows.Forms")
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.Configuration.Install")
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.Management.Automation")
            ' Only VB mode references Microsoft.VisualBasic, so C# code that uses it fails to
            ' compile unless the user adds it.
            If mode = EditorMode.vbnet Then
                dotNetProjectResolver.AddExternalReferenceForSystemAssembly("Microsoft.VisualBasic")
            End If

            ' Update the references list box
            Me.UpdateReferenceList()

            cs.Dispose()


            ' Project mode matches no case here, so the editor gets no language or resolver and
            ' CompileCode returns Nothing for it.
            Select Case mode
                Case EditorMode.csharp
                    ' Instantiate a C# language
                    languageCSharp = New Addons.CSharp.CSharpSyntaxLanguage

                    ' Specify the language to the editor and initialize with the project resolver
                    Me.SyntaxEditorMain.Document.Language = languageCSharp
                    Me.SyntaxEditorMain.Document.LanguageData = dotNetProjectResolver

                Case EditorMode.vbnet
                    'Instantiates a VB.NET language.
                    languageVB = New Addons.VB.VBSyntaxLanguage
                    ' Specify the language to the editor and initialize with the project resolver
                    Me.SyntaxEditorMain.Document.Language = languageVB
                    Me.SyntaxEditorMain.Document.LanguageData = dotNetProjectResolver

            End Select
            Me.ResumeLayout()
            Me.BarStatus.Show()



        Catch e As Exception
            ' Any failure during setup is only logged and not rethrown, so the control can still
            ' appear in a partly set-up state.
            Dim errString As String = "Error :" + e.Message + vbNewLine + _
            e.Source + vbNewLine + e.StackTrace
            CLog.WriteLog(errString)
        End Try
    End Sub
#End Region
#Region "Exec"
    Friend Overrides Function GetIcon() As System.Drawing.Image
        Dim ret As Image = Nothing
        ' Read-only documents get the locked variant of the icon for the same mode.
        If _readonly Then
            Select Case _mode
                Case EditorMode.csharp
                    ret = My.Resources.document_c_new_locked
                Case EditorMode.vbnet
                    ret = My.Resources.document_vb_new_locked
                Case EditorMode.project
                    ret = My.Resources.document_xml_new_locked
            End Select
        Else
            Select Case _mode
                Case EditorMode.csharp
                    ret = My.Resources.document_c_new
                Case EditorMode.vbnet
                    ret = My.Resources.document_vb_new
                Case EditorMode.project
                    ret = My.Resources.document_xml_new
            End Select
        End If
        Return ret
    End Function
    Public Sub OpenFile(ByVal path As String)

    End Sub


    ''' <summary>
    ''' Guarded by _merged so the ribbon bars are merged at most once per ShowMenu and HideMenu
    ''' pair.
    ''' </summary>
    Public Overrides Sub ShowMenu()
        Me.ActiveControl = Me.GetActiveEditor()
        If (Not _parent Is Nothing) Then
            If Not _merged Then
                _merged = True

                Dim mainRibbon As Object = _parent.GetRibbonControl()
                Me.Start.MergeRibbonBars(mainRibbon)

                ' The editor's Start tab is selected when no tab was saved, or when the saved tab
                ' name ends in ".start"; any other saved tab keeps the host's current selection.
                If GlobalVars.selectedTab Is Nothing Then
                    mainRibbon.SelectedRibbonTabItem = Me.Start.RibbonTabItem
                ElseIf GlobalVars.selectedTab.ToLower.EndsWith(".start") Then
                    mainRibbon.SelectedRibbonTabItem = Me.Start.RibbonTabItem
                End If
                mainRibbon.RecalcLayout()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves the selected tab name to GlobalVars before removing the merged bars, so ShowMenu can
    ''' decide later whether to bring back the Start tab.
    ''' </summary>
    Public Overrides Sub HideMenu()
        If (Not _parent Is Nothing) Then
            If _merged Then
                _merged = False
                Dim mainRibbon As DevComponents.DotNetBar.RibbonControl = _parent.GetRibbonControl()
                If mainRibbon.SelectedRibbonTabItem Is Nothing Then
                    mainRibbon.SelectFirstVisibleRibbonTab()
                Else
                    GlobalVars.selectedTab = mainRibbon.SelectedRibbonTabItem.Name
                End If
                _selectedTab = mainRibbon.SelectedRibbonTabItem.Name
                Me.Start.RemoveMergedRibbonBars(mainRibbon)
                ' Removing the merged bars can leave no tab selected, so the first visible one is
                ' selected again.
                If mainRibbon.SelectedRibbonTabItem Is Nothing Then
                    mainRibbon.SelectFirstVisibleRibbonTab()
                End If
            End If
        End If
    End Sub
    Private Function GetActiveEditor() As SyntaxEditor
        Try
            Dim ret As SyntaxEditor
            ret = Me.SyntaxEditorMain

            Return ret
        Catch ex As Exception
            Dim errString As String = "Error :" + ex.Message + vbNewLine + _
            ex.Source + vbNewLine + ex.StackTrace
            CLog.WriteLog(errString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' An empty path compiles in memory; check mode then builds a library, and non-check mode
    ''' builds an executable. A non-empty path writes that file, and it is an executable only when
    ''' the path ends in ".exe" (case-insensitive), so "x.dll" gives a library. The assembly is
    ''' returned only when results.Errors is empty, and warnings count as entries there, so one
    ''' warning also gives Nothing.
    ''' </summary>
    Private Function CompileCode(ByVal path As String, ByVal mode As EditorMode, ByVal check As Boolean) As System.Reflection.Assembly
        Try

            ' ***** Compilation Code ***** 
            Dim vbProvider As New VBCodeProvider
            Dim csProvider As New CSharpCodeProvider
            Dim results As CompilerResults = Nothing

            Dim parameters As New CompilerParameters

            If path = "" Then
                parameters.GenerateInMemory = True
                If Not check Then parameters.GenerateExecutable = True
            Else
                If path.ToLower.EndsWith(".exe") Then
                    parameters.GenerateExecutable = True
                End If
                parameters.OutputAssembly = path
            End If

            parameters.TreatWarningsAsErrors = False
            parameters.WarningLevel = 4
            Dim sName As String
            Dim fileref As String

            ' Register the external references as compiler parameter references
            For Each sName In dotNetProjectResolver.ExternalReferences
                ' Each reference name is turned into an assembly file path, because the compiler
                ' needs file locations and not the names the resolver keeps.
                fileref = ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.AssemblyCodeRepository.GetProjectContent(sName).AssemblyLocation
                parameters.ReferencedAssemblies.Add(fileref)
            Next

            If mode = EditorMode.vbnet Then
                results = vbProvider.CompileAssemblyFromSource(parameters, Me.GetActiveEditor().Document.Text)
            ElseIf mode = EditorMode.csharp Then
                results = csProvider.CompileAssemblyFromSource(parameters, Me.GetActiveEditor().Document.Text)
            End If
            ' A project document has no compiler, so there is nothing to check or build.
            If results Is Nothing Then Return Nothing
            ' Iterate through the compiler results, showing errors/warnings
            Dim compileError As CompilerError
            Dim dataArray() As String
            ' Earlier results are cleared before the new ones are filled in, so the list view and
            ' _ErrorList always show only the latest compile.
            Me.UserControlErrorList1.errorsListViewEX.BeginUpdate()
            Me.UserControlErrorList1.errorsListViewEX.Items.Clear()
            _ErrorList.Clear()
            For Each compileError In results.Errors
                ' The columns are line, column and message; the double-click handler later parses
                ' the first column as the line number.
                dataArray = New String() {compileError.Line.ToString(), compileError.Column.ToString(), compileError.ErrorText}
                Dim listItem As New ListViewItem(dataArray)
                If compileError.IsWarning Then
                    ' Image 5 marks a warning and image 6 an error, and the same index is stored
                    ' in the ErrorItem.
                    listItem.ImageIndex = 5
                Else
                    listItem.ImageIndex = 6
                End If

                Me.UserControlErrorList1.errorsListViewEX.Items.Add(listItem)
                Dim errItem As New ErrorItem(CInt(compileError.Line.ToString), _
                CInt(compileError.Column.ToString), _
                compileError.ErrorText, _
                listItem.ImageIndex)
                _ErrorList.Add(errItem)
            Next

            Me.UserControlErrorList1.errorsListViewEX.EndUpdate()
            ' Old indicators and squiggles are removed before AddErrorIndicator draws new ones
            ' from the _ErrorList just filled.
            ClearIndicatorsInvoke()
            ClearSquiggleLine()
            Me.AddErrorIndicator()
            ' An empty list sizes the message column to its header; otherwise it sizes to the
            ' longest message.
            If Me.UserControlErrorList1.errorsListViewEX.Items.Count = 0 Then
                Me.UserControlErrorList1.errorsListViewEX.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.HeaderSize)
            Else
                Me.UserControlErrorList1.errorsListViewEX.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.ColumnContent)
            End If

            If results.Errors.Count = 0 Then Return results.CompiledAssembly


        Catch ex As Exception
            DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message)
            Dim errString As String = "Error :" + ex.Message + vbNewLine + _
            ex.Source + vbNewLine + ex.StackTrace
            CLog.WriteLog(errString)
            Return Nothing
        End Try
        Return Nothing
    End Function
#End Region
#Region "Formating"
    ''' <summary>
    ''' Runs a full check compile on every editor UI update, so the error list follows the text as
    ''' it is typed.
    ''' </summary>
    Private Sub SyntaxEditorMain_UserInterfaceUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyntaxEditorMain.UserInterfaceUpdate
        ClearIndicatorsInvoke()
        Me.CompileCode("", _mode, True)
    End Sub
#End Region
#Region "Execute"
    Private Sub ButtonItemRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemRun.Click
        Try

            Dim compiledAssembly As System.Reflection.Assembly
            ' A random name such as "abcd1234.xyz" keeps only the part before the dot and becomes
            ' "abcd1234.exe" in the backup folder, so each run writes a new file.
            Dim exePath As String = System.IO.Path.GetRandomFileName
            Dim nameParts() As String = exePath.Split("."c)
            exePath = FolderFactory.GetFolder(FolderFactory.FolderType.Backup) + "\" + nameParts(0) + ".exe"
            ' Passing an ".exe" path with check False makes CompileCode write an executable to
            ' disk, which ExecuteAssembly then loads by path.
            compiledAssembly = Me.CompileCode(exePath, _mode, False)
            If compiledAssembly IsNot Nothing Then
                ' The program runs in its own AppDomain, which is unloaded afterwards so its
                ' assemblies do not stay loaded in the editor's domain.
                Dim ad As AppDomain = AppDomain.CreateDomain("RunExec")
                ad.ExecuteAssembly(exePath)
                AppDomain.Unload(ad)
            End If
        Catch ex As Exception
            Dim errString As String = "Error :" + ex.Message + vbNewLine + _
            ex.Source + vbNewLine + ex.StackTrace
            CLog.WriteLog(errString)

        End Try
    End Sub

    Private Sub ButtonItemCreateExe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemCreateExe.Click
        Dim exeName As String = ""
        ' A check compile runs first, so the save dialog opens only when the code compiles with no
        ' errors or warnings.
        If Me.CompileCode("", _mode, True) Is Nothing Then Return

        With Me.SaveFileDialog1
            .DefaultExt = ".exe"
            .FileName = ""
            .Filter = "Executable|*.exe|Library|*.dll"
            .FilterIndex = 0
            .RestoreDirectory = True
            .Title = "Compile Name"
            .ValidateNames = True

            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Return

            exeName = .FileName
        End With

        ' The chosen name decides the output kind: a name ending in ".exe" gives an executable,
        ' and any other name gives a library.
        Me.CompileCode(exeName, _mode, False)
    End Sub
#End Region
#Region "Reference Menu"


    ''' <summary>
    ''' Rebuilds the reference list view from the resolver, so the list stays in sync after every
    ''' add or remove.
    ''' </summary>
    Private Sub UpdateReferenceList()
        Dim reference As String
        With ListViewReferences
            .BeginUpdate()
            .Items.Clear()
            For Each reference In dotNetProjectResolver.ExternalReferences
                .Items.Add(reference)
            Next
            .EndUpdate()
            .AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        End With

    End Sub

    ''' <summary>
    ''' The remove button is enabled only while a reference is selected.
    ''' </summary>
    Private Sub ListViewReferences_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewReferences.SelectedIndexChanged
        If ListViewReferences.SelectedItems Is Nothing OrElse ListViewReferences.SelectedItems.Count = 0 Then
            ToolStripButtonRemoveRef.Enabled = False
        Else
            ToolStripButtonRemoveRef.Enabled = True
        End If
    End Sub


    Private Sub FileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileToolStripMenuItem.Click
        With OpenFileDialog
            .InitialDirectory = System.Environment.ExpandEnvironmentVariables("%WinDir%") + "\Microsoft.Net"
            .Title = "Open .NET Assembly"
            .Filter = ".NET assembly (*.dll;*.exe)|*.dll;*.exe"
            .FileName = ""
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Return

            Try
                ' Adds a reference from a file path; a file that cannot be loaded throws, and the
                ' user sees a warning while the list stays unchanged.
                dotNetProjectResolver.AddExternalReference(.FileName)
                Me.UpdateReferenceList()
            Catch ex As Exception
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, ex.Message + vbNewLine + vbNewLine + "Please make sure that you select a valid .Net assembly that can be referenced in code. " + vbNewLine + vbNewLine + "Common reference assemblies can be found in %WinDir%\Microsoft.Net directory.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End With
    End Sub

    Private Sub ByNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ByNameToolStripMenuItem.Click
        Dim assemblyName As Object = InputBox("Assembly Name:", "Add Assembly")
        If assemblyName Is Nothing Then
            Return
        End If
        Try
            ' The typed name is treated as a framework assembly name and not as a file path.
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly(assemblyName)
            Me.UpdateReferenceList()
        Catch ex As Exception
            DevComponents.DotNetBar.MessageBoxEx.Show(Me, "An exception occurred while loading the assembly: " + ex.Message + vbNewLine + vbNewLine + "Please make sure that any referenced assemblies are in the same folder.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub ToolStripButtonRemoveRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonRemoveRef.Click
        If ListViewReferences.SelectedItems Is Nothing OrElse ListViewReferences.SelectedItems.Count = 0 Then Return
        ' Only the first selected item is removed, even when several are selected.
        Dim reference As String = ListViewReferences.SelectedItems(0).Text
        dotNetProjectResolver.RemoveExternalReference(reference)
        Me.UpdateReferenceList()
    End Sub

#End Region
#Region "Misc"
    ''' <summary>
    ''' Returns the file extension for the mode, or Nothing if the mode matches no case.
    ''' </summary>
    Friend Overrides Function GetDocType() As String
        Dim ret As String = Nothing
        Select Case _mode
            Case EditorMode.csharp
                ret = ".cs"
            Case EditorMode.vbnet
                ret = ".vb"
            Case EditorMode.project
                ret = ".prj"
        End Select
        Return ret
    End Function

    Private Sub UserControlErrorList1_ErrorDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UserControlErrorList1.ErrorDoubleClick
        ' HitTest finds the row under the mouse; a click on an empty area gives no item and does
        ' nothing.
        Dim item As ListViewItem = Me.UserControlErrorList1.errorsListViewEX.HitTest(e.Location).Item
        If Not item Is Nothing Then
            Dim length As Integer
            ' The first column holds the compiler's line number, for example "12", which becomes
            ' index 11; a value of 0 stays 0 so the index never goes negative.
            Dim tmp As Object = Integer.Parse(item.Text)
            ' The one-based line number is moved down by one before being used as an index into
            ' the document lines.
            If tmp > 0 Then
                tmp = tmp - 1
            End If
            Dim offset As Integer = Me.SyntaxEditorMain.Document.Lines.Item(CInt(tmp)).StartOffset
            ' The length covers the whole line from start offset to end offset, so the indicator
            ' marks the full line and not just the error column.
            length = Me.SyntaxEditorMain.Document.Lines.Item(CInt(tmp)).EndOffset - offset
            AddIndicator(offset, length)
        End If
    End Sub
   
    Private Sub BarStatus_AutoHideChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BarStatus.AutoHideChanged
        ' Only user changes made after Load are saved to the user setting and the host's shared
        ' flag.
        If _isLoaded Then
            UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ErrorListAutoHide, Me.BarStatus.AutoHide)
            PSP.Components.PlusHost.main.ErrorListAutohide = Me.BarStatus.AutoHide
        End If
    End Sub

    ''' <summary>
    ''' The bar caption follows the selected dock tab; errors are only logged, so a failed tab
    ''' switch does not stop the UI.
    ''' </summary>
    Private Sub BarStatus_DockTabChange(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.DockTabChangeEventArgs) Handles BarStatus.DockTabChange
        Try
            Me.BarStatus.Text = e.NewTab.Text
        Catch ex As Exception
            Dim errString As String = "Error :" + ex.Message + vbNewLine + _
            ex.Source + vbNewLine + ex.StackTrace
            CLog.WriteLog(errString)
        End Try
    End Sub

    Private Sub EditDotNet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Applies the host's saved auto-hide state before _isLoaded is set, so the change event
        ' this causes is not written back.
        BarStatus.AutoHide = PSP.Components.PlusHost.main.ErrorListAutohide
        _isLoaded = True
    End Sub
#End Region

  
End Class
