' Fills the options dialog's controls from the stored user settings and writes them back, and
' handles the dialog's buttons, text boxes and tab changes. InitializeValues reads each setting
' through UserSettingValues into its control, and SaveValues later writes the controls back in the
' same setting keys. Both the proxy password and a combined e-mail settings string pass through
' ClassEncrypt on the way in and out. After writing, SaveValues re-reads several settings into
' their boxes and calls SettingsChanged on the main application. Tab-change handling blocks
' leaving the e-mail or sharing tab while its input fails validation.
#Region " Imports "

Imports System.IO
Imports DevComponents.DotNetBar
Imports PSP.Utils
Imports System.Threading
Imports PSP.FileHelper

#End Region


Partial Friend Class dlgGeneralOptions
    Inherits System.Windows.Forms.Form


#Region " Private Methods "

    ''' <summary>
    ''' Copies every stored setting into its control when the dialog is set up. All steps share one
    ''' outer Try, so an exception in any step skips every step after it, and the Catch only logs
    ''' it. Steps near the end, such as the encoding list, are therefore the ones left unset when
    ''' something earlier fails.
    ''' </summary>
    Private Sub InitializeValues()
        Try
            Dim i As Integer = -1


            CheckBoxAutoSave.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoSaveDocuments)

            optStartMiniMode.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.MiniModeOnOFF)
            ' The check box shows the inverse of the stored flag, and SaveValues writes Not of the
            ' box back, so the two negations must be changed together.
            optTestExecutionPolicy.Checked = Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DoNotAskExecutionPolicy)

            optCrossScriptDebuging.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutomaticLoading)
            optOpenPreviouslyOpenedDocs.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.OpenLastOpened)
            optEvaluateCacheData.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.CheckForCacheData)

            ' Both of these boxes are also inverted against their stored values, matched by the
            ' Not in SaveValues.
            optPersistedSnapins.Checked = Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.PersistedSnapins)
            optPersistedModules.Checked = Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.PersistedModules)

            CheckBoxExecuteOnDC.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.QCSExecuteOnDoubleClick)
            CheckBoxExecuteOnEnter.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.QCSExecuteOnEnter)
            CheckBoxShowExecuteWarning.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning)

            CheckBoxDownloadNoInfo.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DoNotAskDownloadScript)

            ' The read is given 1 and 60 as bounds; when it reports failure, the box shows 5
            ' instead of whatever landed in i.
            If Not UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.AutoSaveInterval, i, 1, 60) Then
                i = 5
            End If
            Try
                ' Assigning the Integer to Text converts it to a string, for example 5 becomes
                ' "5"; a failure here is logged locally so the outer steps still run.
                TextSaveInterval.Text = i
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
            End Try


            checkAutoCorrect.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoCorrectSyntaxErrors)
            optAutoIntellisense.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutomaticIntellisense)

            optSaveAlias.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveAlias)
            optSaveDock.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveDock)
            optSaveHistory.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveHistory)
            optSaveWindowPosition.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveWindowPosition)
            optQuickEditEnabled.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.QuickEditEnabled)
            optAllowCtrlCForClip.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AllowCtrlCForClip)
            optEnableFormMove.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EnableFormMove)

            ' Reset to -1 so nothing is carried over from the interval read above.
            i = -1
            ' Stored values 2, 1 and 0 select All, Space and None. If the read fails or gives
            ' another value, no option is set here and the designer's default selection stays.
            If UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.DiscardMode, i, 0, 2) Then
                Select Case i
                    Case 2
                        optDiscardMode_All.Checked = True
                    Case 1
                        optDiscardMode_Space.Checked = True
                    Case 0
                        optDiscardMode_None.Checked = True
                End Select
            End If

            optLoadSettings.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.LoadSettings)
            optEnableShiftOverride.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EnableShiftOverride)
            optAutoSizeHorizontal.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoSizeHorizontal)
            optSaveSettings.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveSettings)

            optAllFonts.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseVariableWidthFonts)

            TextBoxItemShareDir.TextBox.Text = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.DefaultNetworkShare)


            'Get the email configuration from the user settings
            ControlSMTPEmailConfig1.InitializeControl(GlobalVars.SMTPProvider)


            checkUseTimeStampServer.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseTimestampServer)
            TextTimestampServer.TextBox.Text = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.TimestampServer)
            ' Runs after the URL text is loaded. If the stored URL is not valid, this disables and
            ' unchecks the timestamp box, overriding the value read just above, and a later save
            ' then stores False.
            ValidateURL()

            CheckBoxUseOutGridView.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseOutGridView)


            checkUseLineNumbering.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSLineNumbering)
            checkUseWordWrap.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSWordWrap)

            checkShowWhitespace.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSShowWhitespace)
            checkShowLineEnds.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSShowLineEndings)

            ' The box is bound to the DontAutoCaseCorrect key as it stands, and SaveValues writes
            ' the same key from the same box.
            checkAutoCaseCorrect.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DontAutoCaseCorrect)
            checkConvertTabsToSpaces.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoConvertTabs)
            ' The tab size is kept as a string in both directions, with no numeric check here.
            TextTabSize.Text = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.TabSize)

            checkShowWhitetabs.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EditorPSShowWhitetabs)

            CheckUseTemplates.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseTemplates)

            CheckBoxUseProxyServer.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.IsProxyServer)

            ' Runs only once the proxy check box holds its stored value.
            SetProxyServerFields()

            TextBoxProxyPort.Text = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyPort)
            TextBoxProxyUser.Text = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyUser)
            TextBoxProxyAddress.Text = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyServer)


            ' The stored password is kept encrypted, so it is decrypted before display.
            Dim strRval As String = ClassEncrypt.Decrypt(UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.ProxyPassword))


            ' A result that is empty or only spaces clears the box. A shorter password is padded
            ' with trailing spaces to 16 characters, for example "abc" becomes "abc" plus 13
            ' spaces. SaveValues trims before encrypting, so the padding is not stored.
            If strRval.Trim.Length > 0 Then
                TextBoxProxyPassword.Text = strRval
                If TextBoxProxyPassword.Text.Length < 16 Then
                    TextBoxProxyPassword.Text = TextBoxProxyPassword.Text.PadRight(16)
                End If
            Else
                TextBoxProxyPassword.Text = ""
            End If

            ' Cleared first so that running this again does not add duplicate entries.
            ComboBoxItemSCCList.Items.Clear()
            ' Defaults to 0, which selects "None" when add-ins exist or the placeholder when none
            ' do.
            Dim SccListIndex As Integer = 0
            Dim sccString As String = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.SCCPlugin)

            ' With add-ins present, "None" sits at index 0 and the add-in keys follow. Each key's
            ' index is therefore Count - 1 right after it is added. For keys A and B with stored
            ' value B, the items are None, A, B and the index becomes 2. A stored value that
            ' matches no key leaves "None" selected.
            If GlobalVars._sccDict.Count > 0 Then

                ComboBoxItemSCCList.Items.Add("None")
                ComboBoxItemSCCList.Enabled = True
                For Each key As String In GlobalVars._sccDict.Keys

                    ComboBoxItemSCCList.Items.Add(key)
                    If key = sccString Then

                        SccListIndex = ComboBoxItemSCCList.Items.Count - 1

                    End If
                Next
                ComboBoxItemSCCList.SelectedItem = ComboBoxItemSCCList.Items(SccListIndex)
            Else

                ' Without add-ins the combo shows a single placeholder entry and is disabled, so
                ' the user cannot change it.
                ComboBoxItemSCCList.Items.Add("No Addins are installed")
                ComboBoxItemSCCList.SelectedItem = ComboBoxItemSCCList.Items(0)
                ComboBoxItemSCCList.Enabled = False

            End If
            Dim encoding As String = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.Encoding)
            ' An empty stored encoding maps to the "Default" entry.
            If encoding = "" Then
                encoding = "Default"
            End If
            ' The four entries are added only when the list is empty, so reopening does not
            ' duplicate them.
            If ComboBoxEncoding.Items.Count = 0 Then
                ComboBoxEncoding.Items.Add("Default")
                ComboBoxEncoding.Items.Add("Unicode")
                ComboBoxEncoding.Items.Add("Unicode (Big-Endian)")
                ComboBoxEncoding.Items.Add("Unicode (UTF-8)")

            End If
            ' A stored name that is not one of the four entries makes IndexOf return -1, and the
            ' indexer then throws. The outer Catch logs this and leaves no encoding selected,
            ' which the null check in SaveValues allows for.
            ComboBoxEncoding.SelectedItem = ComboBoxEncoding.Items(ComboBoxEncoding.Items.IndexOf(encoding))

        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes each control back to its setting key, using the same inversions as InitializeValues.
    ''' This method has no outer Try, so an exception outside the interval block propagates to the
    ''' caller and leaves later settings unwritten. The ShowExecuteWarning and QCS keys are written
    ''' at both the start and the end with the same values.
    ''' </summary>
    Private Sub SaveValues()

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning, CheckBoxShowExecuteWarning.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.QCSExecuteOnDoubleClick, CheckBoxExecuteOnDC.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.QCSExecuteOnEnter, CheckBoxExecuteOnEnter.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AutoCorrectSyntaxErrors, checkAutoCorrect.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AutomaticIntellisense, optAutoIntellisense.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AutoSizeHorizontal, optAutoSizeHorizontal.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.EnableShiftOverride, optEnableShiftOverride.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AllowCtrlCForClip, optAllowCtrlCForClip.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.EnableFormMove, optEnableFormMove.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AutoSaveDocuments, CheckBoxAutoSave.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.OpenLastOpened, optOpenPreviouslyOpenedDocs.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.CheckForCacheData, optEvaluateCacheData.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.EditorPSLineNumbering, checkUseLineNumbering.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.EditorPSWordWrap, checkUseWordWrap.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.EditorPSShowWhitespace, checkShowWhitespace.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.EditorPSShowLineEndings, checkShowLineEnds.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AutoConvertTabs, checkConvertTabsToSpaces.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.DontAutoCaseCorrect, checkAutoCaseCorrect.Checked)

        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.TabSize, TextTabSize.Text)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.EditorPSShowWhitetabs, checkShowWhitetabs.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.UseTemplates, CheckUseTemplates.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.MiniModeOnOFF, optStartMiniMode.Checked)

        ' Inverted back to match the inverted load, so an unchanged box saves the value it was
        ' loaded from.
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.DoNotAskExecutionPolicy, Not optTestExecutionPolicy.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.AutomaticLoading, optCrossScriptDebuging.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.PersistedSnapins, Not optPersistedSnapins.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.PersistedModules, Not optPersistedModules.Checked)

        ' The keypress filter allows only digits, but an empty box makes CInt throw. That is
        ' logged here and the interval is left unchanged. The value is written without the 1 to 60
        ' bounds used on load.
        Try
            UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.AutoSaveInterval, CInt(TextSaveInterval.Text))
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
        End Try

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.UseVariableWidthFonts, optAllFonts.Checked)

        ' Maps the checked option back to 2, 1 or 0. If none of the three is checked, DiscardMode
        ' is not written at all.
        If optDiscardMode_All.Checked = True Then
            UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.DiscardMode, 2)
        ElseIf optDiscardMode_Space.Checked = True Then
            UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.DiscardMode, 1)
        ElseIf optDiscardMode_None.Checked = True Then
            UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.DiscardMode, 0)
        End If

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.LoadSettings, optLoadSettings.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.QuickEditEnabled, optQuickEditEnabled.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.SaveAlias, optSaveAlias.Checked)
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.SaveDock, optSaveDock.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.IsProxyServer, CheckBoxUseProxyServer.Checked)
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.ProxyPort, TextBoxProxyPort.Text)
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.ProxyUser, TextBoxProxyUser.Text)
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.ProxyServer, TextBoxProxyAddress.Text)

        ' Trimmed before encryption, which removes the 16-character padding added on load along
        ' with any leading or trailing spaces.
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.ProxyPassword, ClassEncrypt.Encrypt(TextBoxProxyPassword.Text.Trim))

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.SaveHistory, optSaveHistory.Checked)

        Dim counter As Integer = 1


        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.SaveSettings, optSaveSettings.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.SaveWindowPosition, optSaveWindowPosition.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning, CheckBoxShowExecuteWarning.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.QCSExecuteOnDoubleClick, CheckBoxExecuteOnDC.Checked)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.QCSExecuteOnEnter, CheckBoxExecuteOnEnter.Checked)

        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.DefaultNetworkShare, TextBoxItemShareDir.TextBox.Text)

        ' Called before the provider fields are read below, so that the values come from the
        ' e-mail control's current state.
        ControlSMTPEmailConfig1.updateProviderInfo()
        ' Builds ten provider fields in a fixed order, each followed by the marker "|ESSetting|",
        ' and then encrypts the whole string. Anything that splits it back must use the same
        ' order. Because of the trailing marker, a split yields eleven parts with an empty last
        ' one. Every field goes through ToString, so a field that is Nothing throws here.
        Dim encodedsettings As String = ""
        encodedsettings = encodedsettings & GlobalVars.SMTPProvider.SenderName.ToString() & "|ESSetting|"
        encodedsettings = encodedsettings & GlobalVars.SMTPProvider.SenderEmailAddress.ToString() & "|ESSetting|"
        encodedsettings = encodedsettings & GlobalVars.SMTPProvider.ServerName.ToString() & "|ESSetting|"
        encodedsettings = encodedsettings & GlobalVars.SMTPProvider.Timeout.ToString() & "|ESSetting|"
        encodedsettings = encodedsettings & GlobalVars.SMTPProvider.UserName.ToString() & "|ESSetting|"
        encodedsettings = encodedsettings & GlobalVars.SMTPProvider.Password.ToString() & "|ESSetting|"
        encodedsettings = encodedsettings & GlobalVars.SMTPProvider.Port.ToString() & "|ESSetting|"
        encodedsettings = encodedsettings & GlobalVars.SMTPProvider.RequiresAuthentication.ToString() & "|ESSetting|"
        encodedsettings = encodedsettings & GlobalVars.SMTPProvider.ProviderName.ToString() & "|ESSetting|"
        encodedsettings = encodedsettings & GlobalVars.SMTPProvider.useSSL.ToString() & "|ESSetting|"

        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.EmailSetting, ClassEncrypt.Encrypt(encodedsettings))

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.UseTimestampServer, checkUseTimeStampServer.Checked)
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.TimestampServer, TextTimestampServer.TextBox.Text)

        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.UseOutGridView, CheckBoxUseOutGridView.Checked)


        ' Stores the combo's displayed text, so the saved value is "None", an add-in key, or the
        ' placeholder when no add-ins are installed.
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.SCCPlugin, ComboBoxItemSCCList.Text)

        ' Skipped when no encoding is selected, since SelectedItem is Nothing when the load above
        ' selected none.
        If ComboBoxEncoding.SelectedItem IsNot Nothing Then UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.Encoding, ComboBoxEncoding.SelectedItem.ToString)


        Dim index As Integer = -1

        ' Re-reads these settings into their boxes, so they show what the store holds after the
        ' writes above.
        optAutoIntellisense.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutomaticIntellisense)

        optSaveAlias.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveAlias)
        optSaveDock.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveDock)
        optSaveHistory.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveHistory)

        optSaveWindowPosition.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveWindowPosition)

        index = -1

        optLoadSettings.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.LoadSettings)
        optEnableShiftOverride.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EnableShiftOverride)
        optAutoSizeHorizontal.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoSizeHorizontal)
        optSaveSettings.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveSettings)
        ' Notifies the main application only after every write and re-read above has finished.
        GlobalVars._mainapp.SettingsChanged()

    End Sub

