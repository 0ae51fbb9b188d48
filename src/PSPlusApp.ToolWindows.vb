' Handles the main ribbon form's tool-window and utility actions. View buttons pass a panel and
' their own Checked state to ToggleBar. Bookmark and breakpoint removals raised by the tool panels
' are sent to the open editor whose temp name matches, found by scanning BarMainApp's dock items.
' Other handlers open helper dialogs modally, and reload or reveal the file behind the shared
' _activeEdit editor; both skip the console, getting-started and web tabs. The navigation panes
' are restored from user settings, and delegate types with the signatures of the form's operations
' are declared at the end.
Imports PSP.Components.WER
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports System.Management.Automation
Imports System.IO

Partial Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region " API Declarations "

#End Region

#Region " Code for User Controls"

    ''' <summary>
    ''' Every view handler follows this pattern: the panel and the button's current Checked value go
    ''' to ToggleBar, which acts on the panel according to that flag.
    ''' </summary>
    Private Sub ButtonItemRemotingView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemRemotingView.Click
        ToggleBar(UserControlRemote, Me.ButtonItemRemotingView.Checked)
    End Sub

    Private Sub ButtonItemFindResultsView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemFindResultsView.Click
        Me.ToggleBar(Me.UserControlFindResults1, Me.ButtonItemFindResultsView.Checked)
    End Sub

    Private Sub ButtonItemHistoryView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemHistoryView.Click
        Me.ToggleBar(Me.UserControlCommandHistory, Me.ButtonItemHistoryView.Checked)
    End Sub

    Private Sub ButtonItemVariablesView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemVariablesView.Click
        Me.ToggleBar(Me.UserControlVar, Me.ButtonItemVariablesView.Checked)
    End Sub

    Private Sub ButtonItemSystemExplorerView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSystemExplorerView.Click
        ToggleBar(SystemExplorer, ButtonItemSystemExplorerView.Checked)
    End Sub

    Private Sub ButtonItemCallStackView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemCallStackView.Click
        ToggleBar(Me.UserControlCallStack1, Me.ButtonItemCallStackView.Checked)
    End Sub

    Private Sub ButtonItemBreakpointsView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemBreakpointsView.Click
        ToggleBar(UserControlBreakpoint1, Me.ButtonItemBreakpointsView.Checked)
    End Sub

    Private Sub ButtonItemBookmarksView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemBookmarksView.Click
        ToggleBar(UserControlBookmark1, Me.ButtonItemBookmarksView.Checked)
    End Sub

    ''' <summary>
    ''' Raised by the bookmark panel with the editor's temp name and the line as a string. CInt
    ''' converts the line, so a non-numeric value raises an InvalidCastException here.
    ''' </summary>
    Private Sub UserControlBookmark1_eRemoveBookmark(ByVal tempfile As String, ByVal line As String) _
Handles UserControlBookmark1.eRemoveBookmark
        Dim item As DevComponents.DotNetBar.BaseItem

        ' The loop does not stop at the first match, so every editor tab whose _mytempname equals
        ' tempfile is updated. For example, tempfile "a.tmp" with line "12" calls
        ' RemoveToggleBookmark(12) on each such editor.
        For Each item In Me.BarMainApp.Items
            ' Checking Count first keeps Controls(0) from being read on a container with no child
            ' controls; only tabs whose first child is an editor are considered.
            If TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls.Count > 0 Then
                If TypeOf TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0) _
                    Is UserControlEditorBase Then
                    If CType(TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0),  _
                             UserControlEditorBase)._mytempname = tempfile Then
                        'Only update the appropriate editor
                        CType(TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0),  _
                               UserControlEditorBase).RemoveToggleBookmark(CInt(line))
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same scan as the bookmark handler, but calls RemoveToggleBreakpoint on each editor whose
    ''' temp name matches.
    ''' </summary>
    Private Sub UserControlBreakpoint1_eRemoveBreakPoint(ByVal tempfile As String, ByVal line As String) _
Handles UserControlBreakpoint1.eRemoveBreakPoint
        Dim item As DevComponents.DotNetBar.BaseItem

        For Each item In Me.BarMainApp.Items
            If TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls.Count > 0 Then
                If TypeOf TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0) _
                   Is UserControlEditorBase Then
                    If CType(TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0),  _
                            UserControlEditorBase)._mytempname = tempfile Then
                        'Only update the appropriate editor
                        CType(TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0),  _
                                UserControlEditorBase).RemoveToggleBreakpoint(CInt(line))
                    End If
                End If
            End If
        Next

    End Sub
#End Region

