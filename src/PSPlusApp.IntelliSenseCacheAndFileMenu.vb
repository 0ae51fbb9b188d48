' Builds the IntelliSense cache on a background worker and handles the File, Close and Print
' commands of the main form. DoWork loads the saved databases and indexes the exported types of
' loaded assemblies into loadedAsm. It then hooks AssemblyLoad so later assemblies are added too,
' and, when a rebuild is requested, refreshes modules, about topics, providers, snap-ins and WMI
' before saving. RunWorkerCompleted then marks IntelliSense as initialized and calls HandleEditor.
' The ThreadPoolUpd methods wrap single updates so another thread can wait on a ManualResetEvent,
' while the file commands route into OpenFile, CreateDoc and SaveCurrentDoc.
#Region " Imports and Attributes "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

Imports System
Imports System.IO
Imports System.Threading
Imports ActiproSoftware.SyntaxEditor
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Drawing
Imports HtmlHelp
Imports PSP.Utilities
Imports PSP.Components
Imports System.Reflection
Imports DevComponents.DotNetBar


Partial Friend Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Global Objects"

#End Region

#Region "Properties and Attributes"

#End Region

#Region " Component Designer generated code "

#End Region

#Region "ISense DB"

    ''' <summary>
    ''' Runs on the BackgroundWorker thread and reports progress through ShowProgressPanel. It
    ''' catches its own exceptions, so RunWorkerCompleted always sees a normal finish.
    ''' </summary>
    Private Sub BackgroundWorkerInitISense_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerInitISense.DoWork

        ' _threadinit lets the body run at most once, even if the worker is started again. It is
        ' set before any work and never cleared here, so a run that fails part-way is not retried.
        If _threadinit Then Return
        _threadinit = True
        ' The current priority is saved so the Finally block can put it back. The thread is
        ' dropped to Lowest only after the two databases are loaded, so those loads run at the
        ' original priority.
        Dim oldPriority As Threading.ThreadPriority = Threading.Thread.CurrentThread.Priority

        CLog.WriteLog("database Start: " & Now().ToString)
        Try
            'Caching everything in sight

            ShowProgressPanel("Loading Data...", True)

            Try

            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

            CLog.WriteLog("database LoadMainDatabase: " & Now().ToString)
            ' The main and WMI databases are loaded on every start, whether or not a rebuild is
            ' requested. On a start with no rebuild, these two loads are the only database work
            ' done here.
            CodeExpansion.Database.LoadMainDatabase()

            CLog.WriteLog("database LoadWMIDatabase: " & Now().ToString)
            CodeExpansion.Database.LoadWMIDatabase()

            ShowProgressPanel("Analyzing PowerShell Environment ...", True)
            Threading.Thread.CurrentThread.Priority = Threading.ThreadPriority.Lowest

            _PSCodeSnippets = FolderFactory.GetSnippetsAll
            _snippetRoot = FolderFactory.GetSnippetsAll

            Try
                CLog.WriteLog("database Assembly Start: " & Now().ToString)
                ' Indexes the exported types of each assembly already in the AppDomain by full
                ' name. The ContainsKey check keeps the first type seen for a name, so a later
                ' assembly exporting the same full name does not replace it.
                For Each assembly As System.Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies
                    ' Dynamic assemblies throw NotSupportedException from GetExportedTypes, and
                    ' that case is skipped without logging. Any other failure for an assembly is
                    ' logged, and the loop moves on to the next assembly.
                    Try
                        For Each asmtype As Type In assembly.GetExportedTypes()
                            ' A failure on one type is logged and the loop continues with the next
                            ' type of the same assembly.
                            Try
                                If Not loadedAsm.ContainsKey(asmtype.FullName) Then
                                    loadedAsm.Add(asmtype.FullName, asmtype)
                                End If
                            Catch ex As Exception
                                CLog.WriteLog("Error adding " & asmtype.FullName & " :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        Next
                    Catch ex As NotSupportedException
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try
                Next
                CLog.WriteLog("database Assembly End" & Now().ToString)
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

            ' _isExiting is checked between the long steps, so closing the form stops the worker
            ' at the next checkpoint instead of running every remaining update. The Finally block
            ' still restores the priority on these early returns.
            If _isExiting Then Return

            ShowProgressPanel("Analyzing PowerShell Providers ...", False)

            ' From here on, CheckAssemblies adds the exported types of each newly loaded assembly
            ' to loadedAsm, the same dictionary the scan above filled. Nothing in this code
            ' removes the handler.
            AddHandler AppDomain.CurrentDomain.AssemblyLoad, AddressOf CheckAssemblies

            ' A rebuild runs when the DoBuildCache or CheckForCacheData user setting is true, or
            ' when _ManageCacheBuild is set. Or (not OrElse) evaluates every operand, so both
            ' settings are read each time.
            If (UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DoBuildCache) = True) Or (UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.CheckForCacheData) = True) Or (_ManageCacheBuild = True) Then

                ' Each step logs the help runspace state and is preceded by an _isExiting check.
                ' The fixed order is modules, about topics, providers, snap-ins and WMI, then the
                ' save.
                CLog.WriteLog("database UpdateDBModules: " & Now().ToString & " RunspaceHelp State : " & CodeExpansion.Database.runspaceHelp.RunspaceStateInfo.ToString)
                If _isExiting Then Return
                CodeExpansion.Database.UpdateDBModules(False)
                CLog.WriteLog("database UpdateDBAbout: " & Now().ToString & " RunspaceHelp State : " & CodeExpansion.Database.runspaceHelp.RunspaceStateInfo.ToString)
                If _isExiting Then Return
                CodeExpansion.Database.UpdateDBAbout(False)
                CLog.WriteLog("database UpdateDBProviders: " & Now().ToString & " RunspaceHelp State : " & CodeExpansion.Database.runspaceHelp.RunspaceStateInfo.ToString)
                If _isExiting Then Return
                CodeExpansion.Database.UpdateDBProviders(True)
                CLog.WriteLog("database UpdateDBSnapins: " & Now().ToString & " RunspaceHelp State : " & CodeExpansion.Database.runspaceHelp.RunspaceStateInfo.ToString)
                If _isExiting Then Return
                CodeExpansion.Database.UpdateDBSnapins(False)
                CLog.WriteLog("database UpdateWMI: " & Now().ToString & " RunspaceHelp State : " & CodeExpansion.Database.runspaceHelp.RunspaceStateInfo.ToString)
                If _isExiting Then Return
                CodeExpansion.Database.UpdateWMI()
                CLog.WriteLog("database SaveMainDatabase: " & Now().ToString & " RunspaceHelp State : " & CodeExpansion.Database.runspaceHelp.RunspaceStateInfo.ToString)
                If _isExiting Then Return
                CodeExpansion.Database.SaveMainDatabase(True)
                ' Both rebuild flags are cleared only after SaveMainDatabase returns. If any step
                ' throws, or an _isExiting check returns early, these lines are skipped and the
                ' rebuild is still requested on the next start.
                _ManageCacheBuild = False
                UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.DoBuildCache, False)
            End If
            ' UpdateHelpWindow runs whether or not a rebuild took place, provided the form is not
            ' exiting.
            CLog.WriteLog("database UpdateHelpWindow: " & Now().ToString & " RunspaceHelp State : " & CodeExpansion.Database.runspaceHelp.RunspaceStateInfo.ToString)
            If _isExiting Then Return
            UpdateHelpWindow()
            CLog.WriteLog("database End: " & Now().ToString & " RunspaceHelp State : " & CodeExpansion.Database.runspaceHelp.RunspaceStateInfo.ToString)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        Finally
            ' BackgroundWorker runs DoWork on a thread-pool thread, so the original priority is
            ' restored before that thread is reused for other work.
            Threading.Thread.CurrentThread.Priority = oldPriority
        End Try
    End Sub

    ''' <summary>
    ''' Handler for AppDomain.AssemblyLoad. It runs on whichever thread loads the assembly and
    ''' writes to the Shared loadedAsm. Any exception ends the loop silently, so types added before
    ''' the failure stay and the rest of that assembly is skipped.
    ''' </summary>
    Private Shared Sub CheckAssemblies(ByVal sender As Object, ByVal args As System.AssemblyLoadEventArgs)
        Try
            For Each asmtype As Type In args.LoadedAssembly.GetExportedTypes()
                If Not loadedAsm.ContainsKey(asmtype.FullName) Then
                    loadedAsm.Add(asmtype.FullName, asmtype)
                End If
            Next
        Catch ex As Exception
            Return
        End Try
    End Sub

    Private Sub BackgroundWorkerInitISense_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorkerInitISense.ProgressChanged
    End Sub

    ''' <summary>
    ''' Runs after DoWork returns, including after an early _isExiting return or a caught error.
    ''' isIsenseInitialized is therefore set even when the cache build stopped early.
    ''' </summary>
    Private Sub BackgroundWorkerInitISense_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerInitISense.RunWorkerCompleted
        Try
            ShowProgressPanel("", True)
            PSP.Components.PlusHost.main.isIsenseInitialized = True

            HandleEditor()

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The state must be a ManualResetEvent, or DirectCast throws before any work. The event is set
    ''' once the update finishes, whether or not it throws; an error is logged.
    ''' The ThreadPoolUpd methods below each run their update through it.
    ''' </summary>
    Private Shared Sub UpdateThenSignal(ByVal update As Action, ByVal [state] As [Object])
        Dim callback As ManualResetEvent = DirectCast([state], ManualResetEvent)
        Try
            update()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        Finally
            callback.[Set]()
        End Try
    End Sub

    ''' <summary>
    ''' The signature matches WaitCallback, so this can be queued on the thread pool with a
    ''' ManualResetEvent as its state. The string returned by GetPIDsAsString is not kept.
    ''' </summary>
    Private Sub ThreadPoolUpdCOM(ByVal [state] As [Object])
        UpdateThenSignal(Sub() ListFactoryCOM.GetPIDsAsString(), [state])
    End Sub

    Private Sub ThreadPoolUpdDBProviders(ByVal [state] As [Object])
        UpdateThenSignal(Sub() CodeExpansion.Database.UpdateDBProviders(True), [state])
    End Sub

    Private Sub ThreadPoolUpdWMI(ByVal [state] As [Object])
        UpdateThenSignal(Sub() CodeExpansion.Database.UpdateWMI(), [state])
    End Sub

    Private Sub ThreadPoolUpdDBModules(ByVal [state] As [Object])
        UpdateThenSignal(Sub() CodeExpansion.Database.UpdateDBModules(False), [state])
    End Sub

    Private Sub ThreadPoolUpdDBSnapins(ByVal [state] As [Object])
        UpdateThenSignal(Sub() CodeExpansion.Database.UpdateDBSnapins(False), [state])
    End Sub

