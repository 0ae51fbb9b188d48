Imports DevComponents.DotNetBar

Partial Class PSPlusApp

    Public Delegate Sub onExecutionStartEventHandler()
    Public Delegate Sub onExecutionEndEventHandler()

    ''' <summary>
    ''' Shows or hides the tool window that holds ctrl: the DockContainerItem of the
    ''' PanelDockContainer ctrl sits in, and its Bar. A bar left without a visible tab is hidden.
    ''' </summary>
    Friend Sub ToggleBar(ByVal ctrl As Control, ByVal show As Boolean)
        Try
            Dim pdc As PanelDockContainer = TryCast(ctrl.Parent, PanelDockContainer)
            If pdc Is Nothing OrElse pdc.DockContainerItem Is Nothing Then Exit Sub
            Dim item As DockContainerItem = pdc.DockContainerItem
            Dim bar As Bar = TryCast(pdc.Parent, Bar)
            item.Visible = show
            If bar Is Nothing Then Exit Sub
            If show Then
                bar.Visible = True
                bar.SelectedDockContainerItem = item
            Else
                Dim anyVisible As Boolean = False
                For Each bi As BaseItem In bar.Items
                    If bi.Visible Then anyVisible = True
                Next
                If Not anyVisible Then bar.Visible = False
            End If
            bar.RecalcLayout()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Handles PlusHost.onInputLoop, raised on the host's thread at each prompt the user reaches:
    ''' the Variables window shows the session's variables, and the History window is rebuilt from
    ''' the session's history.
    ''' </summary>
    Private Sub PlusHost1_onInputLoop(ByVal exec As PSP.RalleNix.PowerShell.PSPlusExec) Handles PlusHost1.onInputLoop
        Try
            Dim result As System.Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject) = exec.ExecuteCommand("get-childitem variable:")
            UserControlVar.BeginInvoke(New RefreshInfo(AddressOf UserControlVar.RefreshInfo), result)
            UserControlCommandHistory.BeginInvoke(New MethodInvoker(AddressOf UserControlCommandHistory.UpdateList))
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a progress message in the status bar; an empty text clears it. With mode True the
    ''' status bar repaints at once, so the text shows while the caller keeps the thread busy.
    ''' Callable from any thread.
    ''' </summary>
    Friend Sub ShowProgressPanel(ByVal text As String, ByVal mode As Boolean)
        Try
            If InvokeRequired Then
                Me.BeginInvoke(New _ShowProgressPanel(AddressOf ShowProgressPanel), text, mode)
                Exit Sub
            End If
            LabelItemStatus.Text = text
            LabelItemStatus.Visible = text <> ""
            If mode Then BarStatus.Refresh()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts code at the caret of the active editor. When the selected tab holds no editor, a
    ''' new untitled .ps1 document is created first.
    ''' </summary>
    Friend Sub LoadTextInEditor(ByVal code As String)
        If InvokeRequired Then
            Me.Invoke(New _LoadTextInEditor(AddressOf LoadTextInEditor), code)
            Exit Sub
        End If
        Try
            Dim item As DockContainerItem = BarMainApp.SelectedDockContainerItem
            If _ActiveEditor Is Nothing OrElse item Is Nothing OrElse item.Control Is Nothing OrElse _
               item.Control.Controls.Count = 0 OrElse Not TypeOf item.Control.Controls(0) Is UserControlEditorBase Then
                CreateNewDocumentTab()
            End If
            _activeEdit.SelectedView.SelectedText = code
            _activeEdit.Focus()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a document for the host: path is a file name, or the text itself when asContent is
    ''' True; theTitle names the tab. Callable from any thread.
    ''' </summary>
    Friend Sub LoadDefaultDoc(ByVal path As String, ByVal asContent As Boolean, ByVal theTitle As String)
        If InvokeRequired Then
            Me.Invoke(New _LoadDefaultDoc(AddressOf LoadDefaultDoc), path, asContent, theTitle)
            Exit Sub
        End If
        OpenFile(path, asContent, theTitle)
    End Sub

    ''' <summary>
    ''' Runs scriptText in a new runspace and returns its output as text (through Out-String).
    ''' Errors reach the caller.
    ''' </summary>
    Friend Function RunScript(ByVal scriptText As String) As String
        Dim MyRunSpace As System.Management.Automation.Runspaces.Runspace = System.Management.Automation.Runspaces.RunspaceFactory.CreateRunspace()
        MyRunSpace.Open()
        Try
            Dim MyPipeline As System.Management.Automation.Runspaces.Pipeline = MyRunSpace.CreatePipeline()
            MyPipeline.Commands.AddScript(scriptText)
            MyPipeline.Commands.Add("Out-String")
            Dim results As System.Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject) = MyPipeline.Invoke()
            Dim sb As New System.Text.StringBuilder
            For Each obj As System.Management.Automation.PSObject In results
                sb.AppendLine(obj.ToString())
            Next
            Return sb.ToString
        Finally
            MyRunSpace.Close()
        End Try
    End Function

    ''' <summary>
    ''' Opens path in the main window (or selects its tab when it is open) and returns that tab.
    ''' </summary>
    Friend Shared Function OpenBreakpointFile(ByVal path As String) As DockContainerItem
        Dim app As PSPlusApp = GlobalVars._mainapp
        app.OpenFile(path, False, "", False)
        Dim index As Integer = app.CheckIfFileOpen(path)
        If index > -1 Then Return CType(app.BarMainApp.Items(index), DockContainerItem)
        Return app.BarMainApp.SelectedDockContainerItem
    End Function

    ''' <summary>
    ''' The options dialog saved its values: they are applied to the main window.
    ''' </summary>
    Friend Sub SettingsChanged()
        If InvokeRequired Then
            Me.Invoke(New _SettingsChanged(AddressOf SettingsChanged))
            Exit Sub
        End If
        ApplySettings()
    End Sub

    ''' <summary>
    ''' Shows the licence status dialog.
    ''' </summary>
    Friend Sub ShowLicenseStatus()
        Using dlg As New dlgLicenseStatus
            dlg.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' A dialog added a remoting configuration: the Remoting window reloads the list and the list
    ''' is saved.
    ''' </summary>
    Private Sub updateRemoteSetting()
        Try
            UserControlRemote.LoadRemoteSetting()
            PSP.Components.CodeExpansion.Database.SaveRemoteDatabase(_remotedatabasepath)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The console entered a remote runspace (Enter-PSSession): the status bar says so.
    ''' </summary>
    Private Sub ePushRunspace()
        If InvokeRequired Then
            Me.BeginInvoke(New _RemoteSpace(AddressOf ePushRunspace))
            Exit Sub
        End If
        LabelItemStatus.Text = "Remote session"
        LabelItemStatus.Visible = True
    End Sub

    ''' <summary>
    ''' The console left the remote runspace: the status bar note is cleared.
    ''' </summary>
    Private Sub ePopRunspace()
        If InvokeRequired Then
            Me.BeginInvoke(New _LocalSpace(AddressOf ePopRunspace))
            Exit Sub
        End If
        LabelItemStatus.Text = ""
        LabelItemStatus.Visible = False
    End Sub

    ''' <summary>
    ''' A modal dialog opens: the focus timers stop, so they do not take the focus from it.
    ''' </summary>
    Private Sub EnterThreadModalHandler(ByVal sender As Object, ByVal e As EventArgs)
        TimerSetFocus.Enabled = False
        TimerResetfocus.Enabled = False
    End Sub

    ''' <summary>
    ''' The modal dialog closed: TimerSetFocus hands the focus back to the selected tab.
    ''' </summary>
    Private Sub LeaveThreadModalHandler(ByVal sender As Object, ByVal e As EventArgs)
        If Not GlobalVars._isExiting Then TimerSetFocus.Enabled = True
    End Sub

    ''' <summary>
    ''' An exception no handler caught on the UI thread is logged, and the application goes on.
    ''' </summary>
    Private Sub ThreadExceptionHandler(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        CLog.WriteLog("Unhandled exception :" & e.Exception.Message & vbCrLf & e.Exception.Source & vbCrLf & e.Exception.StackTrace)
    End Sub

    ''' <summary>
    ''' An exception no handler caught on any thread is logged.
    ''' </summary>
    Private Sub UnhandledExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        CLog.WriteLog("Unhandled exception :" & Convert.ToString(e.ExceptionObject))
    End Sub

    ''' <summary>
    ''' Handles UserControlEditorBase.eCheckoutFile of every editor tab.
    ''' </summary>
    Private Sub Editor_CheckoutFile(ByVal sender As Object, ByVal path As String)
        eCheckoutFile(CType(sender, UserControlEditorBase), path)
    End Sub

    ''' <summary>
    ''' Creates the tray icon shown in mini mode; its menu is ContextMenuStripTray.
    ''' </summary>
    Private Sub CreateIconTip()
        ni = New System.Windows.Forms.NotifyIcon()
        ni.Icon = Me.Icon
        ni.Text = String.Format(_titleTemplate, "").Trim()
        ni.ContextMenuStrip = ContextMenuStripTray
        ni.Visible = True
    End Sub

    ''' <summary>
    ''' Adds the "new tab" item as the last tab of BarMainApp; selecting it creates a new document.
    ''' </summary>
    Private Sub CreateBlankTab()
        newtab = New DockContainerItem("DockContainerItemNewTab", "")
        newtab.Image = My.Resources.document_new
        newtab.Tooltip = "New Document"
        Dim dc As New PanelDockContainer()
        newtab.Control = dc
        BarMainApp.Items.Add(newtab)
        BarMainApp.RecalcLayout()
    End Sub

    ''' <summary>
    ''' True when the PowerShell engine (System.Management.Automation) can be loaded.
    ''' </summary>
    Private Function PSInstalled() As Boolean
        Try
            Return PSEngineVersion() IsNot Nothing
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Return False
        End Try
    End Function

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function PSEngineVersion() As Version
        Return GetType(System.Management.Automation.PSObject).Assembly.GetName().Version
    End Function

    ''' <summary>
    ''' Stops the window from redrawing until EndUpdate; every call must be paired with EndUpdate.
    ''' </summary>
    Friend Sub BeginUpdate()
        Try
            NativeAPI.Native.SendMessage(Me.Handle, &HB, 0, 0)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Friend Sub EndUpdate()
        Try
            NativeAPI.Native.SendMessage(Me.Handle, &HB, -1, 0)
            Me.Invalidate(True)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

End Class
