' Remote execution in the running program: remoting configurations in the Remoting window, the
' interactive session, remote runs of library entries and the computer picker. The remote
' endpoint of this machine is the engine stand-in's (localhost runs in a separate pwsh); the
' directory is the local one stubs/ldap/start-ldap.sh starts (domain psp.local on localhost).
Imports System.Text.RegularExpressions
Imports PSP.Components.CodeExpansion
Imports PSP.Components.PlusHost

<Collection("App")>
Public Class RemoteTests
    Private ReadOnly _app As AppFixture

    Public Sub New(ByVal app As AppFixture)
        _app = app
    End Sub

    ''' <summary>
    ''' Runs code that opens modal windows and answers them in order: on each timer tick the newest
    ''' open modal form (message boxes are forms too; their Text is the caption), if no step has
    ''' acted on it yet, goes to the next step. A window left waiting over 5 s, or with no step
    ''' left, is closed. Returns the captions of the windows seen.
    ''' </summary>
    Friend Shared Function Answer(run As Action, ParamArray steps() As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of String)
        Dim forms As New List(Of Form)
        Dim queue As New Queue(Of Action(Of Form))(steps)
        Dim last As Form = Nothing
        Dim since As Date = Date.Now
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                               If f Is Nothing Then Return
                               If f Is last Then
                                   If Date.Now.Subtract(since).TotalSeconds > 5 Then f.Close()
                                   Return
                               End If
                               last = f
                               since = Date.Now
                               seen.Add(f.Text)
                               forms.Add(f)
                               ' Run outside Tick: a timer does not tick again while its handler waits in a
                               ' nested dialog.
                               Dim s = If(queue.Count > 0, queue.Dequeue(), CloseIt)
                               f.BeginInvoke(Sub() s(f))
                           End Sub
        t.Start()
        Try
            run()
        Finally
            t.Stop()
            t.Dispose()
            ' Disposed here, not by the finalizer, which fails on Mono for a form that had an owner.
            ' A file dialog's form is kept: the program shows the same dialog again.
            For Each f In forms
                If f.GetType.DeclaringType IsNot GetType(CommonDialog) Then f.Dispose()
            Next
        End Try
        Return seen
    End Function

    ''' <summary>Calls a private event handler of a control as its button or menu would.</summary>
    Friend Shared Sub Click(target As Object, handler As String)
        target.GetType().GetMethod(handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(target, New Object() {Nothing, EventArgs.Empty})
    End Sub

    Private Shared ReadOnly CloseIt As Action(Of Form) = Sub(f) f.Close()

    Private ReadOnly Property Remoting() As UserControlRemote
        Get
            Return _app.App.UserControlRemote
        End Get
    End Property

    ''' <summary>Clicks a button of the program and answers the windows it opens, in order.</summary>
    Private Function Press(ByVal button As Object, ParamArray steps() As Action(Of Form)) As List(Of String)
        Return _app.Ui(Function() Answer(Sub() _app.Click(button), steps))
    End Function

    ''' <summary>Selects the configuration of that name in the Remoting window, as a click on its row does.</summary>
    Private Sub Pick(ByVal name As String)
        _app.Ui(Sub()
                    Remoting.DataGridViewXRemote.ClearSelection()
                    Remoting.DataGridViewXRemote.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = name).Selected = True
                End Sub)
    End Sub

    Private Function Names() As String()
        Return _app.Ui(Function() Remoting.DataGridViewXRemote.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray)
    End Function

    ''' <summary>Fills the set-up dialog and presses OK.</summary>
    Private Shared Function Setup(ByVal name As String, ByVal computers As String, ByVal credentials As Integer) As Action(Of Form)
        Return Sub(f)
                   Dim d = CType(f, dlgRemoteSetup)
                   d.TextBoxXSetupName.Text = name
                   d.TextBoxXComputers.Text = computers
                   d.ComboBoxExCredentials.SelectedIndex = credentials
                   d.OK_Button.PerformClick()
               End Sub
    End Function

    ''' <summary>The first line of what a console line gave.</summary>
    Private Shared Function FirstLine(ByVal output As String) As String
        Return output.Split({vbCrLf}, StringSplitOptions.None)(0).Trim
    End Function

    ''' <summary>Waits until the console is back at a prompt whose line starts so; returns all it shows.</summary>
    Private Function AtPrompt(ByVal start As String) As String
        Dim text As String = ""
        AppFixture.Within(60, Function()
                                  text = _app.ConsoleText
                                  Dim last As String = text.Split({vbCrLf}, StringSplitOptions.None).LastOrDefault(Function(l) l.Trim <> "")
                                  Return main.EngineState = main.EngineStateMode.InputLoop AndAlso last IsNot Nothing AndAlso last.StartsWith(start)
                              End Function)
        Return text
    End Function

    ' Job: keep remoting configurations. Configurations added with the Add button and its dialog
    ' are listed and kept in the order the move buttons give; the exit's save writes them to
    ' remote.bin and a start reads them back; Delete removes one only when answered Yes.
    <Fact>
    Public Sub ConfigurationsAreAddedOrderedSavedAndDeleted()
        Press(Remoting.ToolStripButtonAdd, Sub(f)
                                                  Dim d = CType(f, dlgRemoteSetup)
                                                  d.TextBoxXSetupName.Text = "Lab A"
                                                  d.TextBoxXComputers.Text = "srv1, srv2" & vbCrLf & "srv3"
                                                  d.ComboBoxExCredentials.SelectedIndex = 2
                                                  d.TextBoxXUsername.Text = "CORP\admin"
                                                  d.CheckBoxSavePassword.Checked = True
                                                  d.TextBoxXPassword.Text = "s3cret"
                                                  d.TextBoxXPort.Text = "5986"
                                                  d.CheckBoxUseSSL.Checked = True
                                                  d.ComboBoxExAuthentication.SelectedIndex = 4
                                                  d.OK_Button.PerformClick()
                                              End Sub)
        Press(Remoting.ToolStripButtonAdd, Setup("Lab B", "b1", 1))
        Pick("Lab B")
        Press(Remoting.ToolStripButtonMoveUp)
        Dim mine = Function() Names().Where(Function(n) n.StartsWith("Lab ")).ToArray
        Assert.Equal({"Lab B", "Lab A"}, mine())

        ' Exit saves; the next start loads remote.bin into the window.
        _app.Ui(Sub()
                    _app.App.SaveRemote()
                    Database.GetRemoteDatabase().Clear()
                    Database.LoadRemoteDatabase(_app.App._remotedatabasepath)
                    Remoting.LoadRemoteSetting()
                End Sub)
        Assert.Equal({"Lab B", "Lab A"}, mine())
        Dim re = _app.Ui(Function() CType(Remoting.DataGridViewXRemote.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "Lab A").Tag, ClassRemoteEntry))
        Assert.Equal({"srv1,srv2,srv3", "CORP\admin", "s3cret", "5986", "True", "4"}, {re.Computers, re.Username, re.Password, re.Port, re.UseSSL.ToString, re.Authentication.ToString})

        Pick("Lab A")
        Press(Remoting.ToolStripButtonDelete, Sub(f) f.DialogResult = DialogResult.No)
        Assert.Equal({"Lab B", "Lab A"}, mine())
        Press(Remoting.ToolStripButtonDelete, Sub(f) f.DialogResult = DialogResult.Yes)
        Pick("Lab B")
        Press(Remoting.ToolStripButtonDelete, Sub(f) f.DialogResult = DialogResult.Yes)
        Assert.Empty(mine())
        _app.Ui(Sub() _app.App.SaveRemote())
    End Sub

    ' The set-up dialog refuses a blank or taken name, no computers, a trailing comma and a
    ' specified user without a name, each with a message, and adds nothing; Edit keeps the
    ' entry's own name, and the 16-character padding of a saved password is trimmed again.
    <Fact>
    Public Sub SetupDialogChecksItsInputAndEditKeepsTheEntry()
        Press(Remoting.ToolStripButtonAdd, Sub(f)
                                                  Dim d = CType(f, dlgRemoteSetup)
                                                  d.TextBoxXSetupName.Text = "Taken"
                                                  d.TextBoxXComputers.Text = "x y"
                                                  d.ComboBoxExCredentials.SelectedIndex = 2
                                                  d.TextBoxXUsername.Text = "CORP\u"
                                                  d.CheckBoxSavePassword.Checked = True
                                                  d.TextBoxXPassword.Text = "pw"
                                                  d.OK_Button.PerformClick()
                                              End Sub)
        Dim before = Names()
        For Each c In {({" ", "a", "1"}), ({"Taken", "a", "1"}), ({"New", " ", "1"}), ({"New", "a,b,", "1"}), ({"New", "a", "2"})}
            Dim seen = Press(Remoting.ToolStripButtonAdd, Setup(c(0), c(1), CInt(c(2))), CloseIt)
            Assert.Equal({"Add Remoting Configuration", "Remoting Configuration Invalid"}, seen.Take(2).ToArray)
        Next
        Assert.Equal(before, Names())

        Pick("Taken")
        Press(Remoting.ToolStripButtonEdit, Sub(f) CType(f, dlgRemoteSetup).OK_Button.PerformClick())
        Dim re = _app.Ui(Function() CType(Remoting.DataGridViewXRemote.SelectedRows(0).Tag, ClassRemoteEntry))
        Assert.Equal({"Taken", "x,y", "CORP\u", "pw"}, {re.SetupName, re.Computers, re.Username, re.Password})
        Press(Remoting.ToolStripButtonDelete, Sub(f) f.DialogResult = DialogResult.Yes)
        ' A comma with several spaces, or a line break with indentation, leaves no empty name,
        ' in Add and in Edit.
        Dim spaced As String = "p,   q" & vbCrLf & "   r"
        Press(Remoting.ToolStripButtonAdd, Setup("Spaced", spaced, 1))
        Pick("Spaced")
        Dim computers = Function() _app.Ui(Function() CType(Remoting.DataGridViewXRemote.SelectedRows(0).Tag, ClassRemoteEntry).Computers)
        Assert.Equal("p,q,r", computers())
        Press(Remoting.ToolStripButtonEdit, Sub(f)
                                                   CType(f, dlgRemoteSetup).TextBoxXComputers.Text = spaced
                                                   CType(f, dlgRemoteSetup).OK_Button.PerformClick()
                                               End Sub)
        Assert.Equal("p,q,r", computers())
        Press(Remoting.ToolStripButtonDelete, Sub(f) f.DialogResult = DialogResult.Yes)
    End Sub

    ' Job: start and end an interactive remote session from the Remoting window. Start sends
    ' Enter-PSSession with the configuration's saved credential to the console: the prompt names
    ' the computer, lines run in another pwsh there, and End (Exit-PSSession) comes back.
    <Fact>
    Public Sub InteractiveSessionOnThisComputerStartsRunsAndEnds()
        Dim here As String = FirstLine(_app.TypeLine("$PID"))
        _app.Ui(Sub() Remoting.AddRemote(New ClassRemoteEntry With {.SetupName = "Here", .Computers = "localhost", .Username = "admin", .Password = "pw", .Authentication = 0}))
        Try
            Pick("Here")
            Press(Remoting.ToolStripButtonInteractive)
            AtPrompt("[localhost]: PS ")
            Assert.True(_app.Ui(Function() _app.App.PlusHost1.PSPlusHost.IsRunspacePushed))
            Dim there As String = FirstLine(_app.TypeLine("$PID"))
            Assert.NotEqual(here, there)
            ' The remote prompt can come a moment late and end the wait for this line early: the
            ' answer is awaited on the console.
            _app.TypeLine("6 * 7")
            Assert.True(AppFixture.Within(30, Function() _app.ConsoleText.Contains("> 6 * 7" & vbCrLf & "42" & vbCrLf)))

            Press(Remoting.ToolStripButtonDisconnect)
            AtPrompt("PS ")
            Assert.False(_app.Ui(Function() _app.App.PlusHost1.PSPlusHost.IsRunspacePushed))
            Assert.Equal(here, FirstLine(_app.TypeLine("$PID")))
        Finally
            If _app.Ui(Function() _app.App.PlusHost1.PSPlusHost.IsRunspacePushed) Then
                Press(Remoting.ToolStripButtonDisconnect)
                AtPrompt("PS ")
            End If
            _app.Ui(Sub()
                        Remoting.RemoveRemote("Here")
                        _app.App.SaveRemote()
                    End Sub)
        End Try
    End Sub

    ' A stored configuration whose computer list is empty: Start shows the error and sends no
    ' command to the console.
    <Fact>
    Public Sub InteractiveSessionWithoutComputersSendsNothing()
        _app.WaitForPrompt()
        Dim entry As New ClassRemoteEntry With {.SetupName = "NoComputers", .Computers = "x", .Username = "<CurrentUser>"}
        _app.Ui(Sub()
                    Remoting.AddRemote(entry)
                    entry.Computers = ""
                    Remoting.SaveRemoteSetting(True)
                    Remoting.LoadRemoteSetting()
                End Sub)
        Dim sent = Function() Regex.Matches(_app.ConsoleText, "Enter-PSSession").Count
        Dim before As Integer = sent()
        Try
            Pick("NoComputers")
            Assert.Single(Press(Remoting.ToolStripButtonInteractive, CloseIt))
            Threading.Thread.Sleep(3000)
            Assert.Equal(before, sent())
        Finally
            _app.Ui(Sub()
                        Remoting.RemoveRemote("NoComputers")
                        _app.App.SaveRemote()
                    End Sub)
        End Try
    End Sub

    ' A saved, unchanged script run from its editor while the console is in a remote session runs
    ' there, as a script block of the editor's text (the file is on this side).
    <Fact>
    Public Sub EditorScriptRunsInTheRemoteSession()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        _app.TypeLine("Enter-PSSession -ComputerName localhost")
        Try
            Dim there As String = FirstLine(_app.TypeLine("$PID"))
            Dim ed = _app.OpenScript(Path.Combine(folder, "where.ps1"), "'editor run in pid ' + $PID")
            _app.PressKey(ed, Keys.F5)
            Assert.True(AppFixture.Within(60, Function() _app.ConsoleText.Contains("editor run in pid " & there)))
            AtPrompt("[localhost]: PS ")
        Finally
            _app.CloseScripts(folder)
            If _app.Ui(Function() _app.App.PlusHost1.PSPlusHost.IsRunspacePushed) Then _app.TypeLine("Exit-PSSession")
        End Try
    End Sub

    ' A module run dot-sourced from its editor while the console is in a remote session is not
    ' imported there (the file is on this side): the user is told why and the editor is ready to
    ' run again.
    <Fact>
    Public Sub EditorModuleRunInTheRemoteSessionLeavesTheEditorReady()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim dotSource As Boolean = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ScriptDotSource)
        _app.TypeLine("Enter-PSSession -ComputerName localhost")
        Try
            AtPrompt("[localhost]: PS ")
            Dim ed = _app.OpenScript(Path.Combine(folder, "remote.psm1"), "function Get-RemoteMod { 1 }")
            _app.Click(ed.ButtonItem10)
            Dim seen = _app.Ui(Function() Answer(Sub() _app.PressKey(ed, Keys.F5), CloseIt))
            Assert.True(_app.Ui(Function() ed.ButtonItemRun.Enabled AndAlso Not ed.ButtonItem6.Enabled AndAlso Not ed.isRunning() AndAlso Not GlobalVars.isScriptExecuting))
            Assert.Equal({"Run Scripts"}, seen.ToArray)
        Finally
            UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ScriptDotSource, dotSource)
            _app.CloseScripts(folder)
            If _app.Ui(Function() _app.App.PlusHost1.PSPlusHost.IsRunspacePushed) Then _app.TypeLine("Exit-PSSession")
        End Try
    End Sub

    ' Job: run a library entry on remote computers through the run dialog (the pane's Remote
    ' button), with its options saved as a configuration and picked again: localhost runs it in
    ' another pwsh and tags the output with the computer; an unknown computer gives the
    ' connection error.
    <Fact>
    Public Sub LibraryEntryRunsOnTheComputersOfTheRunDialog()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim setfile As String = Path.Combine(folder, "Remote.xml")
        File.WriteAllText(setfile, "<?xml version=""1.0"" encoding=""utf-8""?><TreeView Name=""Remote""><One-Liner Name=""Answer""><Content><![CDATA[[pscustomobject]@{ Answer = 6 * 7 }]]></Content></One-Liner></TreeView>")
        Dim tvs = _app.Ui(Function()
                              _app.App.QuickClickLibrary.LoadNewPane(setfile, "Remote", "Remote")
                              Dim pane = _app.App.QuickClickLibrary.NavSelectedPanel()
                              pane.TreeView1.SelectedNode = pane.TreeView1.Nodes(0)
                              Return pane
                          End Function)
        Dim command As String = Nothing
        Try
            Press(tvs.ToolStripButtonRemote,
                  Sub(f)
                      Dim d = CType(f, dlgExecute)
                      d.ComboBoxExSetup.SelectedIndex = 0
                      d.TextBoxXComputers.Text = "localhost, nohost"
                      d.ComboBoxExCredentials.SelectedIndex = 1
                      d.TextBoxXThrottleLimit.Text = "8"
                      d.ComboBoxExAuthentication.SelectedIndex = 4
                      d.CheckBoxRunSilent.Checked = True
                      d.ButtonXSaveConfig.PerformClick()
                      d.ComboBoxExSetup.SelectedIndex = d.ComboBoxExSetup.Items.Count - 1
                      d.OK_Button.PerformClick()
                      command = d.InvokeCommandOption
                  End Sub,
                  Sub(f)
                      f.Controls.OfType(Of TextBox).First().Text = "RunHere"
                      f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                  End Sub)
            Assert.Equal("Invoke-Command  -ComputerName localhost, nohost  -ThrottleLimit 8  -Authentication Kerberos ", command)
            Assert.Contains("RunHere", Names())
            Dim shown As String = ""
            AppFixture.Within(60, Function()
                                      shown = _app.ConsoleText
                                      Return shown.Contains("Connecting to remote server nohost failed") AndAlso Regex.IsMatch(shown, "42\s+localhost\s")
                                  End Function)
            Assert.Matches("42\s+localhost\s", shown)
            Assert.Contains("[nohost] Connecting to remote server nohost failed", shown)
        Finally
            _app.Ui(Sub()
                        Remoting.RemoveRemote("RunHere")
                        _app.App.SaveRemote()
                        UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.RemoteLastRunIndex, 0)
                    End Sub)
            AtPrompt("PS ")
        End Try
    End Sub

    ''' <summary>Opens a set holding one linked script (a name with an apostrophe, no spaces) that gives the marker and 42; it is selected.</summary>
    Friend Shared Function LinkedScriptSet(ByVal _app As AppFixture, ByVal marker As String) As PSP.TreeViewSelector
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim script As String = Path.Combine(folder, "it's.ps1")
        File.WriteAllText(script, "'" & marker & "' + (6 * 7)")
        Dim setfile As String = Path.Combine(folder, "Linked.xml")
        File.WriteAllText(setfile, "<?xml version=""1.0"" encoding=""utf-8""?><TreeView Name=""Linked""><Script Name=""Run""><Content><![CDATA[" & script & "]]></Content></Script></TreeView>")
        Return _app.Ui(Function()
                           _app.App.QuickClickLibrary.LoadNewPane(setfile, "Linked", "Linked")
                           Dim pane = _app.App.QuickClickLibrary.NavSelectedPanel()
                           pane.TreeView1.SelectedNode = pane.TreeView1.Nodes(0)
                           Return pane
                       End Function)
    End Function

    ' A linked script run through the run dialog runs its file on the computer. The dialog answered
    ' here is a new one (Press disposes it), the program's own is put back.
    <Fact>
    Public Sub LinkedScriptRunsOnTheComputerOfTheRunDialog()
        Dim tvs = LinkedScriptSet(_app, "dlg")
        Dim own = GlobalVars.RemoteExecuteDlg
        GlobalVars.RemoteExecuteDlg = New dlgExecute
        Try
            Press(tvs.ToolStripButtonRemote, Sub(f)
                                                 CType(f, dlgExecute).TextBoxXComputers.Text = "localhost"
                                                 CType(f, dlgExecute).OK_Button.PerformClick()
                                             End Sub)
        Finally
            GlobalVars.RemoteExecuteDlg = own
        End Try
        Assert.True(AppFixture.Within(60, Function() _app.ConsoleText.Contains("dlg42")))
        AtPrompt("PS ")
    End Sub

    ' A linked script run remotely by a script ($psplus ... ExecuteRemotely) runs its file on the computer.
    <Fact>
    Public Sub LinkedScriptRunsOnTheComputerAScriptGives()
        Dim tvs = LinkedScriptSet(_app, "api")
        _app.Ui(Sub() tvs.ExecuteRemoteCurrentNodeAPI("Invoke-Command  -ComputerName localhost ", False))
        Assert.True(AppFixture.Within(60, Function() _app.ConsoleText.Contains("api42")))
        AtPrompt("PS ")
    End Sub

    ' Job: pick computers from Active Directory (the set-up dialog's browse button): the domain
    ' typed in (localhost, the local directory) is searched, its computers are listed by OU, and
    ' the ones ticked come back into the dialog by their DNS names.
    <Fact>
    Public Sub ComputersArePickedFromTheDirectoryByOU()
        Dim tree As New List(Of String)
        Dim computers As String = Nothing
        Press(Remoting.ToolStripButtonAdd,
              Sub(f)
                  Dim d = CType(f, dlgRemoteSetup)
                  d.btnQueryComputers.PerformClick()
                  computers = d.TextBoxXComputers.Text
                  f.Close()
              End Sub,
              Sub(f)
                  Dim ad = CType(f, FormADComputer)
                  ad.TabControl1.SelectedIndex = 1
                  ad.ComboBoxExSearchType.SelectedIndex = 1
                  ad.TextBoxXFQD.Text = "localhost"
                  ad.ButtonSearchAD.PerformClick()
                  Dim walk As Action(Of TreeNode, String) = Nothing
                  walk = Sub(n, p)
                             tree.Add(p & n.Text)
                             For Each c As TreeNode In n.Nodes
                                 walk(c, p & n.Text & "\")
                             Next
                         End Sub
                  For Each n As TreeNode In ad.TreeViewComputer.Nodes
                      walk(n, "")
                  Next
                  Dim domain = ad.TreeViewComputer.Nodes(0)
                  domain.Nodes("OU=Servers").Nodes("CN=SRV-WEB01").Checked = True
                  domain.Nodes("OU=Workstations").Nodes("OU=Sales").Checked = True
                  ad.ButtonOK.PerformClick()
              End Sub)
        Assert.Equal({"psp.local", "psp.local\Servers", "psp.local\Servers\SRV-SQL01", "psp.local\Servers\SRV-WEB01",
                      "psp.local\Workstations", "psp.local\Workstations\PC-HELP01", "psp.local\Workstations\Sales",
                      "psp.local\Workstations\Sales\PC-SALES01", "psp.local\Workstations\Sales\PC-SALES02"}, tree.ToArray)
        Assert.Equal("SRV-WEB01.psp.local, PC-SALES01.psp.local, PC-SALES02.psp.local", computers)
    End Sub
End Class