#End Region

#Region "Form Menu Buttons"

    'Main Menu Buttons

#Region "File Commands"

    ''' <summary>
    ''' OpenFile receives an empty path here instead of a name chosen from a dialog in this handler.
    ''' </summary>
    Private Sub ButtonItemOpen_Click(sender As Object, e As System.EventArgs) Handles ButtonItemOpen.Click
        ' Any exception from OpenFile is logged and shown to the user.
        Try
            OpenFile("")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "Open File")
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick one or more files, starting in the Templates folder under local
    ''' application data. It reuses OpenFileDialog1 and the main form's filter text, resetting each
    ''' dialog property so settings left from earlier uses do not carry over.
    ''' </summary>
    Private Sub ButtonItemOpenTemplates_Click(sender As Object, e As System.EventArgs) Handles ButtonItemOpenTemplates.Click
        Try
            Dim dialog As DialogResult
            Dim selFiles As String()
            With OpenFileDialog1
                .AddExtension = True
                .CheckFileExists = True
                .CheckPathExists = True
                .DefaultExt = ".ps1"
                .InitialDirectory = System.IO.Path.Combine(System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), "PowerShellPlus"), "Templates")
                .DereferenceLinks = True
                .Filter = PlusHost.main._filtertext
                .Multiselect = True
                .RestoreDirectory = True
                .ShowHelp = False
                .ShowReadOnly = False
                .Title = "Open File"
                .ValidateNames = True
                .FileName = ""

                Dim filename As String

                ' The form's own DialogResult is set to Cancel before the dialog is shown. Only
                ' the value ShowDialog returns decides whether any files are opened.
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                dialog = .ShowDialog(Me)
                ' resetBreakHandler is called once the dialog closes, whatever button the user
                ' chose.
                resetBreakHandler()

                ' Any result other than Cancel opens the selected paths in order, skipping empty
                ' entries. An exception from one OpenFile is only logged and ends the loop, so
                ' files later in the selection are not opened.
                If dialog <> Windows.Forms.DialogResult.Cancel Then
                    For Each filename In .FileNames
                        If filename <> "" Then
                            OpenFile(filename)
                        End If
                    Next
                End If

            End With
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' newdocCount is incremented before use, so names count up from its previous value. With the
    ''' counter at 0, the first new script is named with the Untitled message followed by 1.
    ''' </summary>
    Private Sub ButtonItemNew_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNew.Click
        ' Collapses the start menu before the document is created. The other New handlers leave it
        ' as it is.
        Me.Office2007StartButton1.Expanded = False
        Try
            newdocCount += 1
            CreateDoc(".ps1", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Every New handler shares newdocCount. For example, after two new scripts a new .vbs document
    ''' is numbered 3, not 1.
    ''' </summary>
    Private Sub ButtonItemVBS_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNewVBSMain.Click
        Try
            newdocCount += 1
            CreateDoc(".vbs", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemBatch_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNewBatchMain.Click
        Try
            newdocCount += 1
            CreateDoc(".bat", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the same .ps1 kind of document as ButtonItemNew but does not collapse the start
    ''' menu.
    ''' </summary>
    Private Sub ButtonItemPS1_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNewPSMain.Click
        Try
            newdocCount += 1
            CreateDoc(".ps1", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemTxt_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNewPlainTextMain.Click
        Try
            newdocCount += 1
            CreateDoc(".txt", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemSQL_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNewSQLMain.Click
        Try
            newdocCount += 1
            CreateDoc(".sql", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemXml_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNewXMLMain.Click
        Try
            newdocCount += 1
            CreateDoc(".xml", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemCS_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNewCMain.Click
        Try
            newdocCount += 1
            CreateDoc(".cs", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemVB_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNewVBMain.Click
        Try
            newdocCount += 1
            CreateDoc(".vb", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemHtml_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNewHTMLMain.Click
        Try
            newdocCount += 1
            CreateDoc(".html", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Module manifest (.psd1) and module (.psm1) documents follow the same numbering and error
    ''' logging as the other New handlers.
    ''' </summary>
    Private Sub ButtonItemPSD_Click(sender As Object, e As System.EventArgs) Handles ButtonItemPSDNew.Click
        Try
            newdocCount += 1
            CreateDoc(".psd1", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemPSM_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNewPSM.Click
        Try
            newdocCount += 1
            CreateDoc(".psm1", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Snippet documents are created through CreateDoc like the other types, keyed only by the
    ''' .snippet extension.
    ''' </summary>
    Private Sub ButtonItemNewSnippets_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNewSnippets.Click
        Try
            newdocCount += 1
            CreateDoc(".snippet", My.Resources.Messages.Untitled & newdocCount.ToString, My.Resources.Messages.Untitledtxt)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemSaveFile_Click(sender As Object, e As System.EventArgs) Handles ButtonItemSaveFile.Click
        SaveFile()
    End Sub

    Private Sub ButtonItemMelretroAD_Click(sender As Object, e As EventArgs) Handles ButtonItemMelretroAD.Click
        openWebPage("https://www.toolvendor.example/productssolutions/freetools?utm_source=psplus&utm_medium=inproduct&utm_campaign=ftcategory&utm_content=btn")

    End Sub

    ''' <summary>
    ''' SaveCurrentDoc(False, ...) performs a plain save. On failure, errmgs is shown only when
    ''' non-empty, so a failure that sets no message produces no dialog.
    ''' </summary>
    Public Sub SaveFile()
        Dim errmgs As String = ""
        If Not SaveCurrentDoc(False, errmgs) Then
            If errmgs <> "" Then MsgBox(errmgs, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Passes the active editor, the selected tab of _activeBar and the editor control to SaveAPI
    ''' under the label "Save File". _activeBar is dereferenced here, so it must be set.
    ''' </summary>
    Public Sub SaveFileAPI()
        SaveAPI("Save File", _activeEdit, _activeBar.SelectedDockContainerItem, _ActiveEditor)
    End Sub

    Private Sub ButtonItemSavetoLibrary_Click(sender As Object, e As System.EventArgs) Handles ButtonItemSavetoLibrary.Click
        SavetoLibrary()
    End Sub

    ''' <summary>
    ''' Tests _ActiveEditor and, when no editor is open, shows a message instead of inserting.
    ''' Passing -1 and two empty strings leaves the script details to InsertScript.
    ''' </summary>
    Public Sub SavetoLibrary()
        If Not _ActiveEditor Is Nothing Then
            QuickClickLibrary.InsertScript(-1, "", "", _ActiveEditor)
        Else
            MsgBox("No editor open", MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal)
        End If
    End Sub

    ''' <summary>
    ''' Unlike SavetoLibrary, this tests _activeEdit rather than _ActiveEditor and throws instead of
    ''' showing a message, so programmatic callers receive the error.
    ''' </summary>
    Public Sub SavetoLibraryAPI(ByVal name As String)
        If Not _activeEdit Is Nothing Then
            QuickClickLibrary.InsertScriptAPI(name)
        Else
            Throw New Exception("No editor open")
        End If
    End Sub

    Private Sub ButtonItemSavetoFile_Click(sender As Object, e As System.EventArgs) Handles ButtonItemSavetoFile.Click
        SavetoFile()
    End Sub

    ''' <summary>
    ''' Saves under a chosen name by calling SaveCurrentDoc with True, then compares the document
    ''' filename before and after. The comparison runs even when the save reports failure, and an
    ''' unchanged name leaves breakpoints alone.
    ''' </summary>
    Public Sub SavetoFile()
        If Not _activeEdit Is Nothing Then
            Dim errmgs As String = ""
            Dim oldfilename As String
            oldfilename = _ActiveEditor.SyntaxEditorMain.Document.Filename
            If Not SaveCurrentDoc(True, errmgs) Then
                If errmgs <> "" Then MsgBox(errmgs, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
            End If
            Dim newfilename As String
            newfilename = _ActiveEditor.SyntaxEditorMain.Document.Filename

            ' When the name changed, the editor is flagged with _updateBreakpoint and
            ' RefreshConsoleBreakpoints is given the old filename. This keeps breakpoints tied to
            ' the document now that it is stored under a new path.
            If oldfilename <> newfilename Then
                _ActiveEditor._updateBreakpoint = True

                TryCast(_ActiveEditor, PSEditorControl).RefreshConsoleBreakpoints(_ActiveEditor.SyntaxEditorMain, oldfilename)
            End If
        Else
            MsgBox("No editor open", MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal)
        End If
    End Sub

#End Region

#Region "Learning Center"

    Private Sub ButtonItemLearningCenter_Click(sender As Object, e As System.EventArgs) Handles ButtonItemStartHelp.Click
        DoF1()
    End Sub

#End Region

#End Region

#Region "Close From Menu"
    Private Sub ButtonItemWelcomeWizard_Click(sender As Object, e As System.EventArgs) Handles ButtonItemWelcomeWizard.Click
        LoadWelcomeWizard()
    End Sub

    ''' <summary>
    ''' The console tab is never closed from this menu item. Any other selected tab is closed
    ''' through CloseDockTab.
    ''' </summary>
    Private Sub ButtonItemClose_Click(sender As Object, e As System.EventArgs) Handles ButtonItemClose.Click
        If BarMainApp.Items(BarMainApp.SelectedDockTab).Name = "DockContainerItemConsole" Then
        Else
            BarMainApp.CloseDockTab(BarMainApp.SelectedDockContainerItem)
        End If
    End Sub

    ''' <summary>
    ''' Both Exit and a double-click on the start button go through Me.Close, so the form's normal
    ''' closing handling runs.
    ''' </summary>
    Private Sub ButtonItemExit_Click(sender As Object, e As System.EventArgs) Handles ButtonItemExit.Click
        Me.Close()
    End Sub

    Private Sub Office2007StartButton1_DoubleClick(sender As Object, e As EventArgs) Handles Office2007StartButton1.DoubleClick
        Me.Close()
    End Sub
#End Region

#Region "Print Menu"

#Region "Print Command"

    ''' <summary>
    ''' The Console and Getting Started tabs do nothing, and the web tab uses the help control's own
    ''' print dialog. Any other tab needs an open editor, otherwise the handler returns quietly.
    ''' </summary>
    Private Sub Button_PrintMenu_Print_Click(sender As System.Object, e As System.EventArgs) Handles Button_MainMenu_Print.Click, Button_PrintMenu_Print.Click
        Try
            If BarMainApp.SelectedDockContainerItem Is DockContainerItemConsole Then
                Return
            End If
            If BarMainApp.SelectedDockContainerItem Is DockContainerItemGettingStarted Then
                Return
            ElseIf BarMainApp.SelectedDockContainerItem Is DockContainerItemWeb Then
                WebHelp1._htmlHelpControl.ShowPrintDialog()
                Return
            End If
            If _activeEdit Is Nothing Then
                Return
            End If

            ' The wait cursor covers only PrintCurrentDoc. The Catch block also resets it, so an
            ' error does not leave the wait cursor showing.
            Me.Cursor = Cursors.WaitCursor
            PrintCurrentDoc()
            Me.Cursor = Cursors.Default
            _activeEdit.Print(True, True)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.SystemModal, "Print")
        End Try
    End Sub

#End Region

#End Region

End Class