#Region " Bar Menus "

    Private Sub ButtonItemCloneParams_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ButtonItemCloneParams.Click

        ' A new dialog instance is built on every click.
        Dim Dlg As New dlgCloneParam()

        If Dlg Is Nothing OrElse Dlg.IsDisposed Then
            Dlg = New dlgCloneParam()
        End If

        ' ShowDialog with this form as owner blocks until the dialog closes, keeping it modal over
        ' the main window.
        Dlg.ShowDialog(Me)
    End Sub

    Private Sub ButtonItemRegExEval_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ButtonItemRegExEval.Click

        ' A new validator dialog is created per click and shown modally below.
        Dim Dlg As New dlgRegExValidator()

        If Dlg Is Nothing OrElse Dlg.IsDisposed Then
            Dlg = New dlgRegExValidator()
        End If

        Dlg.ShowDialog(Me)
    End Sub

#End Region

#Region " Bar Toolbars "

    Private Sub ButtonItemNewGUID_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ButtonItemNewGUID.Click

        ' A new GUID dialog is created per click and shown modally, owned by this form.
        Dim Dlg As New dlgCreateGUID()

        If Dlg Is Nothing OrElse Dlg.IsDisposed Then
            Dlg = New dlgCreateGUID()
        End If

        Dlg.ShowDialog(Me)
    End Sub

#End Region

#Region " Other Handlers "

    ''' <summary>
    ''' Reloads the active editor's document from its file. If there are unsaved edits, the user is
    ''' asked first, and answering Yes discards those edits. Any exception is logged, not shown.
    ''' </summary>
    Private Sub ReloadFromDiskToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ReloadFromDiskToolStripMenuItem.Click

        Try

            ' Or evaluates all three Name lookups; if the selected tab is any one of these three,
            ' nothing is reloaded.
            If Me.BarMainApp.Items(Me.BarMainApp.SelectedDockTab).Name = "DockContainerItemConsole" _
              Or Me.BarMainApp.Items(Me.BarMainApp.SelectedDockTab).Name = "DockContainerItemGettingStarted" _
              Or Me.BarMainApp.Items(Me.BarMainApp.SelectedDockTab).Name = "DockContainerItemGettingWeb" Then
                Return
            End If

            ' _activeEdit is the editor field shared with the rest of the form; a document with no
            ' Filename is left untouched.
            If _activeEdit.Document.Filename IsNot Nothing Then
                Dim filepath As String = _activeEdit.Document.Filename
                'Do we need to save the file first?
                If _activeEdit.Document.Modified Then
                    ' MessageBoxEx returns a DialogResult; casting it to MsgBoxResult works for
                    ' this comparison because DialogResult.No and MsgBoxResult.No share the value
                    ' 7.
                    Dim Result As MsgBoxResult = CType(DevComponents.DotNetBar.MessageBoxEx.Show(Me, "Current document has been modified. " & _
                        "Are you sure you want to reload from disk?", "Reload from Disk", _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question), MsgBoxResult)
                    ' No keeps the current text; any other result reloads it.
                    If Result = MsgBoxResult.No Then
                        'do nothing
                        Return
                    Else
                        'yes reload
                        _activeEdit.Document.LoadFile(filepath, GlobalData.DetectEncoding(filepath))
                    End If
                Else
                    'Reload
                    _activeEdit.Document.LoadFile(filepath, GlobalData.DetectEncoding(filepath))
                End If
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Windows Explorer on the folder that holds the active document, using the same
    ''' three-tab exclusion as the reload handler.
    ''' </summary>
    Private Sub OpenContainingFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles OpenContainingFolderToolStripMenuItem.Click

        Try
            If Me.BarMainApp.Items(Me.BarMainApp.SelectedDockTab).Name = "DockContainerItemConsole" _
               Or Me.BarMainApp.Items(Me.BarMainApp.SelectedDockTab).Name = "DockContainerItemGettingStarted" _
               Or Me.BarMainApp.Items(Me.BarMainApp.SelectedDockTab).Name = "DockContainerItemGettingWeb" Then
                Return
            End If

            If _activeEdit.Document.Filename IsNot Nothing Then
                ' DirectoryInfo is built on the file path itself, so its Parent is the containing
                ' folder. For example, C:\scripts\test.ps1 gives C:\scripts, which becomes
                ' Explorer's argument.
                Dim dirInfo As New DirectoryInfo(_activeEdit.Document.Filename)
                Dim psi As New ProcessStartInfo
                If dirInfo IsNot Nothing Then
                    psi.Arguments = dirInfo.Parent.FullName()
                End If
                psi.FileName = "explorer.exe"

                ' Failures to start the process fall into the Catch and are only logged.
                Process.Start(psi)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub


#End Region

#Region " Methods "

    ''' <summary>
    ''' On the first run the GetLastAccessed flag is False. The Getting Started category is then
    ''' selected and the flag set to True, so later runs restore the category stored under
    ''' LastQCOpened. That value is also kept in GlobalVars._lastqcAccessed for the rest of the
    ''' program. Errors are logged and leave the panes as they were.
    ''' </summary>
    Private Sub GetUserSettingsNavigationPane1() 
        Try
            If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.GetLastAccessed) = True Then
                'get the last used category
                GlobalVars._lastqcAccessed = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.LastQCOpened)

                'select the last used category
                Me.QuickClickLibrary.selectItem(GlobalVars._lastqcAccessed)
            Else
                'always select first page
                Me.QuickClickLibrary.selectItem("Getting Started")

                'save the first time setting
                UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.GetLastAccessed, True)
            End If

            'always select this one because it is the most consistent
            Me.SystemExplorer.selectItem("My Computer")

  
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

#End Region

#Region " Delegates "

    ''' <summary>
    ''' Delegate types whose signatures match operations on this form; an instance can be passed to
    ''' Control.Invoke to run that operation on the form's thread.
    ''' </summary>
    Public Delegate Sub CheckFocus()
    Public Delegate Sub Message(ByVal text As String)
    ''' <summary>
    ''' ByRef lets the target replace the caller's collection, not just read it.
    ''' </summary>
    Public Delegate Sub RefreshInfo(ByRef result As Collection(Of PSObject))
    Public Delegate Sub SetConsoleTitle(ByVal text As String)
    Public Delegate Sub _ApplySettings()
    Public Delegate Sub _DefaultCursor()
    Public Delegate Sub _DeleteBarTabName(ByVal tabname As String)
    Public Delegate Sub _DisableMonitorTimer()
    Public Delegate Sub _DoF1()
    Public Delegate Sub _EnableMonitorTimer()
    Public Delegate Sub _HandleEditor()
    Public Delegate Sub _InsertSnippet(ByVal path As String)
    Public Delegate Sub _LoadDefaultDoc(ByVal path As String, ByVal asContent As Boolean, ByVal theTitle As String)
    Public Delegate Sub _LoadHelpWindow()
    Public Delegate Sub _LoadTextInEditor(ByVal code As String)
    Public Delegate Sub _LocalSpace()
    ''' <summary>
    ''' ByRef here too, so the target can change the caller's opacity value.
    ''' </summary>
    Public Delegate Sub _MyOpacity(ByRef value As Double)
    Public Delegate Sub _NextMatchingTab(ByVal tabname As String)
    Public Delegate Sub _RefreshSplash(ByVal text As String)
    Public Delegate Sub _RemoteSpace()
    Public Delegate Sub _RemoveInfo()
    Public Delegate Sub _SelectBarTab(ByVal index As Integer)
    Public Delegate Sub _SelectBarTabName(ByVal tabname As String)
    Public Delegate Sub _SetFontSize(ByVal size As Integer)
    Public Delegate Sub _SettingsChanged()
    Public Delegate Sub _ShowConsoleProperties()
    Public Delegate Sub _ShowHelpForTopic(ByVal topic As String)
    Public Delegate Sub _ShowPSSettings(ByVal index As Integer)
    Public Delegate Sub _ShowProgressPanel(ByVal text As String, ByVal mode As Boolean)
    Public Delegate Sub _StopButtonDisable()
    Public Delegate Sub _StopButtonEnable()
    Public Delegate Sub _UpdateHelpWindow()
    Public Delegate Sub _UpdatePrefPanel(ByVal element As String, ByVal setting As String)
    ''' <summary>
    ''' These two are the only delegates here with a return value; both yield a Size.
    ''' </summary>
    Public Delegate Function _UpdateSize() As System.Drawing.Size
    Public Delegate Function _UpdateSizeFixed() As System.Drawing.Size
    Public Delegate Sub _UseMenu1()
    Public Delegate Sub _UseMenu2()
    Public Delegate Sub _UseMenu3()
    Public Delegate Sub _WaitCursor()
    Public Delegate Sub _cmd_openprofile(ByVal path As String)
    Public Delegate Sub _meMessageBox(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton, ByVal topMost As Boolean)
    Public Delegate Sub _openFile(ByVal path As String)
    Public Delegate Sub _openWebPage(ByVal url As String)
    Public Delegate Sub _setListenTrigger(ByVal mode As Boolean)

#End Region

End Class
