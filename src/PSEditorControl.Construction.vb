' Builds the PowerShell script editor control and moves debugger stops into the editor tab that
' holds the script being debugged. The constructor sets up the editor surface, adds the error
' layer and loads two toggle states from user settings. EnsureVisible can be called from any
' thread and reruns itself on the UI thread. It cleans a path taken from a command line, looks up
' or opens that file's tab, and hands the current step-mode flags to that tab's control before it
' switches that control's debugger.
Imports System.ComponentModel
Imports System.Management.Automation.Host
Imports System.Management.Automation.Language
Imports System.Management.Automation
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware
Imports ActiproSoftware.Text
Imports ActiproSoftware.Text.Parsing
Imports ActiproSoftware.Products.SyntaxEditor
Imports ActiproSoftware.Text.Implementation
Imports PSP.Components.EditorSnapin
Imports DevComponents.DotNetBar
Imports PSP.Components
Partial Friend Class PSEditorControl
    Inherits UserControlEditorBase

    Public Shared SavedFileName As String = ""

    ' Holds a reference to a language helper object.
    Private WithEvents languageHelper As PSP.Components.EditorSnapin.PSLanguage


#Region "IO-Control"
    ''' <summary>
    ''' Stores the parent application and untitled flag before InitializeComponent, so
    ''' designer-created parts can already use them; the DoEvents calls let pending UI messages run
    ''' during the slow setup.
    ''' </summary>
    Sub New(ByVal parent As PSPlusApp, ByVal isUntitled As Boolean)

        _parent = parent
        _isUntitled = isUntitled

        Application.DoEvents()


        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Initialisierungen nach dem Aufruf von InitializeComponent() hinzufügen.
        Me.SuspendLayout()

        SyntaxEditorMain.Dock = System.Windows.Forms.DockStyle.Fill
        SyntaxEditorMain.BringToFront()

        Application.DoEvents()

        AddErrorLayer()
        ' The checked states of both toggles come from saved user settings, not designer defaults.
        ButtonItem29.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.CertOnSave)
        Application.DoEvents()
        Dim i As Integer = 12
        Application.DoEvents()
        SyntaxCheckToolStripMenuItem.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SyntaxCheckOnOff)
        Me.ResumeLayout()

        ' The Run button shares the click handler of ButtonItem3.
        AddHandler ButtonItemRun.Click, AddressOf ButtonItem3_Click
    End Sub


#End Region

    ''' <summary>
    ''' The path argument is raw command text, and code is the statement text expected on the given
    ''' line.
    ''' </summary>
    Friend Sub EnsureVisible(ByVal path As String, ByVal line As Integer, ByVal code As String)
        ' Called from a non-UI thread, this marshals the same arguments to the UI thread and
        ' returns once that call has finished.
        If Me.InvokeRequired Then
            Me.Invoke(New _EnsureVisible(AddressOf EnsureVisible), path, line, code)
            Return
        End If

        ' For example, & ".\a.ps1" loses the ampersand, then the quotes and spaces, leaving
        ' .\a.ps1.
        If path.StartsWith("&") Then path = path.Substring(1)
        path = path.Replace("""", "").Replace("'", "").Trim
        ' A lone leading dot such as ". C:\x.ps1" becomes C:\x.ps1, while relative forms starting
        ' with .\ or .. are kept.
        If path.StartsWith(".") AndAlso Not path.StartsWith(".\") AndAlso Not path.StartsWith("..") Then path = path.Substring(1).Trim

        If Not System.IO.File.Exists(path) Then
            Return
        End If
        ' The result is an index into BarMainApp.Items, or -1 when no tab has the file.
        Dim i As Integer = _parent.CheckIfFileOpen(path)
        If i > -1 Then

            Dim cd As DevComponents.DotNetBar.DockContainerItem = CType(_parent.BarMainApp.Items(i), DevComponents.DotNetBar.DockContainerItem)
            Dim p As Panel = CType(cd.Control, Panel)
            Dim ctrl As PSEditorControl = CType(p.Controls(0), PSEditorControl)
            ' InStr returns 0 when the text is absent, so an open tab whose line no longer matches
            ' the code is not debugged and only reports a status.
            If InStr(ctrl.GetDocumentLineText(line), code) > 0 Then

                _parent.OpenFile(path)

                If ctrl IsNot Nothing Then
                    PlusHost.main.debugControl = ctrl
                    ctrl.ButtonState_Step()
                    ctrl.ButtonItemDebug.Enabled = True
                    ctrl.ButtonItemDebug.Checked = True
                    ctrl._isExecuting = True

                    ' Copies this control's step-mode flags so stepping carries on the same way in
                    ' the target tab before its debugger is toggled.
                    ctrl.ButtonItem12.Checked = ButtonItem12.Checked

                    ctrl._haltOnNextStep = _haltOnNextStep

                    ctrl.Cmd_ToggleDebugger()


                    Dim layer As SpanIndicatorLayer = SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement")

                    If Me._ScriptHasChanged Then
                        ctrl.WriteStatus(String.Format(My.Resources.Messages.debugError1, path).Replace("/n", vbCrLf), BasePSEditorControl.StatusTypes.Error, "")
                    End If
                End If
            Else
                If Me._ScriptHasChanged Then
                    ctrl.WriteStatus(String.Format(My.Resources.Messages.debugError2, path).Replace("/n", vbCrLf), BasePSEditorControl.StatusTypes.Error, "")
                End If
            End If

        Else
            ' The file was not open, so its index is only known after opening; this branch skips
            ' the line-text check.
            _parent.OpenFile(path)
            i = _parent.CheckIfFileOpen(path)
            Dim cd As DevComponents.DotNetBar.DockContainerItem = CType(_parent.BarMainApp.Items(i), DevComponents.DotNetBar.DockContainerItem)
            Dim p As Panel = CType(cd.Control, Panel)
            Dim ctrl As PSEditorControl = CType(p.Controls(0), PSEditorControl)


            If ctrl IsNot Nothing Then
                PlusHost.main.debugControl = ctrl
                ctrl.ButtonState_Step()
                ctrl.ButtonItemDebug.Enabled = True
                ctrl.ButtonItemDebug.Checked = True
                ctrl._isExecuting = True

                ctrl.ButtonItem12.Checked = ButtonItem12.Checked

                ctrl._haltOnNextStep = _haltOnNextStep


                Dim layer As SpanIndicatorLayer = SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement")

                ctrl.Cmd_ToggleDebugger()
            End If


        End If


    End Sub


End Class
