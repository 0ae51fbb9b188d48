' The start: the main window runs with its console, and lines typed there run through
' the program's own host (PlusHost, PSPlusHost, PlusHostUserInterface) and the engine.
<Collection("App")>
Public Class StartTests
    Private ReadOnly _app As AppFixture

    Public Sub New(ByVal app As AppFixture)
        _app = app
    End Sub

    <Fact>
    Public Sub TypedLinesRunAndPrintInTheConsole()
        _app.Click(_app.App.ButtonItemShowConsole)
        Assert.True(_app.Ui(Function() _app.App.RibbonControlPSP.Visible AndAlso _app.App.ct.Visible AndAlso _app.App.SystemExplorer.Visible))
        ' The splash screen of the start is gone once the host is ready.
        Assert.False(_app.Ui(Function() GlobalVars.splash.Visible))
        Assert.Contains(Date.Now.ToString("yyyy"), _app.TypeLine("Get-Date"))
        _app.TypeLine("$x = 21")
        Assert.StartsWith("42" & vbCrLf, _app.TypeLine("$x * 2"))
        Assert.Contains("not recognized", _app.TypeLine("Get-Dat"))
    End Sub

    Private Shared Function FindButton(root As Control, text As String) As Button
        For Each c As Control In root.Controls
            If TypeOf c Is Button AndAlso c.Text = text AndAlso c.Visible Then Return DirectCast(c, Button)
            Dim b As Button = FindButton(c, text)
            If b IsNot Nothing Then Return b
        Next
        Return Nothing
    End Function

    ' The welcome wizard of the first start, opened as the program opens it (File > Welcome
    ' Wizard), is passed page by page with its own Next button, and Finish stores what was set.
    <Fact>
    Public Sub WelcomeWizardIsPassedWithNextAndFinishStoresItsSettings()
        Dim warning As Boolean = _app.Ui(Function() UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning))
        Dim server As String = GlobalVars.SMTPProvider.ServerName
        Dim pages As New List(Of String)
        Dim summary As String = ""
        Dim finished As Boolean
        Dim err As Exception = Nothing
        Try
            _app.Ui(Sub()
                        _app.App.BeginInvoke(Sub()
                                                 Try
                                                     Dim wiz As WizardForm = Nothing
                                                     Dim until As Date = Date.Now.AddSeconds(60)
                                                     While wiz Is Nothing AndAlso Date.Now < until
                                                         Application.DoEvents()
                                                         wiz = Application.OpenForms.OfType(Of WizardForm)().FirstOrDefault(Function(f) f.Visible)
                                                     End While
                                                     For i As Integer = 1 To 7
                                                         Dim page = wiz.Wizard1.WizardPages.Cast(Of DevComponents.DotNetBar.WizardPage)().Single(Function(p) p.Visible)
                                                         pages.Add(page.Name)
                                                         If page Is wiz.WizardPageEmail Then wiz.ControlSMTPEmailConfig1.TextBoxXServer.Text = "smtp.wizard.invalid"
                                                         If page Is wiz.WizardPageWarning Then wiz.CheckBox3.Checked = Not warning
                                                         If page Is wiz.WizardPageFinish Then Exit For
                                                         FindButton(wiz, "Next >").PerformClick()
                                                     Next
                                                     summary = wiz.SummaryItem1.Text & " " & wiz.SummaryItem2.Text & " " & wiz.SummaryItem3.Text
                                                     FindButton(wiz, "Finish").PerformClick()
                                                     finished = wiz.DialogResult = DialogResult.OK
                                                     If Not finished Then wiz.Close()
                                                 Catch ex As Exception
                                                     err = ex
                                                     For Each f As WizardForm In Application.OpenForms.OfType(Of WizardForm)().ToList()
                                                         f.Close()
                                                     Next
                                                 End Try
                                             End Sub)
                        _app.Click(_app.App.ButtonItemWelcomeWizard)
                    End Sub)
            If err IsNot Nothing Then Throw New Exception("in the wizard: " & err.Message, err)
            Assert.Equal(New String() {"WizardPageStart", "WizardPageExecutionPolicy", "WizardPageRemote", "WizardPageSQL", "WizardPageEmail", "WizardPageWarning", "WizardPageFinish"}, pages.ToArray())
            Assert.Contains("execution policy has been reviewed", summary)
            Assert.Contains("SQL Server connections have been added", summary)
            Assert.True(finished, "Finish did not end the wizard")
            Assert.Equal(Not warning, _app.Ui(Function() UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning)))
            Assert.Equal("smtp.wizard.invalid", GlobalVars.SMTPProvider.ServerName)
        Finally
            _app.Ui(Sub()
                        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning, warning)
                        GlobalVars.SMTPProvider.ServerName = server
                    End Sub)
        End Try
    End Sub

    ''' <summary>Waits (at most five minutes) until the first start's cache build has ended.</summary>
    Private Shared Sub WaitForTheCache()
        Dim until As Date = Date.Now.AddSeconds(300)
        While Not PSP.Components.PlusHost.main.isIsenseInitialized AndAlso Date.Now < until
            Threading.Thread.Sleep(500)
        End While
    End Sub

    ' Job: build the completion and help cache at the first start: the build ends (WMI cannot be
    ' queried here, so there are no WMI namespaces), saves the cache and clears the rebuild flag,
    ' so that the next start does not build it again.
    <Fact>
    Public Sub FirstStartBuildsAndSavesTheCompletionCache()
        WaitForTheCache()
        Assert.True(PSP.Components.PlusHost.main.isIsenseInitialized)
        ' The flag is cleared right after the cache is saved (a later test may delete the caches).
        Assert.False(PSP.UserSettingValues.GetUserSettingBoolean(PSP.UserSettingValues.settingprops.DoBuildCache))
    End Sub

    ' A failed attempt to list the WMI namespaces (WMI cannot be queried here) does not keep
    ' later attempts from answering: once the cache holds a namespace, it is listed.
    <Fact>
    Public Sub WmiNamespacesAreListedAfterAFailedAttempt()
        WaitForTheCache()
        Assert.Null(PSP.Components.CodeExpansion.Database.GetWMINamespaceAsString())
        Dim row As Data.DataRow = PSP.Components.CodeExpansion.Database.GetWMIDatabase().Tables("Namespaces").Rows.Add("root\psp")
        Try
            Assert.Equal({"root\psp"}, PSP.Components.CodeExpansion.Database.GetWMINamespaceAsString())
        Finally
            row.Table.Rows.Remove(row)
            GetType(PSP.Components.CodeExpansion.Database).GetField("__WMINamespaces", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
        End Try
    End Sub
End Class

' The command line: -noprofile skips the profiles, -command runs its script in the console at the
' start, and -editor opens its file once the start is done. The program runs in a process of its
' own, with a home and temp folder of its own. Its script leaves a pipeline of a runspace of its
' own in a call that can't be stopped: the pwsh processes of the program's runspaces still end
' when the program is killed.
Public Class CommandLineTests

    <Fact>
    Public Sub NoProfileCommandAndEditorOptionsAreFollowed()
        Dim home As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim profile As String = Path.Combine(home, "WindowsPowerShell", "profile.ps1")
        Directory.CreateDirectory(Path.GetDirectoryName(profile))
        Directory.CreateDirectory(Path.Combine(home, "tmp"))
        File.WriteAllText(profile, "$profileRan = $true")
        Dim script As String = Path.Combine(home, "start.ps1"), answer As String = Path.Combine(home, "answer.txt"), edited As String = Path.Combine(home, "edit.ps1")
        File.WriteAllText(script, "$rs = [runspacefactory]::CreateRunspace(); $rs.Open(); $ps = [powershell]::Create(); $ps.Runspace = $rs; $null = $ps.AddScript('[Threading.Thread]::Sleep(-1)').BeginInvoke()" & vbLf &
                                  "'profile ' + [bool]$profileRan | Set-Content '" & answer & "'")
        File.WriteAllText(edited, "'edited'")
        Dim recents As String = Path.Combine(home, ".local", "share", "PowerShellPlus", "Settings", "recents.xml")
        Dim psi = AppFixture.MonoInHome(String.Format("PSP.exe -noprofile -command ""{0}"" -editor ""{1}""", script, edited), home)
        psi.EnvironmentVariables("TMPDIR") = Path.Combine(home, "tmp")
        Dim pwsh As String() = Nothing
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            p.BeginOutputReadLine()
            p.BeginErrorReadLine()
            Try
                Assert.True(AppFixture.Within(120, Function() File.Exists(answer) AndAlso File.ReadAllText(answer).Trim() <> ""))
                Assert.Equal("profile False", File.ReadAllText(answer).Trim())
                ' The file opens (and is listed as recent) after the completion cache is built.
                Assert.True(AppFixture.Within(300, Function() File.Exists(recents) AndAlso File.ReadAllText(recents).Contains(edited)))
            Finally
                pwsh = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("pgrep", "-P " & p.Id & " pwsh") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                p.Kill()
                p.WaitForExit()
            End Try
        End Using
        Assert.NotEmpty(pwsh)
        Assert.True(AppFixture.Within(30, Function() pwsh.All(Function(id) Not Directory.Exists("/proc/" & id))))
        Directory.Delete(home, True)
    End Sub
End Class
