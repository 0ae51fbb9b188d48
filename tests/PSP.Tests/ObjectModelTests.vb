Imports PSP.UserSettingValues

''' <summary>
''' Every class in the "App" collection shares the one AppFixture and its running window, so this
''' test's console session and user settings carry over to later tests; each test here restores what
''' it changes.
''' </summary>
<Collection("App")>
Public Class ObjectModelTests
    Private ReadOnly _app As AppFixture

    Public Sub New(ByVal app As AppFixture)
        _app = app
    End Sub

    ' $psplus is registered in the console's session: scripts read and set the program's state
    ' through it.
    <Fact>
    Public Sub PsplusAnswersInTheConsole()
        ' TypeLine returns the console output. Matching the value plus vbCrLf checks the whole
        ' first output line: for a major version of 5 the output must begin "5" and a line break,
        ' so "50" would fail.
        Assert.StartsWith(PSP.GlobalVars.PSVersion.Major.ToString() & vbCrLf, _app.TypeLine("$psplus.PSVersion.Major"))
        Dim tab As String = _app.Ui(Function() PSP.GlobalVars._CurrentTab.Text)
        Assert.StartsWith(tab & vbCrLf, _app.TypeLine("$psplus.Tabs.CurrentTab.DisplayName"))
        Assert.StartsWith("True" & vbCrLf, _app.TypeLine("$psplus.Tabs.CurrentTab.IsSaved"))
        ' The property is compared with DontAutoCaseCorrect exactly as stored, not with its
        ' negation.
        Assert.StartsWith(GetUserSettingBoolean(settingprops.DontAutoCaseCorrect).ToString() & vbCrLf, _app.TypeLine("$psplus.Options.Editor.AutoCorrectKeywordCase"))
        Dim font As String = _app.Ui(Function() _app.App.ct.GetFontFamily())
        Assert.StartsWith(font & vbCrLf, _app.TypeLine("$psplus.Console.FontFace"))
        ' CrossScriptDebugging is written through to the AutomaticLoading setting. Setting it both
        ' ways shows that the write takes effect and does not just match an earlier value.
        _app.TypeLine("$psplus.Options.Startup.CrossScriptDebugging = $true")
        Assert.True(GetUserSettingBoolean(settingprops.AutomaticLoading))
        _app.TypeLine("$psplus.Options.Startup.CrossScriptDebugging = $false")
        Assert.False(GetUserSettingBoolean(settingprops.AutomaticLoading))
    End Sub

    ' The host's Start-Transcript and Stop-Transcript go through $psplus.Console: what the console
    ' shows in between lands in the file; a second start is refused.
    <Fact>
    Public Sub TranscriptRecordsTheConsole()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "t.txt")
        Try
            ' The paths are kept in console variables. The "missing" folder is never created, so
            ' the last Start-Transcript has to fail on it.
            _app.TypeLine("$h12t = '" & file & "'")
            _app.TypeLine("$h12m = '" & Path.Combine(dir, "missing", "t.txt") & "'")
            _app.TypeLine("Start-Transcript -Path $h12t -Append")
            ' The two halves are joined at run time, so only the command's output contains
            ' "h12marker"; the echoed command line does not.
            _app.TypeLine("'h12' + 'marker'")
            Assert.Contains("currently on", _app.TypeLine("Start-Transcript -Path $h12t -Append"))
            _app.TypeLine("Stop-Transcript")
            Assert.Contains("h12marker", System.IO.File.ReadAllText(file))
            Assert.Contains("does not exist", _app.TypeLine("Start-Transcript -Path $h12m -Append"))
        Finally
            ' Stops a transcript left running if an assertion failed before the first
            ' Stop-Transcript, before its folder is deleted.
            _app.TypeLine("Stop-Transcript")
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' $psplus.Options.Email: values a script sets are stored, encrypted, in the field order the
    ' start-up reader splits them in, when it calls UpdateSettings.
    <Fact>
    Public Sub EmailOptionsAreStoredByUpdateSettings()
        ' The encrypted value is saved and written back in Finally, so the test's address and
        ' password do not stay for later tests.
        Dim saved As String = GetUserSettingString(settingprops.EmailSetting)
        Try
            _app.TypeLine("$e = $psplus.Options.Email; $e.SMTPServerAddress = 'smtp.test.invalid'; $e.SenderEmailAddress = 'me@test.invalid'; $e.Timeout = '30'")
            _app.TypeLine("$e.Port = 2525; $e.LogonUserName = 'me'; $e.LogonPassword = 'secret'; $e.useSSL = $true; $e.UpdateSettings()")
            ' Splitting on "|ESSetting|" gives the fields: 1 to 6 hold the sender, server,
            ' timeout, user, password and port, and 9 holds the SSL flag. Fields 0, 7 and 8 are
            ' not checked.
            Dim fields() As String = PSP.ClassEncrypt.Decrypt(GetUserSettingString(settingprops.EmailSetting)).Split(New String() {"|ESSetting|"}, StringSplitOptions.None)
            Assert.Equal(New String() {"me@test.invalid", "smtp.test.invalid", "30", "me", "secret", "2525"}, {fields(1), fields(2), fields(3), fields(4), fields(5), fields(6)})
            Assert.Equal("True", fields(9))
        Finally
            SetUserSettingString(settingprops.EmailSetting, saved)
        End Try
    End Sub

    ' A script run from the editor works on its own tab through $psplus.Tabs.CurrentTab: it reads
    ' the path and the line count and inserts a line.
    <Fact>
    Public Sub ScriptInTheEditorWritesIntoItsTab()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "tab.ps1")
        Try
            Dim ed = _app.OpenScript(file, "$e = $psplus.Tabs.CurrentTab.Editor" & vbLf & "$e.InsertText(3, 1, ""# $($e.LineCount) lines in $($psplus.Tabs.CurrentTab.FullPath)"")" & vbLf)
            ' F5 runs the script and the edit arrives later, so the text is polled for up to 30
            ' seconds.
            _app.PressKey(ed, Keys.F5)
            Assert.True(AppFixture.Within(30, Function() _app.Ui(Function() ed.SyntaxEditorMain.Document.Text).Contains("# 3 lines in " & file)))
            ' Waits until the console is back at its prompt before the scripts are closed and the
            ' folder deleted.
            _app.WaitForPrompt()
        Finally
            _app.CloseScripts(dir)
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' $psplus.Plugins.CurrentPlugin is the System Explorer pane, its CurrentNode the node selected
    ' there, whose description a script sets; $psplus.RemotingConfigurations works on the
    ' configuration selected in the Remoting window.
    <Fact>
    Public Sub PluginNodeAndRemotingConfigurationAreReadAndSet()
        ' The selected "Environment" node is what $p.CurrentNode should return. Its description is
        ' restored in Finally.
        Dim pane As UserControlSystemExplorer = _app.Ui(Function() PSP.GlobalVars._CurrentPlugin)
        Dim env As DevComponents.AdvTree.Node = _app.Ui(Function() SystemExplorer.findnode(pane.AdvTreeObject.Nodes, "Environment"))
        Dim before As String = CType(env.Tag, SystemNodeProperties).Description
        _app.Ui(Sub() pane.AdvTreeObject.SelectedNode = env)
        Try
            _app.TypeLine("$p = $psplus.Plugins.CurrentPlugin")
            Assert.StartsWith(CType(pane.AdvTreeObject.Tag, SystemExplorerProperties).GUID & vbCrLf, _app.TypeLine("$p.Id"))
            Assert.StartsWith("Environment" & vbCrLf, _app.TypeLine("$p.CurrentNode.Name"))
            _app.TypeLine("$p.CurrentNode.Description = 'set by psplus'")
            Assert.Equal("set by psplus", CType(env.Tag, SystemNodeProperties).Description)
        Finally
            CType(env.Tag, SystemNodeProperties).Description = before
        End Try

        ' A six-character random suffix makes the name unique, so RemoveRemote removes only this
        ' entry.
        Dim name As String = "Api" & Guid.NewGuid().ToString("N").Substring(0, 6)
        _app.Ui(Sub() _app.App.UserControlRemote.AddRemote(New ClassRemoteEntry With {.SetupName = name, .Computers = "srv1"}))
        Try
            ' Expects the entry just added to be the current configuration.
            _app.TypeLine("$r = $psplus.RemotingConfigurations.CurrentRemotingConfiguration")
            _app.TypeLine("$r.Computers = 'srv1,srv2'; $r.Authentication = 'Kerberos'")
            ' Line breaks are removed before matching. Authentication reads back lowercased, so a
            ' name "Api1a2b3c" gives "Api1a2b3c|srv1,srv2|kerberos".
            Assert.Contains(name & "|srv1,srv2|kerberos", _app.TypeLine("$r.Name + '|' + $r.Computers + '|' + $r.Authentication").Replace(vbCrLf, ""))
        Finally
            _app.Ui(Sub() _app.App.UserControlRemote.RemoveRemote(name))
        End Try
    End Sub
End Class
