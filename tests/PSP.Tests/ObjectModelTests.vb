Imports PSP.ClientObjects
Imports PSP.UserSettingValues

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
        Assert.StartsWith(PSP.GlobalVars.PSVersion.Major.ToString() & vbCrLf, _app.TypeLine("$psplus.PSVersion.Major"))
        Dim tab As String = _app.Ui(Function() PSP.GlobalVars._CurrentTab.Text)
        Assert.StartsWith(tab & vbCrLf, _app.TypeLine("$psplus.Tabs.CurrentTab.DisplayName"))
        Dim font As String = _app.Ui(Function() _app.App.ct.GetFontFamily())
        Assert.StartsWith(font & vbCrLf, _app.TypeLine("$psplus.Console.FontFace"))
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
            _app.TypeLine("$h12t = '" & file & "'")
            _app.TypeLine("$h12m = '" & Path.Combine(dir, "missing", "t.txt") & "'")
            _app.TypeLine("Start-Transcript -Path $h12t -Append")
            _app.TypeLine("'h12' + 'marker'")
            Assert.Contains("currently on", _app.TypeLine("Start-Transcript -Path $h12t -Append"))
            _app.TypeLine("Stop-Transcript")
            Assert.Contains("h12marker", System.IO.File.ReadAllText(file))
            Assert.Contains("does not exist", _app.TypeLine("Start-Transcript -Path $h12m -Append"))
        Finally
            _app.TypeLine("Stop-Transcript")
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' $psplus.Options.Email: values set through the object model are stored, encrypted, in the
    ' field order the start-up reader splits them in, when UpdateSettings is called.
    <Fact>
    Public Sub EmailOptionsAreStoredByUpdateSettings()
        Dim email As New PSPEmailOptions()
        email.SMTPServerAddress = "smtp.test.invalid"
        email.SenderEmailAddress = "me@test.invalid"
        email.Timeout = "30"
        email.Port = 2525
        email.LogonUserName = "me"
        email.LogonPassword = "secret"
        email.useSSL = True
        email.UpdateSettings()
        Dim fields() As String = PSP.ClassEncrypt.Decrypt(GetUserSettingString(settingprops.EmailSetting)).Split(New String() {"|ESSetting|"}, StringSplitOptions.None)
        Assert.Equal(New String() {"me@test.invalid", "smtp.test.invalid", "30", "me", "secret", "2525"}, {fields(1), fields(2), fields(3), fields(4), fields(5), fields(6)})
        Assert.Equal("True", fields(9))
    End Sub

    ' The e-mail setters refuse bad values and keep the old ones.
    <Fact>
    Public Sub EmailOptionsRefuseInvalidValues()
        Dim email As New PSPEmailOptions()
        email.SenderEmailAddress = "ok@test.invalid"
        email.Timeout = "30"
        email.Port = 25
        Assert.ThrowsAny(Of Exception)(Sub() email.SenderEmailAddress = "not an address")
        Assert.ThrowsAny(Of Exception)(Sub() email.Timeout = "0")
        Assert.ThrowsAny(Of Exception)(Sub() email.Timeout = "1001")
        Assert.ThrowsAny(Of Exception)(Sub() email.Port = -1)
        Assert.ThrowsAny(Of Exception)(Sub() email.SMTPServerAddress = "")
        Assert.Equal("ok@test.invalid", email.SenderEmailAddress)
        Assert.Equal("30", email.Timeout)
        Assert.Equal(25, email.Port)
    End Sub

    ' Startup and completion options read and write the user settings behind them.
    <Fact>
    Public Sub StartupOptionsFollowTheUserSettings()
        Dim opts As New PSPOptions()
        opts.Startup.CrossScriptDebugging = True
        Assert.True(GetUserSettingBoolean(settingprops.AutomaticLoading))
        opts.Startup.CrossScriptDebugging = False
        Assert.False(opts.Startup.CrossScriptDebugging)
        Dim askPolicy As Boolean = GetUserSettingBoolean(settingprops.DoNotAskExecutionPolicy)
        Assert.Equal(Not askPolicy, opts.Startup.EnableExecutionPolicyTest)
        SetUserSettingNumeric(settingprops.DiscardMode, 2)
        Assert.Equal(2, opts.AutoCompletion.SetAutoCompleteBehavior)
        Assert.ThrowsAny(Of Exception)(Sub() opts.AutoCompletion.SetAutoCompleteBehavior = 1)
    End Sub

    ' ShowPSPSettings accepts only the pages 0 to 9.
    <Fact>
    Public Sub ShowPSPSettingsRefusesPagesOutsideTheRange()
        Dim host As New HostController()
        Assert.Contains("between 0 and 9", Assert.ThrowsAny(Of Exception)(Sub() host.ShowPSPSettings(10)).Message)
        Assert.Contains("between 0 and 9", Assert.ThrowsAny(Of Exception)(Sub() host.ShowPSPSettings(-1)).Message)
    End Sub
End Class
