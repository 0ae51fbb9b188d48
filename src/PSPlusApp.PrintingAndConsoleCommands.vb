' Handles the main form's ribbon commands: printing and print preview, clipboard and quick-edit
' commands, stopping execution, managing PowerShell snap-ins and modules, saving and restoring the
' console buffer, session logging, and find/replace. Most handlers first check which dock tab is
' selected or whether ct.p1 has focus, then pass the work to the active editor, to ct, or to the
' PowerShell host. The snap-in and module handlers query the engine silently and fill a checklist
' dialog. They then compare the user's choices with what is loaded, run the matching add or remove
' commands, and store the checked names in user settings. Shared state lives in GlobalVars flags,
' GlobalData.logfilename and the saved console buffer fields.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Collections
Imports System.Windows.Forms
Imports System.Diagnostics

Imports System.Web.HttpUtility

Imports System.Security.AccessControl
Imports System.Security.Permissions

Imports System.IO
Imports Microsoft.Win32
Imports ActiproSoftware.Products.SyntaxEditor.Net20.Documents

Imports PSP.ST.Components
Imports PSP.RalleNix.PowerShell

Partial Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Console Save and Restore"

#End Region

#Region "Printing Section"
    ''' <summary>
    ''' Only fills in the active editor's print settings and prints nothing itself; the print and
    ''' preview handlers call it just before printing, so the header reflects the current file and
    ''' time.
    ''' </summary>
    Public Sub PrintCurrentDoc()
        If _activeEdit Is Nothing Then Return
        Dim p As ActiproSoftware.SyntaxEditor.PrintSettings
        p = _activeEdit.PrintSettings
        ' A document that was never saved has an empty Filename, so the untitled resource text
        ' plus date and time is used instead of a file name.
        If _activeEdit.Document.Filename = "" Then
            p.DocumentTitle = My.Resources.Messages.Untitled & " - " & Date.Now.ToLongDateString & " " & My.Resources.Messages.txtPrint1 & " " & Date.Now.ToLongTimeString & vbCrLf & "visit http://www.scripting-console.example"
        Else
            ' The saved file's name is lowercased with its folder removed, then followed by date
            ' and time; both branches add a second header line after vbCrLf.
            p.DocumentTitle = System.IO.Path.GetFileName(_activeEdit.Document.Filename).ToLower & " " & My.Resources.Messages.txtPrint1 & " " & Date.Now.ToLongDateString & " " & Date.Now.ToLongTimeString & vbCrLf & "visit http://www.scripting-console.example"
        End If
        p.LineNumberMarginVisible = True
    End Sub
    Private Sub Button_PrintMenu_QuickPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_PrintMenu_QuickPrint.Click
        Try
            ' The console and getting-started tabs have nothing printable, so the command is
            ' silently ignored there.
            If BarMainApp.SelectedDockContainerItem Is DockContainerItemConsole Then Return
            If BarMainApp.SelectedDockContainerItem Is DockContainerItemGettingStarted Then Return

            ' The web help tab prints through its own HTML control, and the handler returns before
            ' any editor code runs.
            If BarMainApp.SelectedDockContainerItem Is DockContainerItemWeb Then
                WebHelp1._htmlHelpControl.Print()
                Return
            End If
            If _activeEdit Is Nothing Then Return
            ' The wait cursor covers only the header setup; it is reset before the actual print
            ' call.
            Me.Cursor = Cursors.WaitCursor
            Me.PrintCurrentDoc()
            Me.Cursor = Cursors.Default
            _activeEdit.Print(False)
        Catch ex As Exception
            ' Any failure, including one from the print call, is shown in a system-modal box
            ' titled for this command instead of propagating.
            MsgBox(ex.Message, MsgBoxStyle.SystemModal, "Quick Print")
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same tab checks and header setup as Quick Print but opens a preview instead; the
    ''' web tab uses the help control's own preview dialog.
    ''' </summary>
    Private Sub Button_PrintMenu_PrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_PrintMenu_PrintPreview.Click
        Try
            If BarMainApp.SelectedDockContainerItem Is DockContainerItemConsole Then Return
            If BarMainApp.SelectedDockContainerItem Is DockContainerItemGettingStarted Then Return
            If BarMainApp.SelectedDockContainerItem Is DockContainerItemWeb Then
                WebHelp1._htmlHelpControl.ShowPrintPreviewDialog()
                Return
            End If
            If _activeEdit Is Nothing Then Return
            Me.Cursor = Cursors.WaitCursor
            Me.PrintCurrentDoc()
            Me.Cursor = Cursors.Default
            _activeEdit.PrintPreview()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.SystemModal, "Print Preview")
        End Try
    End Sub
#End Region

    Private Sub ButtonItemOptionsMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemOptionsMain.Click
        ShowPSSettings(PSPLUSSETTINGTAB.General)
    End Sub

    Private Sub ButtonItemSaveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSaveAll.Click
        SaveAllDocuments(False)
    End Sub

    Private Sub ButtonItemPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemPaste.Click
        ' When ct.p1 has focus, the paste goes to ct's clipboard insert; otherwise it goes to the
        ' active editor, if there is one.
        If ct.p1.Focused Then
            ct.InsertClipboard()
            Return
        Else
            If _ActiveEditor Is Nothing Then Return
            _ActiveEditor.SyntaxEditorMainPaste()
        End If
    End Sub

    Private Sub ButtonItemCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemCopy.Click
        ' Copy from the editor happens only when the first child control of the selected dock tab
        ' is an editor, so other tabs ignore the command.
        If ct.p1.Focused Then
            CopyToClipboard()
        Else
            If TypeOf (BarMainApp.SelectedDockContainerItem.Control.Controls.Item(0)) Is UserControlEditorBase Then
                If _ActiveEditor Is Nothing Then Return
                _ActiveEditor.SyntaxEditorMainCopy()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Toggles a one-time quick edit: if the button is unchecked it is checked and ct starts a
    ''' single quick edit; if it is already checked, any selection is processed with
    ''' CheckForSelection(True) and ct's QuickEditMode is turned off.
    ''' </summary>
    Private Sub ButtonItemQuickEditOnce_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemQuickEditOnce.Click
        If ButtonItemQuickEditOnce.Checked = False Then
            ButtonItemQuickEditOnce.Checked = True
            ct.OneQuickEdit()
        Else
            ct.CheckForSelection(True)
            ct.QuickEditMode = False
        End If
    End Sub

    ''' <summary>
    ''' Flips ct's current QuickEditMode through CMD_QuickEdit, passing the opposite of the current
    ''' value.
    ''' </summary>
    Private Sub ButtonItemQuickEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemQuickEdit.Click
        If ct.QuickEditMode = True Then
            CMD_QuickEdit(False)
        Else
            CMD_QuickEdit(True)
        End If

    End Sub

    Private Sub ButtonItemScreenshot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemScreenshot.Click
        _DoScreenShot()
    End Sub

    Private Sub ButtonItemRunElevated_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemRunElevated.Click
        CLog.WriteLog("RunElevated()")
        ' Restarts the application's own executable with no arguments through RunElevated.
        RunElevated(Application.ExecutablePath, "")
    End Sub
    ''' <summary>
    ''' Interrupts the running work in one of two ways: while the host is reading input, a single
    ''' control character is sent to the console; otherwise the host session is ended. In both cases
    ''' the stop flag is set and both wait flags are cleared.
    ''' </summary>
    Public Sub StopExecution()

        Try
            If PSP.Components.PlusHost.main.isReading = True Then
                ct.SendTextToConsole(ChrW(&H5S).ToString, False)
            Else
                PlusHost1.ExitSession()
            End If
            CLog.WriteLog("Stop()")
            ' The three global flags are set after the interrupt so that wait loops polling
            ' bExecuteSilentWait or bExecuteWait end; errors are only logged.
            GlobalVars.bExecuteStop = True
            GlobalVars.bExecuteWait = False
            GlobalVars.bExecuteSilentWait = False
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemStopExecution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemStopExecution.Click
        StopExecution()
    End Sub

    Private Sub ButtonItemOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowPSSettings(PSPLUSSETTINGTAB.General)
    End Sub

    ''' <summary>
    ''' Opens the profile dialog modally only when GlobalVars._profilesetting holds exactly 5
    ''' entries and does nothing otherwise; if the dialog is already visible it just gets focus.
    ''' </summary>
    Private Sub ButtonItemProfiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemProfiles.Click
        If Not dlgManageProfiles.Visible Then
            If GlobalVars._profilesetting.Count = 5 Then
                dlgManageProfiles._parent = Me
                dlgManageProfiles.ShowDialog(Me)
            Else
                Exit Sub
            End If
        Else
            dlgManageProfiles.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Builds a single-quoted PowerShell string literal by doubling every single-quote character,
    ''' including the four typographic single-quote forms U+2018 to U+201B, which PowerShell also
    ''' treats as quotes. Example: a'b becomes 'a''b'. Names are passed through this before being
    ''' put into commands.
    ''' </summary>
    Private Shared Function QuotePowerShellLiteral(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder("'")
        For Each ch As Char In value
            sb.Append(ch)
            If ch = "'"c OrElse ch = ChrW(&H2018) OrElse ch = ChrW(&H2019) OrElse ch = ChrW(&H201A) OrElse ch = ChrW(&H201B) Then sb.Append(ch)
        Next
        sb.Append("'")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Lists every registered snap-in with checkboxes showing which ones the engine has loaded, and
    ''' lets the user change them. After OK, it builds one semicolon-separated script of remove/add
    ''' commands for the changes and runs it silently, and it saves the checked names if persistence
    ''' is on.
    ''' </summary>
    Private Sub ButtonItemSnapIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSnapIns.Click

        'check of current loaded pssnapins
        Dim dictloaded As Dictionary(Of String, Boolean)

        Try
            Me.Cursor = Cursors.WaitCursor
            'first get all registered snap-ins in the system
            Dim sipall As System.Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject)
            ' An empty or missing result means there is nothing to manage, so an informational box
            ' is shown and the handler exits after restoring the cursor.
            sipall = ExecuteSilent("get-pssnapin -registered | sort-object name")
            If sipall Is Nothing OrElse sipall.Count = 0 Then
                meMessageBox("There are no registered Snap-Ins to manage at this time. Try and install additional 3rd party Snap-Ins first." _
                             , "No additional Snap-Ins found" _
                             , MessageBoxButtons.OK _
                             , MessageBoxIcon.Information _
                             , MessageBoxDefaultButton.Button1 _
                             , False _
                             )

                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            'next get all engine loaded SnapIns
            Dim sipengine As System.Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject)
            sipengine = ExecuteSilent("get-pssnapin | sort-object name")
            Me.Cursor = Cursors.Default
            'now convert each into Hash Tables

            Dim dlggui As New dlgManageSnapins

            ' Loaded snap-ins are keyed by their lowercased name, so later lookups do not depend
            ' on case; duplicate names are skipped.
            dictloaded = New Dictionary(Of String, Boolean)
            If Not sipengine Is Nothing Then
                For Each psobj As PSObject In sipengine
                    Dim sip As PSSnapInInfo = CType(psobj.BaseObject, PSSnapInInfo)
                    If Not dictloaded.ContainsKey(sip.Name.ToLower) Then
                        dictloaded.Add(sip.Name.ToLower, True)
                    End If
                Next

            End If

            Dim descriptwidthmax As Integer = 0

            dlggui.bSetup = False

            With dlggui.ListView1
                .SuspendLayout()
                .View = View.Details
                .Items.Clear()

                For Each psobj As PSObject In sipall
                    Dim sip As PSSnapInInfo = CType(psobj.BaseObject, PSSnapInInfo)
                    Dim li As New ListViewItem(sip.Name, 0)
                    ' The longest description length decides the column sizing used further down.
                    If (sip.Description.Length > descriptwidthmax) Then
                        descriptwidthmax = sip.Description.Length
                    End If
                    li.SubItems.Add(sip.Version.ToString)
                    li.SubItems.Add(sip.Description)
                    If dictloaded.ContainsKey(sip.Name.ToLower) Then
                        li.Checked = True
                    End If
                    ' Snap-ins that also appear in dictPSSnapIn, matched by lowercased name, get
                    ' the Profile image.
                    If dictPSSnapIn.ContainsKey(sip.Name.ToLower) Then
                        li.ImageKey = "Profile"
                    End If
                    .Items.Add(li)
                Next

                .ResumeLayout()

                ' If any description is longer than 11 characters, every column is sized to its
                ' content; otherwise the description column is sized to its header so the short
                ' text does not shrink it below the title.
                If descriptwidthmax > 11 Then
                    .AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
                Else
                    .AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
                    .AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.ColumnContent)
                    .AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.HeaderSize)
                End If

            End With


            ' bSetup stays False while the list is filled and is set to True only before the
            ' dialog is shown, so item changes made during population happen while the flag is
            ' still False.
            dlggui.bSetup = True
            dlggui.CheckBoxPersist.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.PersistedSnapins)
            Dim diag As DialogResult = dlggui.ShowDialog()
            If diag = Windows.Forms.DialogResult.OK Then
                Dim psadd As String
                Dim strnew As String
                psadd = ""
                ' The persisted list uses |SIP| as a separator both before and after each name.
                ' For example, checking A and B gives |SIP|A|SIP|B|SIP|. With nothing checked, the
                ' list is just |SIP|.
                strnew = "|SIP|"
                For Each lvi As ListViewItem In dlggui.ListView1.Items
                    Dim sipname As String = lvi.Text
                    ' Only the differences are acted on: a loaded but unchecked snap-in gets a
                    ' remove command, and an unloaded but checked one gets an add command.
                    ' Unchanged rows add nothing to the script.
                    If dictloaded.ContainsKey(sipname.ToLower) And Not lvi.Checked Then
                        'remove it
                        psadd = psadd & "remove-pssnapin " & QuotePowerShellLiteral(sipname) & "; "
                    ElseIf Not dictloaded.ContainsKey(sipname.ToLower) And lvi.Checked Then
                        'add it
                        psadd = psadd & "add-pssnapin " & QuotePowerShellLiteral(sipname) & "; "
                    End If
                    If lvi.Checked Then
                        strnew = strnew & sipname & "|SIP|"
                    End If
                Next
                ' If persistence is off, the stored list is cleared to an empty string, and the
                ' persistence flag itself is saved either way.
                If dlggui.CheckBoxPersist.Checked Then
                    UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.SnapinList, strnew)
                Else
                    UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.SnapinList, "")
                End If
                UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.PersistedSnapins, dlggui.CheckBoxPersist.Checked)


                dlggui.Close()
                dlggui = Nothing

                ' All changes run together in one silent call after the dialog is closed; nothing
                ' runs if the script is empty.
                If psadd <> "" Then
                    Me.Cursor = Cursors.WaitCursor
                    ExecuteSilent(psadd)
                    Me.Cursor = Cursors.Default
                End If

            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Does the same job as the snap-in manager but for modules. The engine is queried through
    ''' ExecuteSilentWait, and each change runs on its own. Afterwards the loaded modules are read
    ''' again and a message is shown for each import or removal that did not take effect.
    ''' </summary>
    Private Sub ButtonItemModules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemModules.Click

        Try

            'first get all registered modules in the system
            Dim sipall As System.Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject)
            Dim sipengine As System.Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject)

            'below is a sync call for Runspace Available, async if runspace has already started
            Me.Cursor = Cursors.WaitCursor
            ' bExecuteSilentWait is set before each call, and the loop below keeps the UI
            ' responsive until other code clears it. Each query is split into two calls: the first
            ' stores the result in $pstempobject, and the second reads it back through
            ' Get-Variable.
            GlobalVars.bExecuteSilentWait = True 'pass back results
            GlobalVars.isScriptExecuting = True
            GlobalVars.currentRunningScript = "Error Getting Modules"
            ExecuteSilentWait("$pstempobject = get-module -ListAvailable | sort-object name")
            While GlobalVars.bExecuteSilentWait
                System.Windows.Forms.Application.DoEvents()
            End While
            ' After each wait, two passes of DoEvents plus a 100 ms sleep add about 200 ms before
            ' the next call.
            For i = 1 To 2
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(100)
            Next
            GlobalVars.bExecuteSilentWait = True 'pass back results
            sipall = ExecuteSilentWait("(Get-Variable -Name pstempobject).value")
            While GlobalVars.bExecuteSilentWait
                System.Windows.Forms.Application.DoEvents()
            End While
            For i = 1 To 2
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(100)
            Next


            ' When no modules are available, an informational box is shown and the handler exits
            ' after restoring the cursor.
            If sipall Is Nothing OrElse sipall.Count = 0 Then
                meMessageBox("There are no registered Module to manage at this time. Try and install additional 3rd party Module first." _
                             , "No additional Module found" _
                             , MessageBoxButtons.OK _
                             , MessageBoxIcon.Information _
                             , MessageBoxDefaultButton.Button1 _
                             , False _
                             )

                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            'next get all engine loaded modules
            GlobalVars.bExecuteSilentWait = True 'pass back results
            ExecuteSilentWait("$pstempobject = get-module | sort-object name")
            While GlobalVars.bExecuteSilentWait
                System.Windows.Forms.Application.DoEvents()
            End While
            For i = 1 To 2
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(100)
            Next
            GlobalVars.bExecuteSilentWait = True 'pass back results
            sipengine = ExecuteSilentWait("(Get-Variable -Name pstempobject).value")
            While GlobalVars.bExecuteSilentWait
                System.Windows.Forms.Application.DoEvents()
            End While
            For i = 1 To 2
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(100)
            Next

            Me.Cursor = Cursors.Default

            'now convert each into Hash Tables

            Dim dlggui As New dlgManageModules
            Dim dictloaded As Dictionary(Of String, Boolean)

            dictloaded = New Dictionary(Of String, Boolean)

            ' Loaded modules are keyed by their lowercased ModuleBase path, not by name; null
            ' entries in the result are skipped.
            If Not sipengine Is Nothing Then
                For Each psobj As PSObject In sipengine
                    If psobj IsNot Nothing Then
                        Dim sip As PSModuleInfo = CType(psobj.BaseObject, PSModuleInfo)
                        If Not dictloaded.ContainsKey(sip.ModuleBase.ToLower) Then
                            dictloaded.Add(sip.ModuleBase.ToLower, True)
                        End If
                    End If
                Next
            End If

            Dim descriptwidthmax As Integer = 0
            dlggui.bSetup = False

            With dlggui.ListView1
                .SuspendLayout()
                .View = View.Details
                .Items.Clear()

                For Each psobj As PSObject In sipall
                    Dim sip As PSModuleInfo = CType(psobj.BaseObject, PSModuleInfo)
                    Dim strUserName As String = sip.Name
                    ' Each row shows the module name, and its ModuleBase path is stored in
                    ' ToolTipText, which the OK branch uses to look up loaded state. Two modules
                    ' with the same name in different folders therefore get separate rows.
                    Dim li As ListViewItem = .Items.Add(strUserName, 0)
                    li.ToolTipText = sip.ModuleBase
                    If (sip.Description.Length > descriptwidthmax) Then
                        descriptwidthmax = sip.Description.Length
                    End If
                    li.SubItems.Add(sip.Version.ToString)
                    li.SubItems.Add(sip.Description)
                    If dictloaded.ContainsKey(sip.ModuleBase.ToLower) Then
                        li.Checked = True
                    End If
                    ' Modules whose lowercased ModuleBase is in dictPSModule get the Profile
                    ' image.
                    If dictPSModule.ContainsKey(sip.ModuleBase.ToLower) Then
                        li.ImageKey = "Profile"
                    End If
                Next

                .ResumeLayout()

                ' Column sizing follows the same 11-character rule as the snap-in list.
                If descriptwidthmax > 11 Then
                    .AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
                Else
                    .AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
                    .AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.ColumnContent)
                    .AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.HeaderSize)
                End If

            End With

            dlggui.bSetup = True
            dlggui.CheckBoxPersist.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.PersistedModules)
            Dim diag As DialogResult = dlggui.ShowDialog()
            If diag = Windows.Forms.DialogResult.OK Then
                Dim strnew As String
                strnew = "|SIP|"
                For Each lvi As System.Windows.Forms.ListViewItem In dlggui.ListView1.Items
                    ' psadd is reset for each row because every change runs immediately inside
                    ' this loop rather than as one combined script.
                    Dim psadd As String = ""
                    'old, uncheck when persisted values turned on
                    If dictloaded.ContainsKey(lvi.ToolTipText.ToLower) And Not lvi.Checked Then
                        'remove it
                        psadd = " Remove-Module " & QuotePowerShellLiteral(lvi.Text)
                    ElseIf Not dictloaded.ContainsKey(lvi.ToolTipText.ToLower) And lvi.Checked Then
                        'add it
                        If lvi.Text.ToUpper = "SQLPS" Then
                            ' SQLPS is imported with -DisableNameChecking; every other module is
                            ' imported by its quoted name only.
                            psadd = " Import-Module " & QuotePowerShellLiteral(lvi.Text) & " -DisableNameChecking"
                        Else
                            psadd = " Import-Module " & QuotePowerShellLiteral(lvi.Text)
                        End If
                    End If
                    If lvi.Checked Then
                        strnew = strnew & lvi.Text & "|SIP|"
                    End If
                    If psadd <> "" Then
                        Me.Cursor = Cursors.WaitCursor
                        ExecuteSilentReturnString(psadd)
                        Me.Cursor = Cursors.Default
                    End If
                Next
                ' A persisted list is stored only when the checkbox is ticked; otherwise it is
                ' cleared, and the checkbox state is saved in both cases.
                If dlggui.CheckBoxPersist.Checked Then
                    UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.ModuleList, strnew)
                Else
                    UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.ModuleList, "")
                End If
                UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.PersistedModules, dlggui.CheckBoxPersist.Checked)

                'as an added verification
                'check that all modules in the list were in fact loaded
                'and any modules we tried to unload were removed.
                'sometimes this is not the case so a double check is needed

                Do While PlusHost1.EngineState = PipelineState.Running
                    ' Waits for the engine to leave the Running state so the verification query
                    ' does not overlap the commands just sent.
                    System.Windows.Forms.Application.DoEvents()
                Loop


                sipengine = ExecuteSilent("get-module")

                ' The dictionary is reused but now keyed by lowercased module Name, since the
                ' checks below compare against the names in strnew.
                dictloaded.Clear()

                If Not sipengine Is Nothing Then
                    For Each psobj As PSObject In sipengine
                        Dim sip As PSModuleInfo = CType(psobj.BaseObject, PSModuleInfo)
                        If Not dictloaded.ContainsKey(sip.Name.ToLower) Then
                            dictloaded.Add(sip.Name.ToLower, True)
                        End If
                    Next
                    ' These two module names are dropped from the loaded set unless they appear in
                    ' strnew, so they never cause a "did not remove" message when the user did not
                    ' check them.
                    If Not strnew.ToUpper.Contains("SQLASCMDLETS") Then
                        dictloaded.Remove("sqlascmdlets") 'always remove
                    End If
                    If Not strnew.ToLower.Contains("microsoft.analysisservices.powershell.cmdlets") Then
                        dictloaded.Remove("microsoft.analysisservices.powershell.cmdlets") 'always remove
                    End If

                    ' Splitting on |SIP| with empty entries removed turns |SIP|A|SIP|B|SIP| into A
                    ' and B; each checked name missing from the loaded set produces an
                    ' import-failure message.
                    Dim profilemodulelist() As String = strnew.Split(New String() {"|SIP|"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each strmodule As String In profilemodulelist
                        If Not dictloaded.ContainsKey(strmodule.ToLower) Then
                            meMessageBox("Module " & strmodule & " did not import properly. Import-Module " & strmodule & " operation failed." _
                                         , "" _
                                         , MessageBoxButtons.OK _
                                         , MessageBoxIcon.Information _
                                         , MessageBoxDefaultButton.Button1 _
                                         , False _
                                         )
                        End If
                    Next

                    For Each kvp As KeyValuePair(Of String, Boolean) In dictloaded
                        ' Each loaded module's lowercased name is looked for between separators in
                        ' the lowercased strnew. For example, key psreadline matches
                        ' |sip|psreadline|sip|. A loaded module that was not checked produces a
                        ' removal-failure message.
                        If Not strnew.ToLower.Contains("|sip|" & kvp.Key.ToString & "|sip|") Then
                            meMessageBox("Module " & kvp.Key.ToString & " did not remove properly. Remove-Module " & kvp.Key.ToString & " operation failed." _
                                         , "" _
                                         , MessageBoxButtons.OK _
                                         , MessageBoxIcon.Information _
                                         , MessageBoxDefaultButton.Button1 _
                                         , False _
                                         )
                        End If
                    Next
                End If
                ' The dialog is closed and released only on OK; the verification messages appear
                ' only if get-module returned a result.
                dlggui.Close()
                dlggui = Nothing
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Private Sub ButtonItemClearScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemClearScreen.Click
        Me.ClearHost()
    End Sub
    Private Sub ButtonItemBufferResize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemBufferResize.Click
        Me.ShrinkToFit()
    End Sub
    ''' <summary>
    ''' Copies the host's whole screen buffer and the cursor position into form fields, and enables
    ''' Restore now that there is something to restore.
    ''' </summary>
    Public Sub ButtonItemSaveBuffer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSaveBuffer.Click
        _consolebuffer = CType(PSP.Components.PlusHost.ConsoleHost.PSPlusHost.theConsoleHost.uiP.RawUI, RalleNix.PowerShell.PsPlusRawUserInterface).GetAllBufferContents
        _consolecursor = PSP.Components.PlusHost.ConsoleHost.PSPlusHost.theConsoleHost.uiP.RawUI.CursorPosition
        ButtonItemRestoreBuffer.Enabled = True
    End Sub
    ''' <summary>
    ''' Throws if nothing has been saved. Otherwise it writes the saved buffer back starting at the
    ''' top-left origin, then restores the cursor; the cursor is set after the contents so it ends
    ''' up at the saved position.
    ''' </summary>
    Public Sub ButtonItemRestoreBuffer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemRestoreBuffer.Click
        If _consolebuffer Is Nothing Then Throw New Exception("Console buffer is Null")
        Dim psui As System.Management.Automation.Host.PSHostRawUserInterface = PSP.Components.PlusHost.ConsoleHost.PSPlusHost.theConsoleHost.uiP.RawUI
        Dim newcursorpos As New System.Management.Automation.Host.Coordinates(0, 0)
        psui.SetBufferContents(newcursorpos, _consolebuffer)
        PSP.Components.PlusHost.ConsoleHost.PSPlusHost.theConsoleHost.uiP.RawUI.CursorPosition = _consolecursor
    End Sub
    ''' <summary>
    ''' Turns logging on for a given path without any dialog by setting the shared log file name and
    ''' checking the button.
    ''' </summary>
    Public Sub LogSessionAPI(ByVal path As String)
        GlobalData.logfilename = path
        ButtonItemLogSession.Checked = True
    End Sub
    ''' <summary>
    ''' Toggles session logging. Turning it off clears GlobalData.logfilename and confirms with a
    ''' message. Turning it on asks for a file, and an empty log file name means logging is off.
    ''' </summary>
    Public Sub ButtonItemLogSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemLogSession.Click
        If ButtonItemLogSession.Checked Then
            ButtonItemLogSession.Checked = False
            GlobalData.logfilename = ""
            meMessageBox("Logging has been successfully disabled. To turn logging on again, click again." _
                         , "Logging turned off" _
                         , MessageBoxButtons.OK _
                         , MessageBoxIcon.Information _
                         , MessageBoxDefaultButton.Button1 _
                         , False _
                         )

        Else
            With SaveFileDialog1
                Dim diag As DialogResult
                .AddExtension = True
                .DefaultExt = ".txt"
                ' The default name is day-month-year hour-minute-second.txt built from plain
                ' integers, so the parts are not zero-padded.
                .FileName = System.DateTime.Now.Day & "-" & System.DateTime.Now.Month & "-" & System.DateTime.Now.Year & " " & System.DateTime.Now.Hour & "-" & System.DateTime.Now.Minute & "-" & System.DateTime.Now.Second & ".txt"
                .Filter = My.Resources.Messages.FilterOpenDialogText
                .FilterIndex = 0
                .InitialDirectory = CStr(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Profile))
                .RestoreDirectory = True
                .Title = My.Resources.Messages.TxtDialogSaveLogFile
                .ValidateNames = True
                diag = .ShowDialog()
                ' resetBreakHandler is called as soon as the dialog returns, whatever the result.
                resetBreakHandler()


                If diag = Windows.Forms.DialogResult.OK Then
                    GlobalData.logfilename = .FileName
                    ButtonItemLogSession.Checked = True
                Else
                    ' Cancelling clears the log file name and leaves the button unchecked.
                    GlobalData.logfilename = ""
                End If

            End With
        End If
    End Sub
#Region "edit command menu handlers"
    Private Sub ButtonItemCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemCut.Click
        Me._ActiveEditor.SyntaxEditorMainCut()
    End Sub
    ''' <summary>
    ''' Opens the active editor's find dialog with case-insensitive, forward search that changes the
    ''' selection; it does nothing unless the selected tab holds an editor.
    ''' </summary>
    Private Sub ButtonItemFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemFind.Click

        Dim findoptions As New ActiproSoftware.SyntaxEditor.FindReplaceOptions
        findoptions.ChangeSelection = True
        findoptions.FindText = Me.Text
        findoptions.MatchCase = False
        findoptions.SearchType = Nothing
        findoptions.SearchUp = False
        If TypeOf (BarMainApp.SelectedDockContainerItem.Control.Controls.Item(0)) Is UserControlEditorBase Then
            _ActiveEditor.FindReplace(findoptions, UserControlEditorBase.FindReplaceStartup.Find)
        End If

    End Sub
    ''' <summary>
    ''' Same options and editor check as Find, but the dialog opens in Replace mode.
    ''' </summary>
    Private Sub ButtonItemReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemReplace.Click
        Dim findoptions As New ActiproSoftware.SyntaxEditor.FindReplaceOptions
        findoptions.ChangeSelection = True
        findoptions.FindText = Me.Text
        findoptions.MatchCase = False
        findoptions.SearchType = Nothing
        findoptions.SearchUp = False
        If TypeOf (BarMainApp.SelectedDockContainerItem.Control.Controls.Item(0)) Is UserControlEditorBase Then
            _ActiveEditor.FindReplace(findoptions, UserControlEditorBase.FindReplaceStartup.Replace)
        End If
    End Sub
    ''' <summary>
    ''' Find in files works from any tab: if the selected tab has no editor, a new
    ''' UserControlEditorBase is created just to open the dialog.
    ''' </summary>
    Private Sub ButtonItemFindInFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemFindInFiles.Click
        Dim findoptions As New ActiproSoftware.SyntaxEditor.FindReplaceOptions
        findoptions.ChangeSelection = True
        findoptions.FindText = Me.Text
        findoptions.MatchCase = False
        findoptions.SearchType = Nothing
        findoptions.SearchUp = False
        If TypeOf (BarMainApp.SelectedDockContainerItem.Control.Controls.Item(0)) Is UserControlEditorBase Then
            _ActiveEditor.FindReplace(findoptions, UserControlEditorBase.FindReplaceStartup.FindInFiles)
        Else
            Dim uceb As New UserControlEditorBase
            uceb.FindReplace(findoptions, UserControlEditorBase.FindReplaceStartup.FindInFiles)
        End If
    End Sub

#End Region

End Class
