Imports System.Reflection
Imports DevComponents.DotNetBar
Imports PSP.MainApp.Form
Imports PSP.UserSettingValues

<Collection("App")>
Public Class OptionsTests
    Private ReadOnly _app As AppFixture

    Public Sub New(ByVal app As AppFixture)
        _app = app
    End Sub

    Private Shared Function Run(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ' Moves the wizard from one page to the next through its page-changing handler.
    Private Shared Sub Turn(wiz As Object, fromPage As WizardPage, toPage As WizardPage)
        Run(wiz, "Wizard1_WizardPageChanging", Nothing, New WizardCancelPageChangeEventArgs(fromPage, toPage))
    End Sub

    ' Runs show on the UI thread; inDialog runs inside the modal dialog it opens. A dialog still
    ' open afterwards is closed, so a failure cannot hang the run.
    Private Sub WithDialog(show As Action, inDialog As Action)
        Dim err As Exception = Nothing
        _app.Ui(Sub()
                    _app.App.BeginInvoke(Sub()
                                             Try
                                                 inDialog()
                                             Catch ex As Exception
                                                 err = ex
                                             End Try
                                             For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                 If f.Modal Then f.Close()
                                             Next
                                         End Sub)
                    show()
                End Sub)
        _app.Ui(Sub()
                End Sub)
        If err IsNot Nothing Then Throw New Exception("in the dialog: " & err.Message, err)
    End Sub

    ' Opens the options dialog with the ribbon's Options button, goes to the page with its button
    ' on the dialog's side bar, edits it and presses OK.
    Private Sub EditOptions(page As Func(Of PSP.dlgGeneralOptions, ButtonItem), edit As Action(Of PSP.dlgGeneralOptions))
        WithDialog(Sub() _app.Click(_app.App.ButtonItemOptions),
                   Sub()
                       Dim dlg As PSP.dlgGeneralOptions = PSP.My.MyProject.Forms.dlgGeneralOptions
                       _app.Click(page(dlg))
                       edit(dlg)
                       dlg.OK_Button.PerformClick()
                   End Sub)
    End Sub

    ' Options: OK stores the edited values, and the next start reads them back from the settings
    ' file.
    <Fact>
    Public Sub OptionsAreSavedAndReadAgainAtTheNextStart()
        ' The next start follows the first start's cache build, which clears the rebuild flag that
        ' the settings read there hold.
        Assert.True(AppFixture.Within(300, Function() PSP.Components.PlusHost.main.isIsenseInitialized))
        Try
            EditOptions(Function(d) d.ButtonItemEditor, Sub(d)
                               d.checkUseWordWrap.Checked = True
                               d.TextTabSize.Text = "7"
                           End Sub)
            Assert.True(GetUserSettingBoolean(settingprops.EditorPSWordWrap), "not stored by OK")
            ' The next start: the settings store is chosen and loaded afresh.
            _app.Ui(Sub()
                        PSP.PermissionCheck.PermissionChecker._storeInGlobalPath = -1
                        GetType(PSP.PermissionCheck.PermissionChecker).GetMethod("storeInGlobalPath", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
                    End Sub)
            Assert.True(GetUserSettingBoolean(settingprops.EditorPSWordWrap), "not read at the next start")
            Assert.Equal("7", GetUserSettingString(settingprops.TabSize))
        Finally
            _app.Ui(Sub()
                        SetUserSettingBoolean(settingprops.EditorPSWordWrap, False)
                        SetUserSettingString(settingprops.TabSize, "4")
                        _app.App.SettingsChanged()
                    End Sub)
        End Try
    End Sub

    ' Options, a text box of a page as the user meets it: the pointer crosses it, the digits typed
    ' into it show (Mono hides a control whose painting failed behind a red cross), and OK keeps
    ' them.
    <Fact>
    Public Sub OptionsTextBoxShowsWhatIsTypedAfterThePointerCrossedIt()
        Dim dlg As PSP.dlgGeneralOptions = Nothing
        _app.Ui(Sub() _app.App.BeginInvoke(Sub() _app.Click(_app.App.ButtonItemOptions)))
        Try
            Assert.True(AppFixture.Within(30, Function() _app.Ui(Function()
                                                                      dlg = PSP.My.MyProject.Forms.dlgGeneralOptions
                                                                      Return dlg.Visible
                                                                  End Function)), "the options dialog did not open")
            _app.Click(dlg.ButtonItemEditor)
            Dim box As TextBox = dlg.TextTabSize.TextBox
            _app.RestPointerOn(box, _app.Ui(Function() box.ClientRectangle))
            _app.FocusKeys(box)
            _app.PressKeys("ctrl+a")
            _app.TypeKeys("7")
            _app.Ui(Sub() box.Refresh())
            Assert.True(_app.Ui(Function() box.Visible), "the box was hidden behind a red cross")
            Assert.Equal("7", _app.Ui(Function() box.Text))
            _app.Ui(Sub() dlg.OK_Button.PerformClick())
            Assert.Equal("7", GetUserSettingString(settingprops.TabSize))
        Finally
            ' The next test opens the dialog again: its modal loop has ended first.
            If dlg IsNot Nothing Then
                _app.Ui(Sub() If dlg.Visible Then dlg.Close())
                Assert.True(AppFixture.Within(30, Function() Not _app.Ui(Function() dlg.Modal)), "the options dialog did not close")
            End If
            _app.Ui(Sub()
                        SetUserSettingString(settingprops.TabSize, "4")
                        _app.App.SettingsChanged()
                    End Sub)
        End Try
    End Sub

    ' The check box the page shows for an item, or Nothing.
    Private Shared Function ShownCheckBox(root As Control, text As String) As CheckBox
        For Each c As Control In root.Controls
            If TypeOf c Is CheckBox AndAlso c.Text = text AndAlso c.Visible Then Return DirectCast(c, CheckBox)
            Dim found As CheckBox = ShownCheckBox(c, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ' Options, as the program opens them: a check box of the User Settings page is shown inside the
    ' page and takes a click; OK keeps the value, and after the next start the page shows it again.
    <Fact>
    Public Sub OptionClickedOnItsPageIsShownAgainAfterTheNextStart()
        ' The next start follows the first start's cache build, which clears the rebuild flag that
        ' the settings read there hold.
        Assert.True(AppFixture.Within(300, Function() PSP.Components.PlusHost.main.isIsenseInitialized))
        Dim before As Boolean = GetUserSettingBoolean(settingprops.SaveAlias)
        Dim shown As New List(Of Boolean)
        Dim page As Action(Of PSP.dlgGeneralOptions, Boolean) =
            Sub(d, click)
                Dim box As CheckBox = ShownCheckBox(d.ItemPanelUserSettings, d.optSaveAlias.Text)
                Assert.NotNull(box)
                Dim r As System.Drawing.Rectangle = d.ItemPanelUserSettings.RectangleToClient(box.RectangleToScreen(box.ClientRectangle))
                Assert.True(d.ItemPanelUserSettings.ClientRectangle.Contains(r), "the check box lies outside its page: " & r.ToString())
                shown.Add(box.Checked)
                If click Then GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, New Object() {EventArgs.Empty})
                d.OK_Button.PerformClick()
            End Sub
        Try
            WithDialog(Sub() _app.App.ShowPSSettings(4), Sub() page(PSP.My.MyProject.Forms.dlgGeneralOptions, True))
            Assert.Equal(Not before, GetUserSettingBoolean(settingprops.SaveAlias))
            ' The next start: the settings store is chosen and loaded afresh.
            _app.Ui(Sub()
                        PSP.PermissionCheck.PermissionChecker._storeInGlobalPath = -1
                        GetType(PSP.PermissionCheck.PermissionChecker).GetMethod("storeInGlobalPath", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
                    End Sub)
            WithDialog(Sub() _app.App.ShowPSSettings(4), Sub() page(PSP.My.MyProject.Forms.dlgGeneralOptions, False))
            Assert.Equal(New Boolean() {before, Not before}, shown.ToArray())
        Finally
            _app.Ui(Sub()
                        SetUserSettingBoolean(settingprops.SaveAlias, before)
                        _app.App.SettingsChanged()
                    End Sub)
        End Try
    End Sub

    ' E-mail options and the proxy password are stored encrypted, and the dialog shows them again.
    <Fact>
    Public Sub MailSettingsAndProxyPasswordAreStoredEncrypted()
        EditOptions(Function(d) d.ButtonItemEmail, Sub(d)
                           d.ControlSMTPEmailConfig1.TextBoxXServer.Text = "smtp.test.invalid"
                           d.ControlSMTPEmailConfig1.CheckBoxRequiresAuthentication.Checked = True
                           d.ControlSMTPEmailConfig1.TextBoxXUserName.Text = "me"
                           d.ControlSMTPEmailConfig1.TextBoxXPassword.Text = "mail-secret"
                           d.TextBoxProxyPassword.Text = "proxy-secret"
                       End Sub)
        Dim stored As String = GetUserSettingString(settingprops.EmailSetting)
        Assert.DoesNotContain("mail-secret", stored)
        Dim fields() As String = PSP.ClassEncrypt.Decrypt(stored).Split(New String() {"|ESSetting|"}, StringSplitOptions.None)
        Assert.Equal("smtp.test.invalid", fields(2))
        Assert.Equal("mail-secret", fields(5))
        Assert.Equal("True", fields(7))
        Assert.NotEqual("proxy-secret", GetUserSettingString(settingprops.ProxyPassword))
        Assert.Equal("proxy-secret", _app.Ui(Function()
                                                 Dim dlg As PSP.dlgGeneralOptions = PSP.My.MyProject.Forms.dlgGeneralOptions
                                                 dlg.SelectIndex(4)
                                                 Return dlg.TextBoxProxyPassword.Text.Trim()
                                             End Function))
    End Sub

    ' Page numbers outside 0 to 9 open the first or last page; the e-mail page cannot be left
    ' while its values are invalid.
    <Fact>
    Public Sub OptionsPagesAndTheEmailPageCheck()
        _app.Ui(Sub()
                    Using dlg As New PSP.dlgGeneralOptions()
                        dlg.SelectIndex(12)
                        Assert.Same(dlg.TabControlPanelResources, dlg.TabControl1.SelectedPanel)
                        dlg.SelectIndex(-3)
                        Assert.Same(dlg.TabControlPanelStartup, dlg.TabControl1.SelectedPanel)
                        dlg.SelectIndex(6)
                        dlg.ControlSMTPEmailConfig1.TextBoxXPort.Text = "0"
                        _app.Click(dlg.ButtonItemEditor)
                        Assert.Same(dlg.TabItemEmail, dlg.TabControl1.SelectedTab)
                    End Using
                End Sub)
    End Sub

    ' Options with a stored encoding the dialog does not list: OK still saves the edited values.
    <Fact>
    Public Sub OptionsWithAnUnlistedStoredEncodingAreSavedByOK()
        Try
            _app.Ui(Sub()
                        SetUserSettingString(settingprops.Encoding, "ASCII")
                        Using dlg As New PSP.dlgGeneralOptions()
                            dlg.Show()
                            dlg.SelectIndex(3)
                            dlg.TextTabSize.Text = "7"
                            dlg.OK_Button.PerformClick()
                        End Using
                    End Sub)
            Assert.Equal("7", GetUserSettingString(settingprops.TabSize))
        Finally
            _app.Ui(Sub()
                        SetUserSettingString(settingprops.Encoding, "Default")
                        SetUserSettingString(settingprops.TabSize, "4")
                        _app.App.SettingsChanged()
                    End Sub)
        End Try
    End Sub

    ' Job: publish scripts as a module (ribbon Publish to Module): the checked scripts that pass
    ' the analysis (not runs.ps1, which would print "hi" on import) become a module in the user's
    ' module folder, which the engine imports.
    <Fact>
    Public Sub PublishWizardWritesAModuleTheEngineImports()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "tools.ps1"), "function Get-H12A { 'from module' }")
        File.WriteAllText(Path.Combine(dir, "runs.ps1"), "Write-Output hi")
        Try
            Dim summary As String = ""
            Dim press = Sub(w As Form, text As String) SystemExplorerTests.Descendants(w).OfType(Of Button).First(Function(b) b.Text = text AndAlso b.Visible).PerformClick()
            Dim seen = _app.Ui(Function() RemoteTests.Answer(Sub() _app.Click(_app.App.ButtonItemPublishToModule),
                                                             Sub(f)
                                                                 Dim wiz = CType(f, PublishToModuleWizard)
                                                                 press(wiz, "Next >")
                                                                 wiz.txtStartPath.Text = dir
                                                                 press(wiz, "Next >")
                                                                 wiz.tvwSelectScripts.Nodes(0).Checked = True
                                                                 press(wiz, "Next >")
                                                                 press(wiz, "Next >")
                                                                 wiz.txtModuleName.Text = "H12Mod"
                                                                 press(wiz, "Next >")
                                                                 summary = wiz.lblSummary.Text
                                                                 press(wiz, "Finish")
                                                             End Sub))
            Assert.Single(seen)
            Assert.Contains("succeeded", summary)
            Assert.Equal("from module", _app.Ui(Function() _app.App.ExecuteSilentReturnString("Import-Module H12Mod; Get-H12A")))
        Finally
            _app.Ui(Function() _app.App.ExecuteSilentReturnString("Get-Module H12Mod | ForEach-Object { Remove-Module $_; Remove-Item -Recurse (Split-Path $_.Path) }"))
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' The module file wraps each script in a region naming it and leaves out signature blocks.
    <Fact>
    Public Sub PublishedModuleDropsSignatureBlocks()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim a As String = Path.Combine(dir, "a.ps1"), b As String = Path.Combine(dir, "b.ps1"), psm1 As String = Path.Combine(dir, "m.psm1")
        File.WriteAllText(a, "function A { 1 }")
        File.WriteAllText(b, "function B { 2 }" & vbCrLf & "# SIG # Begin signature block" & vbCrLf & "# MIIabc" & vbCrLf & "# SIG # End signature block" & vbCrLf)
        File.WriteAllText(psm1, "old")
        Try
            _app.Ui(Sub()
                        Using wiz As New PublishToModuleWizard()
                            Assert.True(CBool(Run(wiz, "CreateModule", psm1, New String() {a, b})))
                        End Using
                    End Sub)
            Dim text As String = File.ReadAllText(psm1)
            Assert.Contains("#region Originating script: '" & a & "'", text)
            Assert.Contains("function A { 1 }", text)
            Assert.Contains("function B { 2 }", text)
            Assert.DoesNotContain("SIG #", text)
            Assert.DoesNotContain("old", text)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' Publish to module, analysis: every checked script is listed; scripts that run commands
    ' outside functions, or have none, start unchecked; the function counts are summed.
    <Fact>
    Public Sub PublishWizardAnalysesTheSelectedScripts()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "sub"))
        File.WriteAllText(Path.Combine(dir, "tools.ps1"), "function Get-A { if ($true) { 'a' } }")
        File.WriteAllText(Path.Combine(dir, "runs.ps1"), "function Get-C { 1 }" & vbLf & "Write-Output hi")
        File.WriteAllText(Path.Combine(dir, "sub", "more.ps1"), "function Get-B { 1 }" & vbLf & "filter F { 2 }")
        File.WriteAllText(Path.Combine(dir, "types.ps1xml"), "<x/>")
        Try
            _app.Ui(Sub()
                        Using wiz As New PublishToModuleWizard()
                            wiz.Show()
                            wiz.txtStartPath.Text = dir
                            Turn(wiz, wiz.WizardPageScope, wiz.WizardPageSelectScripts)
                            wiz.tvwSelectScripts.Nodes(0).Checked = True
                            Turn(wiz, wiz.WizardPageSelectScripts, wiz.WizardPageAnalysis)
                            Dim rows = wiz.DataGridViewXScript.Rows.Cast(Of DataGridViewRow)().ToDictionary(Function(r) CStr(r.Cells(2).Value))
                            Assert.Equal(New String() {"more", "runs", "tools"}, rows.Keys.OrderBy(Function(k) k).ToArray())
                            Assert.Equal("2", rows("more").Cells(5).Value)
                            Assert.Equal("1", rows("tools").Cells(5).Value)
                            Assert.Equal("X", rows("runs").Cells(4).Value)
                            Assert.False(CBool(rows("runs").Cells(0).Value))
                            Assert.True(CBool(rows("tools").Cells(0).Value))
                            Assert.Equal("Selected scripts: 2  functions: 3", wiz.lblTotals.Text)
                        End Using
                    End Sub)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' Publish to module, analysis: a hashtable in a function does not end the function, so the
    ' script passes; unchecking every row with the header box disables Next.
    <Fact>
    Public Sub PublishWizardAnalysisKeepsHashtablesInsideTheFunction()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "hash.ps1"), "function Get-H {" & vbLf & "$h = @{ a = 1 }" & vbLf & "Get-Date" & vbLf & "}")
        Try
            _app.Ui(Sub()
                        Using wiz As New PublishToModuleWizard()
                            wiz.Show()
                            wiz.txtStartPath.Text = dir
                            Turn(wiz, wiz.WizardPageScope, wiz.WizardPageSelectScripts)
                            wiz.tvwSelectScripts.Nodes(0).Checked = True
                            Turn(wiz, wiz.WizardPageSelectScripts, wiz.WizardPageAnalysis)
                            Assert.True(CBool(wiz.DataGridViewXScript.Rows(0).Cells(0).Value), "the script failed the analysis")
                            Dim all = CType(wiz.GetType().GetProperty("cbCheckUncheckALL", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(wiz, Nothing), CheckBox)
                            all.Checked = True
                            all.Checked = False
                            Assert.Equal(eWizardButtonState.False, wiz.WizardPageAnalysis.NextButtonEnabled)
                        End Using
                    End Sub)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' Publish to module with no user module folder ($env:PSModulePath empty): the summary reports
    ' the failure, not success.
    <Fact>
    Public Sub PublishWithoutAModuleFolderReportsTheFailure()
        _app.Ui(Function() _app.App.ExecuteSilentReturnString("$savedModulePath = $env:PSModulePath; $env:PSModulePath = ''"))
        Try
            Dim summary As String = _app.Ui(Function()
                                                Using wiz As New PublishToModuleWizard()
                                                    Run(wiz, "PublishToModule")
                                                    Return wiz.lblSummary.Text
                                                End Using
                                            End Function)
            Assert.Contains("Publish to module failed.", summary)
        Finally
            _app.Ui(Function() _app.App.ExecuteSilentReturnString("$env:PSModulePath = $savedModulePath"))
        End Try
    End Sub

    ' Profiles: the ribbon button opens the dialog with the five profiles; OK stores which of them
    ' are skipped (the check box means "run").
    <Fact>
    Public Sub ProfilesDialogStoresTheSkippedProfiles()
        Dim shown As Boolean = False
        Try
            WithDialog(Sub() _app.Click(_app.App.ButtonItemProfiles),
                       Sub()
                           Dim dlg As PSP.dlgManageProfiles = PSP.My.MyProject.Forms.dlgManageProfiles
                           shown = dlg.Visible
                           dlg.CheckProfile3.Checked = False
                           dlg.CheckProfile4.Checked = True
                           dlg.OK_Button.PerformClick()
                       End Sub)
            Assert.True(shown, "the profiles dialog did not open")
            Assert.True(GetUserSettingBoolean(settingprops.SkipProfile3))
            Assert.False(GetUserSettingBoolean(settingprops.SkipProfile4))
        Finally
            _app.Ui(Sub() SetUserSettingBoolean(settingprops.SkipProfile3, False))
        End Try
    End Sub
End Class
