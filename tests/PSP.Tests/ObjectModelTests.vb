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

    ' $psplus.Options.Email: values a script sets are stored, encrypted, in the field order the
    ' start-up reader splits them in, when it calls UpdateSettings.
    <Fact>
    Public Sub EmailOptionsAreStoredByUpdateSettings()
        Dim saved As String = GetUserSettingString(settingprops.EmailSetting)
        Try
            _app.TypeLine("$e = $psplus.Options.Email; $e.SMTPServerAddress = 'smtp.test.invalid'; $e.SenderEmailAddress = 'me@test.invalid'; $e.Timeout = '30'")
            _app.TypeLine("$e.Port = 2525; $e.LogonUserName = 'me'; $e.LogonPassword = 'secret'; $e.useSSL = $true; $e.UpdateSettings()")
            Dim fields() As String = PSP.ClassEncrypt.Decrypt(GetUserSettingString(settingprops.EmailSetting)).Split(New String() {"|ESSetting|"}, StringSplitOptions.None)
            Assert.Equal(New String() {"me@test.invalid", "smtp.test.invalid", "30", "me", "secret", "2525"}, {fields(1), fields(2), fields(3), fields(4), fields(5), fields(6)})
            Assert.Equal("True", fields(9))
        Finally
            SetUserSettingString(settingprops.EmailSetting, saved)
        End Try
    End Sub
End Class
