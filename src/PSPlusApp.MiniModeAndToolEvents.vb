' Switches the main form between its full ribbon-and-dock layout and a compact "mini mode" where
' only the console control ct stays visible, and relays events from the tool panels and the
' PowerShell host control to the form. MiniModeOn moves ct from its dock panel onto the form,
' hides the ribbon, status bar and dock panels, disables view commands and applies a mini-mode
' opacity. MiniModeOff reverses those steps, saves the opacity as a user setting and reloads the
' dock layout. MiniModeOff reads _opacityConsole, which MiniModeOn stores, so mini mode must be
' entered before it is left. Host events toggle native-app monitoring, and errors from silent
' script runs are shown through meMessageBox, which marshals itself onto the UI thread.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports TracerX
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Threading
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Ribbon
Imports System.Resources
Imports System.IO
Imports ActiproSoftware.SyntaxEditor
Imports PSP.ST.Components
Imports PSP.Components
Imports PSP.RalleNix
Imports Datagram1
Imports Microsoft.Win32
Imports System.Text

Partial Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Created by CreateIconTip on the first MiniModeOn, made visible on later entries and hidden
    ''' by MiniModeOff; WithEvents lets ni_MouseClick receive its clicks.
    ''' </summary>
    Private WithEvents ni As System.Windows.Forms.NotifyIcon

    Friend Sub MiniModeOn(topmost As Boolean)

        ct.CheckForSelection(False)

        Me.Text = ""
        Me.RibbonControlPSP.Visible = False
        Me.BarStatus.Visible = False
        ' The notify icon is built only once; later entries into mini mode just show it again.
        If ni Is Nothing Then
            CreateIconTip()
        Else
            ni.Visible = True
        End If

        ' The form stays hidden while controls are rearranged and is shown again only at the end
        ' of the method.
        BeginUpdate()
        EnableGlass = False
        Me.BarConsoleM.Visible = False
        Me.Hide()

        ' These commands stay disabled while in mini mode; MiniModeOff re-enables the same list of
        ' buttons.
        ButtonItemNew.Enabled = False
        ButtonItemOpen.Enabled = False
        ButtonItemOpenTemplates.Enabled = False
        ButtonItemGetScripts.Enabled = False
        ButtonItemDownloadScript.Enabled = False
        ButtonItemStartPage.Enabled = False
        ButtonItemWelcomeWizard.Enabled = False
        ButtonItemTabLeft.Enabled = False
        ButtonItemTabRight.Enabled = False

        ButtonItemLibraryView.Enabled = False
        ButtonItemSystemExplorerView.Enabled = False
        ButtonItemFindResultsView.Enabled = False
        ButtonItemRemotingView.Enabled = False
        ButtonItemHistoryView.Enabled = False
        ButtonItemVariablesView.Enabled = False
        ButtonItemSnippetsView.Enabled = False
        ButtonItemSourceControlView.Enabled = False
        ButtonItemCallStackView.Enabled = False
        ButtonItemBreakpointsView.Enabled = False
        ButtonItemBookmarksView.Enabled = False

        BarMainApp.Visible = False

        ' ct moves from the dock panel onto the form itself so it stays visible once the dock
        ' panels are hidden; MiniModeOff puts it back into PanelDockContainerConsole.
        Me.PanelDockContainerConsole.Controls.Remove(ct)
        Me.Controls.Add(ct)
        Me.ShowInTaskbar = False
        ToolbarVisibleTemporary = False
        Me.ControlBox = False

        ' With an empty title and no control box, the form is moved through the console control,
        ' which receives the form handle here.
        ct.EnableFormMove(Me.Handle)
        ct.CloseButtonVisible = True
        ct.SwitchTopmost(topmost)

        ' The full-mode opacity is kept so MiniModeOff can put the slider and form back to it.
        _opacityConsole = SliderItemOpacity.Value


        ' A fully opaque console switches to the stored MiniModeOpacity setting, read with range
        ' 0–100 and set to 88 when the read returns False; e.g. a stored 70 gives Opacity 0.7 and
        ' the slider shows 70. Any other slider value is kept, e.g. 60 gives 0.6.
        If SliderItemOpacity.Value = 100 Then
            Dim resultsMiniModeOpacity As Integer = 0
            If Not UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.MiniModeOpacity, resultsMiniModeOpacity, 0, 100) Then resultsMiniModeOpacity = 88
            Me.Opacity = resultsMiniModeOpacity / 100
            SliderItemOpacity.Value = resultsMiniModeOpacity

        Else
            Me.Opacity = SliderItemOpacity.Value / 100
        End If

        ' The restore button image reflects whether the form is currently maximized.
        If Me.WindowState = FormWindowState.Maximized Then
            ct.ButtonRestore.Image = ct.ImageList1.Images("stateMaximized.png")
        Else
            ct.ButtonRestore.Image = ct.ImageList1.Images("stateNormal.png")
        End If

        Me.ResumeLayout()
        ct.AdjustBlank()
        ct.SetFocus(Me.Handle)

        Me.Show()

        CLog.WriteLog("Minimode = $true")

    End Sub
    Friend Sub MiniModeOff()

        ' A minimized form is first brought back to a visible normal window with the default
        ' border style before the layout is restored.
        If Me.WindowState = FormWindowState.Minimized Then

            Me.Visible = True
            Me.Opacity = 100
            Me.FormBorderStyle = defaultFormBorderStyle
            Me.WindowState = FormWindowState.Normal

        End If
        Me.Hide()
        Me.BarConsoleM.Visible = True
        ButtonItemNew.Enabled = True
        ButtonItemOpen.Enabled = True
        ButtonItemOpenTemplates.Enabled = True
        ButtonItemGetScripts.Enabled = True
        ButtonItemDownloadScript.Enabled = True
        ButtonItemStartPage.Enabled = True
        ButtonItemWelcomeWizard.Enabled = True
        ButtonItemTabLeft.Enabled = True
        ButtonItemTabRight.Enabled = True
        ButtonItemLibraryView.Enabled = True
        ButtonItemSystemExplorerView.Enabled = True
        ButtonItemFindResultsView.Enabled = True
        ButtonItemRemotingView.Enabled = True
        ButtonItemHistoryView.Enabled = True
        ButtonItemVariablesView.Enabled = True
        ButtonItemSnippetsView.Enabled = True
        ButtonItemSourceControlView.Enabled = True
        ButtonItemCallStackView.Enabled = True
        ButtonItemBreakpointsView.Enabled = True
        ButtonItemBookmarksView.Enabled = True

        ' The topmost state of mini mode is remembered before TopMost is cleared for the full
        ' window.
        _minimode_topmost = Me.TopMost
        Me.TopMost = False
        EnableGlass = True
        Me.BarMainApp.Visible = True
        ' Adding ct to the form and then to the dock panel leaves it in the dock panel, since
        ' WinForms removes a control from its old parent when it is added to a new one.
        Me.Controls.Add(ct)
        Me.PanelDockContainerConsole.Controls.Add(ct)
        Me.RibbonControlPSP.Visible = True
        Me.BarStatus.Visible = True
        UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.MiniModeOpacity, CInt(Me.Opacity * 100))
        ct.CheckForSelection(False)
        Me.ControlBox = True
        ' Restores the full-mode opacity captured by MiniModeOn.
        SliderItemOpacity.Value = _opacityConsole
        Me.Opacity = SliderItemOpacity.Value / 100
        ButtonItemMinimode.Checked = False
        ct.CloseButtonVisible = False
        ' Rebuilds the window title from _titleTemplate with the console window title in brackets.
        Me.Text = String.Format(_titleTemplate, "[" & PlusHost1.GetConsoleWindowTitle & "]")
        Me.ResumeLayout()
        ct.AdjustBlank()
        ' A failure here is logged so the rest of the restore still runs.
        Try
            Me.ShowInTaskbar = True
            ni.Visible = False
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        ' Lets pending window messages run before the size is reset and the form is shown.
        Application.DoEvents()

        If Me.WindowState = FormWindowState.Maximized Then
            Me.Size = _normalsize.Size
        End If
        ToolbarVisibleTemporary = True
        Me.Show()

        CLog.WriteLog("MiniMode = $false")
        ' Reapplies the saved dock layout so the tool panels hidden on entry come back.
        LoadDockLayout(_designdata)

    End Sub

    Private Sub ni_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ni.MouseClick
        'When notifyicon is clicked, restore the console window.
        'This is an exit point from minimode

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Switching TopMost off and on brings the window to the front; the previous value is
            ' restored afterwards.
            Dim lastTopmost As Boolean = Me.TopMost
            Me.TopMost = False
            Me.TopMost = True
            Me.Visible = True
            Me.Opacity = 100
            Me.FormBorderStyle = defaultFormBorderStyle
            Me.WindowState = FormWindowState.Normal
            Me.TopMost = lastTopmost
            ct.SetFocus(Me.Handle)
        End If


    End Sub

    ''' <summary>
    ''' Shares the _toolbarVisible field with ToolbarVisible. Setting False hides each docked tool
    ''' panel through ToggleBar; setting True only records the flag, and the panels return when
    ''' MiniModeOff reloads the dock layout.
    ''' </summary>
    Private Property ToolbarVisibleTemporary As Boolean
        Get
            Return _toolbarVisible

        End Get

        Set(value As Boolean)
            _toolbarVisible = value
            Dim bar As DevComponents.DotNetBar.Bar
            If value = False Then

                'Hide all panels in the dock
                ToggleBar(Me.PanelConsoleM, False)
                ToggleBar(Me.UserControlVar, False)
                ToggleBar(Me.UserControlRemote, False)
                ToggleBar(Me.UserControlCommandHistory, False)
                ToggleBar(Me.QuickClickLibrary, False)
                ToggleBar(Me.UserControlSnippets, False)
                ToggleBar(Me.UserControlFileSCC1, False)
                ToggleBar(Me.UserControlFindResults1, False)
                ToggleBar(Me.SystemExplorer, False)

            Else
                For Each bar In Me.DotNetBarManager1.Bars
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only bars docked in DockSite7, DockSite8 or DockSite5 are shown or hidden; bars on other
    ''' dock sites keep their visibility.
    ''' </summary>
    Private Property ToolbarVisible As Boolean
        Get
            Return _toolbarVisible

        End Get

        'Shows or hides bars which are owned by the Main form.
        Set(value As Boolean)
            _toolbarVisible = value
            Dim bar As DevComponents.DotNetBar.Bar
            For Each bar In Me.DotNetBarManager1.Bars
                If bar.DockedSite Is Me.DockSite7 Then
                    bar.Visible = _toolbarVisible
                ElseIf bar.DockedSite Is Me.DockSite8 Then
                    bar.Visible = _toolbarVisible
                ElseIf bar.DockedSite Is Me.DockSite5 Then
                    bar.Visible = _toolbarVisible
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Only the "ShowHelpPage" field is acted on, passing value as the help topic together with
    ''' PSPhelpfilePath; other field names are ignored.
    ''' </summary>
    Private Sub SystemExplorer_eUpdateStatus(fieldname As String, value As Object) Handles SystemExplorer.eUpdateStatus

        Select Case fieldname
            Case "ShowHelpPage" : ShowHelpPage(PSPhelpfilePath, value)

        End Select

    End Sub
    ''' <summary>
    ''' The library raises begin and end events around its updates, and these map onto the form's
    ''' BeginUpdate and EndUpdate.
    ''' </summary>
    Private Sub QuickClickLibrary_eBeginUpdate() Handles QuickClickLibrary.eBeginUpdate
        BeginUpdate()
    End Sub

    ''' <summary>
    ''' For "ShowPSSettings" the value must convert to Integer, otherwise CType throws.
    ''' </summary>
    Private Sub QuickClickLibrary_eUpdateStatus(fieldname As String, value As Object) Handles QuickClickLibrary.eUpdateStatus
        Select Case fieldname
            Case "ShowPSSettings"
                ShowPSSettings(CType(value, Integer))

            Case "ShowHelpPage"
                ShowHelpPage(PSPhelpfilePath, value)
        End Select
    End Sub

    Private Sub QuickClickLibrary_eEndUpdate() Handles QuickClickLibrary.eEndUpdate
        EndUpdate()
    End Sub

    ''' <summary>
    ''' The host returns the current console line as an array whose first two parts are joined and
    ''' trimmed, e.g. {"Get-", "Process "} gives "Get-Process". code is Nothing when the host
    ''' returns no line.
    ''' </summary>
    Public Sub GetConsoleText(ByRef code As String)
        Dim lines() As String
        lines = Me.PlusHost1.GetCurrentLine()
        If lines Is Nothing Then
            code = Nothing
        Else
            code = lines(0) & lines(1)
            code = code.Trim
        End If
    End Sub

    ''' <summary>
    ''' path starts as the active editor's file name. If that is Nothing, getCode is True or the
    ''' file is not on disk, code gets the editor text, path gets the lowercased document type and
    ''' name gets the file name part. Errors are logged and leave the outputs as they stood.
    ''' </summary>
    Public Sub GetScriptPath(ByRef path As String, ByRef code As String, Optional ByVal getCode As Boolean = False, Optional ByRef name As String = "")
        Try
            path = Me._activeEdit.Document.Filename
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        Try
            If path Is Nothing Or getCode = True OrElse Not File.Exists(path) Then
                code = Me._activeEdit.Document.Text
                path = _ActiveEditor.GetDocType.ToLower
                name = IO.Path.GetFileName(Me._activeEdit.Document.Filename)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub


    ''' <summary>
    ''' Runs a statement from the remoting panel in the console. A running debug session is
    ''' cancelled first, then the engine is given up to two seconds to leave Busy while messages are
    ''' pumped.
    ''' </summary>
    Private Sub UserControlRemote_eExecuteStatementAndReturn(code As String) Handles UserControlRemote.eExecuteStatementAndReturn

        Try
            If PSP.Components.PlusHost.main.debugControl IsNot Nothing Then
                If PSP.Components.PlusHost.main.debugControl.isRunning Then
                    PSP.Components.PlusHost.main.debugControl.cancelExecution()
                End If
                Dim dend As Date
                ' The deadline is checked on each pass; an engine busy for five seconds ends the
                ' wait after about two and execution continues regardless.
                dend = Date.Now.AddSeconds(2)
                While PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.Busy
                    Dim ts = dend.Subtract(Date.Now)
                    If ts.TotalSeconds < 0 Then
                        Exit While
                    End If
                    Application.DoEvents()
                End While
            End If

            ' Code beginning with "Exit" is sent only while a remote runspace is pushed; otherwise
            ' nothing is sent.
            If code.StartsWith("Exit") Then
                'Exit-PSSession ?
                If Me.PlusHost1.PSPlusHost.IsRunspacePushed Then
                    If Not code.EndsWith(vbCrLf) Then
                        code = code & vbCrLf
                    End If
                    Me.PlusHost1.ReleaseHost()
                    ct.p1.Focus()
                    ct.SendEsc()
                    System.Console.Write(vbCrLf)
                    Application.DoEvents()
                    Me.PlusHost1.SendText(code)

                End If
            Else
                'Start new session?
                If Me.PlusHost1.PSPlusHost.IsRunspacePushed Then
                    ' Starting a new session inside an existing one asks first; Yes prefixes
                    ' Exit-PSSession so the current session ends before the new command runs, No
                    ' sends nothing.
                    Dim results As DialogResult = DevComponents.DotNetBar.MessageBoxEx.Show("Do you want to exit the current interactive remote session and start a new remote session?", "Remoting", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If results = Windows.Forms.DialogResult.Yes Then
                        code = "Exit-PSSession" & vbCrLf & code

                        If Not code.EndsWith(vbCrLf) Then
                            code = code & vbCrLf
                        End If
                        Me.PlusHost1.ReleaseHost()
                        ct.p1.Focus()
                        ct.SendEsc()
                        System.Console.Write(vbCrLf)
                        Application.DoEvents()
                        Me.PlusHost1.SendText(code)

                    End If

                Else
                    ' All three sending branches use the same sequence: ensure a trailing CRLF,
                    ' release the host, focus the console input, send Esc, write a newline, then
                    ' send the text.
                    If Not code.EndsWith(vbCrLf) Then
                        code = code & vbCrLf
                    End If

                    Me.PlusHost1.ReleaseHost()
                    ct.p1.Focus()
                    ct.SendEsc()
                    System.Console.Write(vbCrLf)
                    Application.DoEvents()

                    Me.PlusHost1.SendText(code)

                End If
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' The menu changes only when IntellisenseMode reads within 0–2 and is above 0; defaultmenu
    ''' then selects UseMenu3, otherwise UseMenu2.
    ''' </summary>
    Private Sub UserControlVar_onTabMenuChanged(defaultmenu As Boolean) Handles UserControlVar.onTabMenuChanged
        Dim res As Integer = -1
        If UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.IntellisenseMode, res, 0, 2) Then
            If res > 0 Then
                If defaultmenu Then
                    UseMenu3()
                Else
                    UseMenu2()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Acts only with Shift held. Labels are collected from the clicked item up through its parents
    ''' until a Category or Root item, joined with dots; e.g. items labelled x, Name and Length send
    ''' "$x.Name.Length" to the console.
    ''' </summary>
    Private Sub UserControlVar_onItemDblClick(info As GridItem) Handles UserControlVar.onItemDblClick
        Dim b1 As Boolean = (Control.ModifierKeys = Keys.Shift)
        Dim res As Object = info
        Dim fres As String = ""
        Dim sep As String = ""
        If Not b1 Then Return
        Do While TypeOf res Is GridItem
            Dim gi = TryCast(res, GridItem)
            If gi Is Nothing Then Exit Do
            If gi.GridItemType = GridItemType.Category OrElse gi.GridItemType = GridItemType.Root Then Exit Do
            fres = gi.Label & sep & fres
            sep = "."
            res = gi.Parent
        Loop
        ct.SendTextToConsole("$" & fres, False)
        ct.p1.Focus()
    End Sub
    Private Sub UserControlVar_onTabExpansionChanged(setting As Boolean) Handles UserControlVar.onTabExpansionChanged
        If setting Then

        Else

        End If

    End Sub

    ''' <summary>
    ''' _exitClosed is set before Close so the close is recorded as coming from the host ending.
    ''' </summary>
    Private Sub PlusHost1_afterHostClosed() Handles PlusHost1.afterHostClosed
        _exitClosed = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reverses beforeNativeAppStart: the monitor timer is stopped on the UI thread, automatic
    ''' intellisense follows the user setting again and the console may auto-adjust before the size
    ''' is updated.
    ''' </summary>
    Private Sub PlusHost1_afterNativeAppEnd(count As Integer) Handles PlusHost1.afterNativeAppEnd
        Me.BeginInvoke(New _DisableMonitorTimer(AddressOf DisableMonitorTimer))
        ct.ListenTrigger = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutomaticIntellisense)
        ct.isNativeApp = False
        ct.canAutoAdjust = True
        UpdateSize()
    End Sub

    ''' <summary>
    ''' While a native application runs, intellisense triggering and auto-adjust are off,
    ''' _updateRuns restarts at zero and the monitor timer is started on the UI thread.
    ''' </summary>
    Private Sub PlusHost1_beforeNativeAppStart(count As Integer) Handles PlusHost1.beforeNativeAppStart
        ct.ListenTrigger = False
        ct.isNativeApp = True
        ct.canAutoAdjust = False
        _updateRuns = 0
        Me.BeginInvoke(New _EnableMonitorTimer(AddressOf EnableMonitorTimer))

    End Sub

    ''' <summary>
    ''' A space is cancelled as a special key press; every other key passes unchanged.
    ''' </summary>
    Private Sub PlusHost1_beforeSpecialKeyPress(ascii As String, ByRef cancel As Boolean) Handles PlusHost1.beforeSpecialKeyPress
        Select Case ascii
            Case " " : cancel = True
            Case Else
        End Select
        Return
    End Sub

    Private Sub PlusHost1_ExecutionStatus(reason As PlusHost._ExecutionError) Handles PlusHost1.ExecutionStatus
        Select Case reason
            Case PlusHost._ExecutionError.ExecutionFailed

            Case Else

        End Select
    End Sub

    Friend Sub GetQuickClickCode(guid As System.Guid, ByRef code As String)

        Me.QuickClickLibrary.GetQuickClickCode(guid, code)
        Return
    End Sub

    Private Sub PlusHost1_onAdjustSize() Handles PlusHost1.onAdjustSize

        UpdateSizeFixed()
        Return
    End Sub

    Private Sub PlusHost1_onCmdExecute(ByVal cmd As String) Handles PlusHost1.onCmdExecute
        CLog.WriteLog(cmd)
    End Sub

    ''' <summary>
    ''' Hands the pending console input to the host through the ByRef argument and clears it in the
    ''' console.
    ''' </summary>
    Private Sub PlusHost1_onContextOpened(ByRef info As String) Handles PlusHost1.onContextOpened
        info = ct.CurrentInput
        ct.CurrentInput = ""
    End Sub
    Private Sub PlusHost1_onCtrlC(ByVal hwnd As Integer) Handles PlusHost1.onCtrlC

    End Sub
    ''' <summary>
    ''' After a silent run the stop button is disabled on the UI thread. For a script run, the hash
    ''' code of $error[0] is compared with _lasterr so the same error is not shown twice, 0 meaning
    ''' an empty $error. When $error[0] is not an ErrorRecord, $error[1] is used, and the message is
    ''' shown wrapped at 80 characters under the running script's name.
    ''' </summary>
    Private Sub PlusHost1_onExecutionEndSilentEvent(ByVal exec As PSP.RalleNix.PowerShell.PSPlusExec) Handles PlusHost1.onExecutionEndSilentEvent
        Try
            Me.BeginInvoke(New _StopButtonDisable(AddressOf StopButtonDisable))
            If GlobalVars.isScriptExecuting Then
                Dim hch As Integer = CType(exec.ExecuteCommandAndGetResultAsString("if ($error.Count -gt 0) { $error[0].GetHashCode() } else { 0 }"), Integer)
                If hch <> _lasterr AndAlso hch <> 0 Then
                    _lasterr = hch
                    Dim res = exec.ExecuteCommand("$error[0]")
                    If res IsNot Nothing Then
                        If res.Count > 0 Then
                            Dim p0 As PSObject = res(0)
                            If p0 IsNot Nothing Then
                                Dim er As ErrorRecord = Nothing
                                Dim terr = p0.BaseObject.GetType.Name.ToLower
                                Select Case terr
                                    Case "errorrecord"
                                        er = CType(p0.BaseObject, ErrorRecord)
                                    Case Else
                                        res = exec.ExecuteCommand("$error[1]")

                                        er = CType(res(0).BaseObject, ErrorRecord)
                                End Select

                                meMessageBox(WordWrap(er.Exception.Message, 80), GlobalVars.currentRunningScript, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        ' These flags are reset even after a logged exception, because they sit outside the Try
        ' block.
        Thread.Sleep(100)

        GlobalVars.bExecuteSilentWait = False

        GlobalVars.isScriptExecuting = False

        Return
    End Sub

    ''' <summary>
    ''' For each multiple of MaxLineLen, the first space at or after that position becomes a CRLF.
    ''' The number of passes is Len/MaxLineLen rounded by CInt, e.g. 170 characters at 80 gives 2
    ''' passes, breaking near positions 80 and 160.
    ''' </summary>
    Public Function WordWrap(ByVal Text As String, Optional ByVal MaxLineLen As Integer = 80)
        Dim i As Integer

        For i = 1 To CInt(Len(Text) / MaxLineLen)
            Text = Mid(Text, 1, MaxLineLen * i - 1) & Replace(Text, " ", vbCrLf, MaxLineLen * i, 1, CompareMethod.Text)

        Next

        Return Text

    End Function

    ''' <summary>
    ''' Called off the UI thread, it re-queues itself with the same arguments through BeginInvoke
    ''' and returns at once; on the UI thread it shows a MessageBoxEx owned by the form.
    ''' </summary>
    Public Sub meMessageBox(ByVal text As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Information, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1, Optional ByVal topMost As Boolean = False)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New _meMessageBox(AddressOf meMessageBox), text, caption, buttons, icon, defaultButton, topMost)
        Else

            DevComponents.DotNetBar.MessageBoxEx.Show(Me, text, caption, buttons, icon, defaultButton, topMost)
        End If
    End Sub

End Class
