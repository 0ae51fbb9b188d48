' Connects the events of the embedded PowerShell host (PlusHost1) and the console control (ct) to
' the ribbon form's windows, buttons and settings. Execution-start handlers enable the stop button
' and record the hash of the newest $error entry in _lasterr. The end handler restores any saved
' $DebugPreference, compares the hash again and, if a new script error appeared, opens the script
' and shows an error tooltip at the failing position. Host-ready starts the IntelliSense worker
' and RemoveInfo, which closes the splash and runs the one-time setup dialogs. The remaining
' handlers route tab completion to the host's match generators and map console keys and menu
' requests onto window state.
Imports System.Management.Automation.Runspaces
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports DevComponents.DotNetBar
Imports System.Management.Automation
Imports PSP.RalleNix.PowerShell
Imports PSP.ST.Components
Imports TracerX
Imports System.Xml.XPath
Imports System.IO
Imports Microsoft.PowerShell
Imports PSP.Components.CodeExpansion
Imports System.Drawing.Imaging
Imports ActiproSoftware.SyntaxEditor
Imports System.Reflection
Imports ActiproSoftware.ProductLicensing
Imports System.Management
Imports System.Web
Imports PSP.Library
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports PSP.pspsetup
Imports System.Drawing.Printing.PrintDocument
Imports System.Management.Automation.Language
Imports Microsoft.Data.Schema.ScriptDom.Sql
Imports PSP.Components.PlusHost
Imports PSP.Components.ObjectModelTools
Imports System.Globalization
Imports RTG = System.Reflection.TypeAttributes
Imports System.Reflection.Emit