#End Region

#Region " Control Event Handlers "

    Private Sub ButtonItemUpdateConsoleProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemUpdateConsoleProperties.Click
        Mainform.ct.ShowProperties()
    End Sub

    Private Sub ButtonItemUpdateBWLists_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemUpdateBWLists.Click
        Using bwlist As New dlgListManager
            bwlist.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Asks for confirmation and then sets the four QuickClick boxes to their defaults. SaveValues
    ''' then stores every control in the dialog, so other pending edits are saved as well, before
    ''' the default panels are restored and the dialog closes.
    ''' </summary>
    Private Sub ButtonItemResetQCDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemResetQCDefault.Click

        Dim msg As String = "This will remove all custom QuickClick Solution Sets from your library, restore the default Solution Sets and reset the Security settings." & vbCrLf & vbCrLf & _
        "NOTE: Removed Solution Sets will not be deleted." & vbCrLf & vbCrLf & _
        "Continue?"

        Dim ds As DialogResult = MessageBoxEx.Show(Me, msg, "Options", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        ' Any answer other than Yes continues, but the dialog only offers Yes and No.
        If ds = DialogResult.No Then Exit Sub

        CheckBoxExecuteOnEnter.Checked = True
        CheckBoxExecuteOnDC.Checked = True
        CheckBoxShowExecuteWarning.Checked = True
        CheckBoxUseOutGridView.Checked = False

        SaveValues()
        GlobalVars._mainapp.QuickClickLibrary.RestoreDefaultPanels()

        Me.Close()
    End Sub


    ''' <summary>
    ''' Places the tooltip at the mouse pointer and sets its custom width to 400.
    ''' </summary>
    Private Sub SuperTooltip1_BeforeTooltipDisplay(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperTooltipEventArgs) Handles SuperTooltip1.BeforeTooltipDisplay
        ' Handles the BeforeTooltipDisplay event of the SuperTooltip1 control.
        e.Location = MousePosition
        e.TooltipInfo.CustomSize = New Size(400, 0)
    End Sub

    ''' <summary>
    ''' Rejects any key that is neither a digit nor a control character, so Backspace still works.
    ''' </summary>
    Private Sub TextSaveInterval_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextSaveInterval.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub ButtonItemEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemEmail.Click
        ' These three buttons each switch the tab control to one panel.
        Me.TabControl1.SelectedPanel = TabControlPanelEmail
    End Sub

    Private Sub ButtonItemSharing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemSharing.Click
        Me.TabControl1.SelectedPanel = Me.TabControlPanel1
    End Sub

    Private Sub ButtonItemResources_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemResources.Click
        Me.TabControl1.SelectedPanel = TabControlPanelResources
    End Sub

    ''' <summary>
    ''' Starts the folder browser at the current share only when TestPathPermission returns more
    ''' than 0, meaning the folder exists and can be listed; otherwise the start path is empty. The
    ''' permission test shows its own message boxes, so a bad existing path can raise errors before
    ''' the browser opens.
    ''' </summary>
    Private Sub ButtonItemBrowseShare_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemBrowseShare.Click
        bSetHandler = True
        Me.FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
        If TextBoxItemShareDir.TextBox.Text.Trim <> "" And TestPathPermission(TextBoxItemShareDir.TextBox.Text.Trim) > 0 Then
            Me.FolderBrowserDialog1.SelectedPath = TextBoxItemShareDir.TextBox.Text.Trim
        Else
            Me.FolderBrowserDialog1.SelectedPath = ""
        End If

        Dim result As DialogResult = Me.FolderBrowserDialog1.ShowDialog
        If result = DialogResult.OK Then

            ' The chosen folder is tested again. A result of 0 or below adds the "No access"
            ' message on top of the test's own message, but the path stays in the box.
            Me.TextBoxItemShareDir.TextBox.Text = Me.FolderBrowserDialog1.SelectedPath
            If TextBoxItemShareDir.TextBox.Text.Length > 0 Then
                If TestPathPermission(TextBoxItemShareDir.TextBox.Text) <= 0 Then MessageBoxEx.Show(Me, "No access to selected directory", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns 2 for an empty path or a folder that exists, can be listed and passes the write
    ''' check. It returns 0 when the folder is missing or listing it throws, and 1 when it is listed
    ''' but the write check fails or throws. Each failure shows a message box itself, so callers
    ''' only compare the result against 0.
    ''' </summary>
    Private Function TestPathPermission(ByVal path As String) As Integer
        If path.Trim.Length = 0 Then Return 2
        Try
            If Directory.Exists(path) Then
                Dim diDir As New DirectoryInfo(path)
                ' The listing is done only to make an unreadable folder throw into the Catch
                ' below.
                diDir.GetFiles()
            Else
                MessageBoxEx.Show(Me, "Network share does not exist.", "Collaboration Option", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return (0)
            End If
        Catch ex As Exception
            MessageBoxEx.Show(Me, "Error: " + ex.Message, "Collaboration Option", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        End Try
        Try

            ' Reached only after the folder listed successfully, so a result of 1 always means
            ' readable but not confirmed writable.
            If Not PermissionCheck.PermissionChecker.hasWritePermission(path) Then
                MessageBoxEx.Show(Me, "Share does not have write permissions.", "Collaboration Option", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return 1
            End If

        Catch ex As Exception
            MessageBoxEx.Show(Me, "Error: " + ex.Message, "Collaboration Option", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 1
        End Try
        Return 2
    End Function

    ''' <summary>
    ''' Reports the result of the same check that runs on load and on every edit, and that check
    ''' also updates the timestamp box state.
    ''' </summary>
    Private Sub ButtonValidTimeStampUrl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonValidTimeStampUrl.Click
        If ValidateURL() Then
            MessageBoxEx.Show(Me, "'" & TextTimestampServer.TextBox.Text & "' is a valid URL string!", "PowerShellPlus Options", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Else
            MessageBoxEx.Show(Me, "'" & TextTimestampServer.TextBox.Text & "' is not a valid URL string. Use this format - http://serverUri", "PowerShellPlus Options", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Returns whether the timestamp server text is a valid URL string. As a side effect it enables
    ''' the timestamp check box when the URL is valid, and disables and unchecks it when not, so an
    ''' invalid URL can never be saved as in use.
    ''' </summary>
    Private Function ValidateURL() As Boolean
        If helpers.IsValidUrlString(TextTimestampServer.TextBox.Text) Then
            'valid url
            checkUseTimeStampServer.Enabled = True
            Return True
        Else
            checkUseTimeStampServer.Enabled = False
            checkUseTimeStampServer.Checked = False
            Return False
        End If
    End Function

    Private Sub TextTimestampServer_InputTextChanged(ByVal sender As Object) Handles TextTimestampServer.InputTextChanged
        ValidateURL()
    End Sub

    ''' <summary>
    ''' Cancels leaving the e-mail tab while the e-mail control is not OK, and leaving the sharing
    ''' tab while a non-empty share path tests at 0. Setting the matching side button to Checked
    ''' keeps it in step with the tab that stays selected. An empty share path is allowed through.
    ''' </summary>
    Private Sub TabControl1_SelectedTabChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangingEventArgs) Handles TabControl1.SelectedTabChanging
        If Not e.OldTab Is Nothing Then
            If e.OldTab.Name = TabItemEmail.Name Then
                If Not ControlSMTPEmailConfig1.OK Then
                    ButtonItemEmail.Checked = True
                    e.Cancel = True
                End If
            End If
            If e.OldTab.Name = TabItemSharing.Name Then
                ' AndAlso skips the permission test, and its message boxes, when the box is empty.
                If TextBoxItemShareDir.TextBox.Text.Length > 0 AndAlso TestPathPermission(TextBoxItemShareDir.TextBox.Text) <= 0 Then
                    MessageBoxEx.Show(Me, "No access to selected directory", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ButtonItemSharing.Checked = True
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

#End Region

End Class