Partial Friend Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Runs when a pipeline finishes. It undoes per-run debug state, clears GlobalVars.bExecuteWait
    ''' and raises the form's own onExecutionEnd. For script runs it then checks whether a new error
    ''' was added to $error and shows it in the matching editor. GlobalVars.isScriptExecuting is
    ''' cleared at the end, outside the Try, so it is reset even when a step above throws.
    ''' </summary>
    Private Sub PlusHost1_onExecutionEnd(ByVal exec As PSPlusExec) Handles PlusHost1.onExecutionEnd
        Try
            ' BeginInvoke queues the stop-button update on the form's thread and does not wait for
            ' it to finish.
            Me.BeginInvoke(New _StopButtonDisable(AddressOf StopButtonDisable))
            ' _debugpreference holds a $DebugPreference value saved before the run. An empty
            ' string means nothing was saved, so nothing is restored.
            If _debugpreference <> "" Then
                exec.ExecuteCommand("$debugpreference=""" & _debugpreference & """")
            End If
            If debugActive Then
                ' The host UI's last message is cleared only when a debug session ran and a
                ' preference value was restored.
                If _debugpreference <> "" Then
                    CType(PlusHost1.PSPlusHost.UI, PSP.RalleNix.PowerShell.PlusHostUserInterface).ClearLastMsg()
                End If
                debugActive = False
                GlobalVars._stepOut = False
            End If
            ' Clearing the saved value stops a later run from restoring a stale preference.
            _debugpreference = ""
            GlobalVars.bExecuteWait = False
            RaiseEvent onExecutionEnd()
            If GlobalVars.isScriptExecuting Then
                Dim err As Integer
                ' Returns the hash of the newest error record, or 0 when $error is empty. The
                ' string result is converted to Integer on assignment.
                err = exec.ExecuteCommandAndGetResultAsString("if ($error.Count -gt 0) { $error[0].GetHashCode() } else { 0 }")
                If err <> _lasterr AndAlso err <> 0 Then
                    _lasterr = err
                    Dim o As System.Collections.ObjectModel.Collection(Of PSObject)
                    o = exec.ExecuteCommand("$error[0]") 'o -> result of execution of the $error[0] variable
                    If Not o Is Nothing Then
                        If o.Count > 0 Then
                            If Not o(0) Is Nothing Then
                                Dim ot As String
                                Dim r As ErrorRecord 'r -> $error[0] ErrorRecord value
                                r = Nothing
                                ' Lowercasing the runtime type name lets the Select Case match
                                ' "errorrecord" whatever the name's casing.
                                ot = o(0).BaseObject.GetType.Name.ToLower()
                                Select Case ot
                                    Case "errorrecord"
                                        r = CType(o(0).BaseObject, ErrorRecord)
                                    Case Else
                                        ' When the newest $error entry is not an ErrorRecord, the
                                        ' entry before it is used instead.
                                        o = exec.ExecuteCommand("$error[1]") 'o -> result of execution of the $error[1] variable
                                        r = CType(o(0).BaseObject, ErrorRecord)
                                End Select
                                If (Not r Is Nothing) Then
                                    ' Only errors raised inside a script file have a ScriptName.
                                    ' Errors typed at the console leave it empty and get no
                                    ' tooltip.
                                    If (r.InvocationInfo.ScriptName <> "") Then
                                        OpenFile(r.InvocationInfo.ScriptName)
                                        ' OpenFile runs first so an editor exists for the path
                                        ' before GetEditorForPath looks it up.
                                        Dim ui As PSEditorControl = GetEditorForPath(r.InvocationInfo.ScriptName)
                                        If Not ui Is Nothing Then
                                            Dim sev As Integer = 1
                                            ' ScriptLineNumber counts from 1, and the editor line
                                            ' passed to ShowErrTooltip counts from 0. line and pos
                                            ' are Objects so the parsed Integers below can replace
                                            ' the defaults.
                                            Dim line As Object = r.InvocationInfo.ScriptLineNumber - 1
                                            Dim pos As Object = r.InvocationInfo.OffsetInLine
                                            Try
                                                ' Some messages carry their own "line:N char:M"
                                                ' position that differs from InvocationInfo, as
                                                ' parse errors do. The message position is used only
                                                ' when it contains "char:" and does not already name
                                                ' the invocation's own line and offset.
                                                If r.Exception.Message.ToLower.Contains("char:") Then
                                                    If Not r.Exception.Message.ToLower.Contains(r.InvocationInfo.ScriptLineNumber.ToString & " char:" & r.InvocationInfo.OffsetInLine.ToString) Then
                                                        Dim separators() As String
                                                        ReDim separators(0)
                                                        separators(0) = "char:"
                                                        ' The inner Substring takes the text before the last
                                                        ' " char:", and the colon found there marks the
                                                        ' start of the line number. The outer Substring runs
                                                        ' from two characters after that point up to the
                                                        ' next line feed. For a message starting "At line:3
                                                        ' char:15" followed by a line feed, the segment is
                                                        ' "3 char:15". Splitting it on "char:" gives "3 "
                                                        ' and "15", two parts, so the position is replaced.
                                                        If r.Exception.Message.ToLower.Substring(r.Exception.Message.ToLower.Substring(1, r.Exception.Message.ToLower.LastIndexOf(" char:")).LastIndexOf(":") + 2, r.Exception.Message.ToLower.Substring(r.Exception.Message.ToLower.Substring(1, r.Exception.Message.ToLower.LastIndexOf(" char:")).LastIndexOf(":") + 2).IndexOf(vbLf)).Split(separators, StringSplitOptions.RemoveEmptyEntries).Length = 2 Then
                                                            ' Continuing the example, pos becomes 15 - 1 = 14
                                                            ' and line becomes 3 - 1 = 2, both zero-based for
                                                            ' the editor.
                                                            pos = Integer.Parse(r.Exception.Message.ToLower.Substring(r.Exception.Message.ToLower.Substring(1, r.Exception.Message.ToLower.LastIndexOf(" char:")).LastIndexOf(":") + 2, r.Exception.Message.ToLower.Substring(r.Exception.Message.ToLower.Substring(1, r.Exception.Message.ToLower.LastIndexOf(" char:")).LastIndexOf(":") + 2).IndexOf(vbLf)).Split(separators, StringSplitOptions.RemoveEmptyEntries)(1).Trim) - 1
                                                            line = Integer.Parse(r.Exception.Message.ToLower.Substring(r.Exception.Message.ToLower.Substring(1, r.Exception.Message.ToLower.LastIndexOf(" char:")).LastIndexOf(":") + 2, r.Exception.Message.ToLower.Substring(r.Exception.Message.ToLower.Substring(1, r.Exception.Message.ToLower.LastIndexOf(" char:")).LastIndexOf(":") + 2).IndexOf(vbLf)).Split(separators, StringSplitOptions.RemoveEmptyEntries)(0).Trim) - 1
                                                        End If
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                ' If the message cannot be cut or parsed, for
                                                ' example because there is no line feed after the
                                                ' position, the error is logged. line and pos then
                                                ' keep their InvocationInfo values, and the tooltip
                                                ' is still shown.
                                                CLog.WriteLog("Error :" & ex.Message & vbCr + vbLf & ex.Source & vbCr + vbLf & ex.StackTrace)
                                            End Try
                                            ' Severity is always 1 here. PositionMessage is passed
                                            ' along with the message and the computed position.
                                            ui.ShowErrTooltip(r.Exception.Message, line, pos, r.InvocationInfo.PositionMessage, sev)
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCr + vbLf & ex.Source & vbCr + vbLf & ex.StackTrace)
        End Try
        ' Runs after the outer Try, so the script flag is cleared on every path.
        GlobalVars.isScriptExecuting = False
    End Sub

    ''' <summary>
    ''' Start event for silent executions. It enables the stop button and, for script runs, records
    ''' the error baseline that the end handler compares against.
    ''' </summary>
    Private Sub PlusHost1_onExecutionStartSilentEvent(ByVal exec As PSPlusExec) Handles PlusHost1.onExecutionStartSilentEvent
        Try
            Me.BeginInvoke(New _StopButtonEnable(AddressOf StopButtonEnable))
            If GlobalVars.isScriptExecuting Then
                ' The same hash query as the end handler, so the two values are directly
                ' comparable.
                _lasterr = exec.ExecuteCommandAndGetResultAsString("if ($error.Count -gt 0) { $error[0].GetHashCode() } else { 0 }")
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Start event for visible executions. bExecuteWait stays True until onExecutionEnd clears it,
    ''' and the form's own onExecutionStart is raised for its listeners.
    ''' </summary>
    Private Sub PlusHost1_onExecutionStart() Handles PlusHost1.onExecutionStart
        Try
            Me.BeginInvoke(New _StopButtonEnable(AddressOf StopButtonEnable))
            GlobalVars.bExecuteWait = True
            RaiseEvent onExecutionStart()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Receives the command text as well as the executor. It records the error baseline for script
    ''' runs and adds the command to the history list.
    ''' </summary>
    Private Sub PlusHost1_onExecutionStart2(ByVal exec As PSPlusExec, ByVal cmd As String) Handles PlusHost1.onExecutionStart2
        Try
            If GlobalVars.isScriptExecuting Then
                _lasterr = exec.ExecuteCommandAndGetResultAsString("if ($error.Count -gt 0) { $error[0].GetHashCode() } else { 0 }")
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCr + vbLf & ex.Source & vbCr + vbLf & ex.StackTrace)
        End Try
        ' A separate Try keeps a history failure from affecting the baseline, and a baseline
        ' failure from skipping the history.
        Try
            UserControlCommandHistory.UpdateListCmd(cmd)
            ' The whole history list is written to GlobalVars.historyfile after every command, so
            ' the file follows the list straight away.
            UserControlCommandHistory.SaveHistory(GlobalVars.historyfile)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCr + vbLf & ex.Source & vbCr + vbLf & ex.StackTrace)
        End Try
    End Sub
    Private Sub PlusHost1_onFocusBlock(ByVal mode As Boolean) Handles PlusHost1.onFocusBlock
        ' The same flag is set by ct_onKeepFocus, so both the host and the console can change
        ' whether the form avoids activation.
        GlobalVars._nodeactivate = mode
    End Sub

    ''' <summary>
    ''' face and size are ByRef outputs the host reads back for the console font.
    ''' </summary>
    Private Sub PlusHost1_onFontRequest(ByRef face As String, ByRef size As Integer) Handles PlusHost1.onFontRequest
        face = "Tahoma" 'console window font face
        Dim realfontsize As Integer
        realfontsize = ct.GetFontSize
        ' Sizes above 9 are scaled down by 1.4 and rounded when stored in the Integer. For
        ' example, 14 becomes 10 and 12 becomes 9, while 9 stays 9. The next line raises anything
        ' below 8 to 8, so 6 becomes 8.
        If realfontsize > 9 Then size = realfontsize / 1.4 Else size = realfontsize
        If size < 8 Then size = 8
    End Sub
#Region "راه اندازی کنسول , تنظیم ظاهر پوسته و تشخیص از ایجاد پوسته"
    Private Sub PlusHost1_onHostInitialize(ByVal exec As PSPlusExec) Handles PlusHost1.onHostInitialize
        Dim oo As System.Collections.ObjectModel.Collection(Of PSObject)
        ' Snapshots every variable that exists at host start-up. UserControlVar keeps these as the
        ' system set.
        oo = exec.ExecuteCommand("get-childitem variable:")
        UserControlVar.SetSystemVars(oo)
    End Sub


    ''' <summary>
    ''' Runs once the host is ready. It marks the form as loaded, shows the console cursor, starts
    ''' IntelliSense loading in the background and hands the rest of start-up to RemoveInfo.
    ''' </summary>
    Private Sub PlusHost1_onHostReady() Handles PlusHost1.onHostReady
        CLog.WriteLog("starting code completion thread")
        GlobalVars._formloaded = True
        ct.ShowCursor()
        ' RunWorkerAsync throws if the worker is already running, so it is started only when idle.
        If Not BackgroundWorkerInitISense.IsBusy Then
            BackgroundWorkerInitISense.RunWorkerAsync()

        End If
        CLog.WriteLog("host has initialized")
        RemoveInfo()
    End Sub
    ''' <summary>
    ''' If called off the UI thread, Invoke re-enters this method on the form's thread and waits for
    ''' it. There, pending messages are pumped and the thread pauses 50 ms. Then the LearningCenter
    ''' is built, its button is enabled and its web help is initialised, in that order.
    ''' </summary>
    Private Sub LoadHelpWindow()
        If Me.InvokeRequired Then
            Me.Invoke(New _LoadHelpWindow(AddressOf LoadHelpWindow))
        Else
            Application.DoEvents()
            System.Threading.Thread.Sleep(50)
            CLog.WriteLog("creating help window")
            helpform = New LearningCenter(Me)
            CLog.WriteLog("enabling help UI")
            ButtonItemE2.Enabled = True
            CLog.WriteLog("initializing Learning Center")
            helpform.WebHelp1.DoInit()
            CLog.WriteLog("Learning Center initialized")
        End If
    End Sub

    ''' <summary>
    ''' Finishes start-up on the UI thread. It starts TimerHostReady, closes the splash and runs
    ''' either the returning-user setup or the first-run path.
    ''' </summary>
    Private Sub RemoveInfo()
        Try
            If Me.InvokeRequired Then
                ' Invoke runs the method again on the UI thread. Exit Sub stops the calling thread
                ' from doing the same work a second time.
                Me.Invoke(New _RemoveInfo(AddressOf RemoveInfo))
                Exit Sub
            Else
                ' TimerHostReady is armed to fire 1.2 s later.
                TimerHostReady.Interval = 1200
                TimerHostReady.Enabled = True
            End If
            Try
                GlobalVars.splash.Close()
                If ButtonItemProfiles.Enabled = False Then
                    If GlobalVars.bFirstRun = False Then
                        Try
                            ' The remoting dialog appears only when this setting is True and the
                            ' Remote table has no rows. The checkbox state is written back to the
                            ' same setting.
                            If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DoNotAskSetupRemoting) Then
                                Dim rdb As Data.DataSet
                                rdb = Database.GetRemoteDatabase
                                If rdb.Tables("Remote").Rows.Count = 0 Then
                                    Dim _dlgRemoting As New dlgRemoting
                                    AddHandler _dlgRemoting.updateRemoteSetting, AddressOf updateRemoteSetting
                                    _dlgRemoting.ShowDialog()
                                    UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.DoNotAskSetupRemoting, _dlgRemoting.chkDoNotAskAgain.Checked)
                                End If
                            End If
                            UserControlRemote.LoadRemoteSetting()
                            ' The SQL Explorer pane comes back with its saved servers, as the
                            ' welcome wizard's Finish sets it up on the first start.
                            SystemExplorer.UserControlSQLExplorer1.setupsqlrs()
                            SystemExplorer.UserControlSQLExplorer1.Enabled = True
                            ' The embedded-script warning is shown while its setting is True. The
                            ' dialog's checkbox then decides whether it is shown again.
                            If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning) Then
                                Dim d As New dlgAskEmbeddedScript
                                d.ShowDialog()
                                UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning, d.CheckBox1.Checked)
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Exception in Load: " & ex.Message & vbCr & vbLf & ex.Source & vbCr & vbLf & ex.StackTrace)
                        End Try
                    Else
                        Try
                            ' First-run path. It restores the cursor, loads the remote settings
                            ' and waits, pumping messages, while the engine is still in
                            ' RunDirtyRunspace before opening the welcome wizard.
                            Cursor = Cursors.Default
                            UserControlRemote.LoadRemoteSetting()
                            While PlusHost1.EngineState = PlusHost.HostEngineState.RunDirtyRunspace
                                Application.DoEvents()
                            End While
                            LoadWelcomeWizard()
                        Catch ex As Exception
                            CLog.WriteLog("Exception in Load: " & ex.Message & vbCr & vbLf & ex.Source & vbCr & vbLf & ex.StackTrace)
                        End Try
                    End If
                End If
                ButtonItemProfiles.Enabled = True
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCr + vbLf & ex.Source & vbCr + vbLf & ex.StackTrace)
            End Try
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCr + vbLf & ex.Source & vbCr + vbLf & ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Sets the image of one preference button from a preference value. It is marshalled to the UI
    ''' thread with BeginInvoke. An element name outside the listed six is ignored.
    ''' </summary>
    Private Sub UpdatePrefPanel(ByVal element As String, ByVal setting As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New _UpdatePrefPanel(AddressOf UpdatePrefPanel), element, setting)
            Exit Sub
        End If
        Dim _bi As DevComponents.DotNetBar.ButtonItem
        Select Case element
            Case "debug"
                _bi = ButtonItemPrefDebug
            Case "error"
                _bi = ButtonItemPrefError
            Case "progress"
                _bi = ButtonItemPrefProgress
            Case "verbose"
                _bi = ButtonItemPrefVerbose
            Case "warn"
                _bi = ButtonItemPrefWarning
            Case "confirm"
                _bi = ButtonItemPrefConfirm
            Case Else
                Exit Sub
        End Select
        With _bi
            ' The image is chosen from the lowercased setting. A value that matches no case leaves
            ' the button's current image in place.
            Select Case setting.ToLower
                Case 3, "stop"
                    .Image = My.Resources.pref_stop
                Case "high"
                    .Image = My.Resources.pref_high
                Case 2, "inquire"
                    .Image = My.Resources.pref_confirm
                Case "medium"
                    .Image = My.Resources.pref_med
                Case 1, "continue"
                    .Image = My.Resources.pref_cont
                Case "low"
                    .Image = My.Resources.pref_low
                Case 0, "silentlycontinue"
                    .Image = My.Resources.pref_contsilently
                Case "none"
                    .Image = My.Resources.pref_none
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Returns focus to the form only when the console currently holds it.
    ''' </summary>
    Private Sub PRV_CheckFocus()
        If ct.hasFocus Then
            ct.SetFocus(Me.Handle)
        End If
    End Sub
#End Region
    Private Sub PlusHost1_onIntelliModeChange(ByVal value As Boolean) Handles PlusHost1.onIntelliModeChange
        ' A mode change makes the variable panel ignore the next IntelliSense event it receives.
        UserControlVar.SkipNextIntellisenseEvent()
    End Sub
    Private Sub PlusHost1_onIntellisenseSettingChange(ByVal enabled As Boolean) Handles PlusHost1.onIntellisenseSettingChange
    End Sub
    ''' <summary>
    ''' While matches are being generated the wait cursor is shown, and the default cursor comes
    ''' back afterwards. Both changes are queued to the form's thread.
    ''' </summary>
    Private Sub PlusHost1_onMatchGeneration(ByVal active As Boolean) Handles PlusHost1.onMatchGeneration
        If active Then
            Me.BeginInvoke(New _WaitCursor(AddressOf PRV_WaitCursor))
        Else
            Me.BeginInvoke(New _DefaultCursor(AddressOf PRV_DefaultCursor))
        End If

    End Sub
    Private Sub PlusHost1_onMOWPresent() Handles PlusHost1.onMOWPresent
        'Not used in PRV
    End Sub
    Private Sub PlusHost1_onNativeAppEnd(ByVal name As String, ByVal pid As Integer) Handles PlusHost1.onNativeAppEnd
        Me.BeginInvoke(New SetConsoleTitle(AddressOf _SetConsoleTitle), "EXTERNAL: " & name)
    End Sub
    Private Sub PlusHost1_onNativeAppStart(ByVal name As String, ByVal pid As Integer) Handles PlusHost1.onNativeAppStart
        ' A run of ntvdm.exe is titled "16Bit Application" in place of its path.
        If Path.GetFileName(name).ToLower = "ntvdm.exe" Then
            name = "16Bit Application"
        End If
        Me.BeginInvoke(New SetConsoleTitle(AddressOf _SetConsoleTitle), "EXTERNAL: " & name)
    End Sub
    ''' <summary>
    ''' Records each profile's text under its id in GlobalVars._profilesetting. A failing Add is
    ''' logged, and cancel is left unchanged.
    ''' </summary>
    Private Sub PlusHost1_onProfileAdded(ByVal text As String, ByVal id As Integer, ByRef cancel As Boolean) Handles PlusHost1.onProfileAdded
        Try
            GlobalVars._profilesetting.Add(id, text)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCr + vbLf & ex.Source & vbCr + vbLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Called during start-up to change the splash message. Both Refresh calls repaint at once,
    ''' without waiting for the message loop.
    ''' </summary>
    Public Sub RefreshSplash(ByVal text As String)
        GlobalVars.splash.msg.Text = text
        GlobalVars.splash.msg.Refresh()
        GlobalVars.splash.Refresh()
    End Sub
    Private Sub PlusHost1_onTitleChange(ByVal Text As String) Handles PlusHost1.onTitleChange
        Me.BeginInvoke(New SetConsoleTitle(AddressOf _SetConsoleTitle), Text)
    End Sub
    ''' <summary>
    ''' Provides custom handling of a TAB key given a line of text. [Version 1.0.1]
    ''' </summary>
    ''' <param name="cancel">If True (default), the normal TAB processing within the engine is cancelled.</param>
    ''' <param name="_SpecialCharPressed">Normally 'TAB or '-', but could be other characters if this function is called from other logic.  For example, '.' if period suggestions are enabled (via the ShowMembers property).</param>
    ''' <param name="input">The "partial line" of text before the cursor, usually retrieved by calling GetPartialLine.</param>
    ''' <param name="addquotes">Determines if the returned match will have quotes added by the caller.  If the match is a file and this is set to True, the match will have quotes added.</param>
    ''' <param name="matchset">Optionally, this subroutine can provide a set of possible matches by reference.</param>
    ''' <remarks>This can be used as a "black box" to replace the default TAB processing, or can check for special cases and call the base handling.</remarks>
    Private Sub PlusHost1_overrideTabCompletion(ByRef cancel As Boolean, ByVal _specialCharPressed As String, ByVal input As String, ByVal exec As PSPlusExec, ByRef addQuotes As Boolean, ByRef matchset() As String, ByRef matchtype As PlusHost.matchsettype, ByRef lastword As String) Handles PlusHost1.overrideTabCompletion


        ' arrayidx and quotechar are filled by GetLastWord. quotechar is non-empty when the cursor
        ' is inside a quoted string.
        Dim arrayidx As Integer
        Dim _returnobjects As Boolean
        Dim bfirstword As Object
        Dim quotechar As String
        arrayidx = 0
        _returnobjects = False
        quotechar = ""
        ' The outputs are reset first, so the caller sees no match set and an unknown type unless
        ' a branch fills them.
        matchset = Nothing
        matchtype = PlusHost.matchsettype.unknown
        'Get the last word
        lastword = PlusHost1.GetLastWord(input, arrayidx, quotechar)
        'If there are no words before the last one, the above function returns
        'the same word twice, or possibly, it returns an empty string
        'in both cases, the array index is zero.  
        bfirstword = arrayidx = 0  'This variable gives us an easy way to check for the first command.
        ' The current culture is passed on so the match generators can compare and sort names in
        ' it.
        Dim userCI As CultureInfo = CultureInfo.CurrentCulture

        ' A word that begins with a dash is always handled as a parameter name, whatever key was
        ' pressed. For example, Tab after "-Recu" takes the "-" branch.
        If lastword.StartsWith("-") Then
            _specialCharPressed = "-"
        End If


        Select Case _specialCharPressed
            ' Tab tries three generators in order, each only if the one before returned Nothing:
            ' cmdlet names, then file names, then completion based on the input line. Quotes are
            ' offered except for the last kind.
            Case vbTab
                addQuotes = True
                If PlusHost1.IsCmdlet(lastword, _returnobjects) Then
                    matchset = PlusHost1.GenerateMatchSetOfCmdlets(lastword, _returnobjects, exec, userCI)
                    matchtype = PlusHost.matchsettype.cmdlet
                End If
                If matchset Is Nothing Then
                    matchset = PlusHost1.GenerateMatchSetOfFiles(lastword, exec, userCI, bfirstword)
                    matchtype = PlusHost.matchsettype.files
                End If
                If matchset Is Nothing Then
                    matchset = PlusHost1.GenerateMatchSetFromCmdlet(input, lastword, exec)
                    matchtype = PlusHost.matchsettype.tabcompletion
                    addQuotes = False
                End If
                cancel = True 'cancel the keystroke from entering the buffer
            Case "-"
                matchset = Nothing
                matchtype = PlusHost.matchsettype.unknown
                ' Inside a quoted string a dash gets no matches. cancel is still set and the
                ' method returns.
                If (quotechar = """") Or (quotechar = "'") Then
                    cancel = True
                    Exit Sub
                End If
                ' After a dash, the whole input is passed so the generator can find the parameters
                ' of the command on the line.
                If lastword.StartsWith("-") Then
                    matchset = PlusHost1.GenerateMatchSetFromCmdlet(input, lastword, exec)
                    matchtype = PlusHost.matchsettype.switch
                    cancel = True
                    Exit Sub
                End If
                If PlusHost1.IsCmdlet(lastword, _returnobjects) Then
                    matchset = PlusHost1.GenerateMatchSetOfCmdlets(lastword, _returnobjects, exec, userCI)
                    matchtype = PlusHost.matchsettype.cmdlet
                End If
                cancel = True 'cancel the keystroke from entering the buffer
            Case "."
                matchset = Nothing
                matchtype = PlusHost.matchsettype.objectmodel
                ' A period inside quotes gets no member list. Outside quotes, the input line is
                ' passed to build object-model matches.
                If (quotechar = """") Or (quotechar = "'") Then
                    cancel = True
                    matchset = Nothing
                    Exit Sub
                End If
                matchset = PlusHost1.GenerateMatchSetFromCmdlet(input, lastword, exec)
                matchtype = PlusHost.matchsettype.objectmodel
                cancel = True 'cancel the keystroke from entering the buffer
        End Select
    End Sub
#Region "رویداد های کنسول های مختلف"
    ''' <summary>
    ''' Alt+Enter switches between maximised and normal. A minimised window is left as it is.
    ''' </summary>
    Private Sub ConsoleControl1_onALTENTER() Handles ct.onALTENTER
        If Me.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Normal
        Else
            If Me.WindowState = FormWindowState.Normal Then
                Me.WindowState = FormWindowState.Maximized
            End If
        End If
    End Sub


    Private Sub ConsoleControl1_onCursorKey(ByVal keycode As System.Windows.Forms.Keys, ByRef cancel As Boolean) Handles ct.onCursorKey
        Select Case keycode
            Case Keys.Up
            Case Keys.Right
            Case Keys.Down
        End Select
    End Sub
    Private Sub ConsoleControl1_onDoubleClick() Handles ct.onDoubleClick
        Dim ds As Boolean = True
        Dim shift As Boolean = System.Windows.Forms.Control.ModifierKeys = Keys.Shift
        If ct.QuickEditMode Then
            ds = False
        End If
        If ds Or shift Then
            Exit Sub
        End If
    End Sub
    Private Sub ConsoleControl1_onEnter() Handles ct.onEnter
        ' Enter in the console calls ReleaseHost on the host.
        PlusHost1.ReleaseHost()
    End Sub
    Private Sub ConsoleControl1_onExit() Handles ct.onExit
        ' With Shift held, exit closes the form; with Ctrl held, it does nothing; otherwise it
        ' toggles the display mode. The local Boolean ct hides the ct console field inside this
        ' method.
        Dim ds As Boolean = System.Windows.Forms.Control.ModifierKeys = Keys.Shift
        Dim ct As Boolean = Control.ModifierKeys = Keys.Control
        If ds Then
            Me.Close()
            Exit Sub
        End If
        If ct Then
            Exit Sub
        End If
        ToggleDisplayMode()

    End Sub
    ''' <summary>
    ''' F11 inserts a snippet and F1 opens help, and both consume the key. Other function keys keep
    ''' cancel unchanged.
    ''' </summary>
    Private Sub ConsoleControl1_onFunctionKey(ByVal keycode As System.Windows.Forms.Keys, ByRef cancel As Boolean) Handles ct.onFunctionKey
        Select Case keycode
            Case Keys.F11
                cancel = True
                PlusHost1.InsertSnippet()
            Case Keys.F1
                cancel = True
                DoF1()
        End Select
    End Sub
    ''' <summary>
    ''' data works both ways. Set requests read it, and Get requests write the answer into it.
    ''' </summary>
    Private Sub ConsoleControl1_onMenuRequest(ByVal request As PSP.ST.Components.ConsoleControl.Request, ByRef data As Integer) Handles ct.onMenuRequest
        Select Case request
            Case ConsoleControl.Request.ExitMiniMode
                ToggleDisplayMode()
            Case ConsoleControl.Request.SetAlywaysOnTop
                If data = 0 Then
                    Me.TopMost = False
                Else
                    Me.TopMost = True
                End If
            Case ConsoleControl.Request.GetAlwaysOnTop
                If Me.TopMost Then data = 1 Else data = 0
            Case ConsoleControl.Request.SetOpacity
                ' Opacity uses a 0–100 scale in data: 80 becomes 0.8, and Opacity 0.75 is returned
                ' as 75.
                Me.Opacity = data / 100
            Case ConsoleControl.Request.GetOpacity
                data = Me.Opacity * 100
            Case ConsoleControl.Request.GetHwnd
                data = CType(Me.Handle, Integer)
            Case ConsoleControl.Request.ResetVariableToolWindows
                ' Works as a toggle. A visible variable bar is hidden, and a hidden one is reset
                ' through ResetVariableToolWindows.
                If TryCast(UserControlVar.Parent.Parent, DevComponents.DotNetBar.Bar).Visible Then
                    TryCast(UserControlVar.Parent.Parent, DevComponents.DotNetBar.Bar).Hide()
                Else
                    ResetVariableToolWindows()
                End If
            Case ConsoleControl.Request.GetVariableState
                If TryCast(UserControlVar.Parent.Parent, DevComponents.DotNetBar.Bar).Visible Then
                    ' -1 means the variable bar is visible and 0 means it is hidden.
                    data = -1
                Else
                    data = 0
                End If

        End Select
    End Sub
    Private Sub ConsoleControl1_onTrigger(ByVal key As String, ByRef cancel As Boolean) Handles ct.onTrigger
        ' After library solutions were offered, Tab moves focus into the selected tree and uses up
        ' the flag. Every other trigger clears the flag and is passed to the host.
        If (key = vbTab AndAlso Me._returnSolutions) Then
            Dim selectedPanel As TreeViewSelector = Me.QuickClickLibrary.NavSelectedPanel
            If selectedPanel IsNot Nothing Then
                selectedPanel.TreeView1.Focus()
                Me._returnSolutions = False
                Return
            End If
        End If
        Me._returnSolutions = False
        Me.PlusHost1.ProcessTrigger(key)
    End Sub

    ''' <summary>
    ''' When quick edit turns off, both the persistent and the one-time quick-edit buttons are
    ''' unchecked.
    ''' </summary>
    Private Sub ConsoleControl1_QuickEditModeChanged(ByVal active As Boolean) Handles ct.QuickEditModeChanged
        If active Then
            Me.ButtonItemQuickEdit.Checked = True
        Else
            Me.ButtonItemQuickEdit.Checked = False
            Me.ButtonItemQuickEditOnce.Checked = False
        End If
    End Sub
    Private Sub ct_onTitleChange(ByVal text As String) Handles ct.onTitleChange
        Me.BeginInvoke(New SetConsoleTitle(AddressOf _SetConsoleTitle), text)
    End Sub
    Private Sub ConsoleControl1_onOneQuickEditDone() Handles ct.onOneQuickEditDone
        Me.ButtonItemQuickEditOnce.Checked = False
    End Sub
    Private Sub ct_onClipCopy() Handles ct.onClipCopy
        CopyToClipboard()
    End Sub
    Private Sub ct_onESC() Handles ct.onESC
        Me.PlusHost1.ESCDelete()
    End Sub
    Private Sub ct_onKeepFocus(ByVal mode As Boolean) Handles ct.onKeepFocus
        GlobalVars._nodeactivate = mode
    End Sub
    Private Sub ct_onPrintScreen() Handles ct.onPrintScreen
        ' Only starts TimerPrintScreen, so the capture runs later on the timer's tick.
        TimerPrintScreen.Enabled = True
    End Sub
    Private Sub ct_onCtrlC(ByRef cancel As Boolean) Handles ct.onCtrlC
        Try
            ' cancel is True only when the host is waiting at a normal prompt, is not in a
            ' continuation prompt and is not executing, and the Ctrl+C-for-clipboard setting is
            ' on. Any exception here gives False.
            cancel = ((PlusHost1.EngineState = PlusHost.HostEngineState.WaitPrompt) And Not PlusHost1.isContinuePrompt) And Not PlusHost1.isExecuting And UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AllowCtrlCForClip)
        Catch ex As Exception
            cancel = False
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Undoes ct_onPropertyPageShow. It reapplies colours, removes the cover and re-enables the
    ''' settings button. The quick-edit button is then synced with the console, and the state is
    ''' saved to QuickEditEnabled.
    ''' </summary>
    Private Sub ct_onPropertyPageExit() Handles ct.onPropertyPageExit
        AdjustColor()
        ct.CoverHide()
        Me.ButtonItemConsoleSetting.Enabled = True
        If ct.QuickEditMode Then
            Me.ButtonItemQuickEdit.Checked = True
        Else
            Me.ButtonItemQuickEdit.Checked = False
        End If
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.QuickEditEnabled, Me.ButtonItemQuickEdit.Checked)
    End Sub
    Private Sub ct_onPropertyPageShow(ByRef cancel As Boolean) Handles ct.onPropertyPageShow
        ' The cover stays up until onPropertyPageExit calls CoverHide.
        ct.CoverShow()
    End Sub
#End Region


End Class
