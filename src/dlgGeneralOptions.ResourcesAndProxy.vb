' Handles the options dialog's editor font, resource links, proxy fields, tab size input and
' template reset. The font button seeds a FontDialog from the stored face, size and style. When
' the user accepts, it applies the choice to the active editor if one is open, then saves it back.
' Each proxy text box writes every edit straight into user settings, trimmed, with the password
' passed through ClassEncrypt.Encrypt. SetProxyServerFields greys those boxes out whenever the
' proxy checkbox is cleared. Key filters keep the port and tab size boxes to digits, and the
' template reset copies the installed template folder over the per-user one.
Partial Class dlgGeneralOptions
    Inherits System.Windows.Forms.Form

    Private Sub ButtonChangeFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonChangeFont.Click
        ' fs and fsty start at 12 and 0 and are handed to the numeric setting reads below with the
        ' limits 6 to 30 and 0 to 16, so they serve as the starting size and style for the dialog.
        Dim fs As Integer = 12
        Dim fsty As Integer = 0

        With FontDialog1
            ' The dialog lists only fixed-pitch fonts unless the user has turned on variable-width
            ' fonts.
            .FixedPitchOnly = (Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseVariableWidthFonts))   'Set to true for fonts with equal witdth

            UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorFontSize, fs, 6, 30)
            UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorFontStyle, fsty, 0, 16)
            ' The stored style integer is cast to the FontStyle flags, so for example 3 becomes
            ' Bold and Italic, and 0 is Regular.
            .Font = New Font(UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.EditorFontFace), Convert.ToSingle(fs), CType(fsty, FontStyle))

            ' Hiding effects removes the underline, strikeout and colour choices from the dialog.
            .ShowEffects = False

            Dim dg As DialogResult = .ShowDialog()
            If dg = DialogResult.OK Then
                ' The font is applied to the live editor only if one exists and has not been
                ' disposed; text and line-number margin get the same font so the numbers line up
                ' with the rows.
                If Not _mainapp._activeEdit Is Nothing _
                    AndAlso Not (_mainapp._activeEdit).IsDisposed Then
                    _mainapp._activeEdit.Font = .Font
                    _mainapp._activeEdit.LineNumberMarginFont = .Font
                End If

                ' Face name, size and style are saved so the next opening of this dialog and later
                ' editors start from the chosen font.
                UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.EditorFontFace, .Font.FontFamily.Name)
                UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.EditorFontSize, .Font.Size)
                UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.EditorFontStyle, .Font.Style)


            End If

        End With

    End Sub

    Private Sub ButtonItemAssociateFiles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemAssociateFiles.Click
        Mainform.Show_DialogFileAssoc()

    End Sub

    Private Sub OptionResources1_CheckUpdatesClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionResources1.CheckUpdatesClick
        Dim version As String = Application.ProductVersion.Replace(".", "")
        Dim s As String = "http://www.vendor.example/webscripts/VersionCheck.aspx?productid=psplus" & "&v=" & version & "&guid=" & Guid.NewGuid.ToString
        _mainapp.openWebPage(s)

    End Sub

    Private Sub OptionResources1_SupportClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionResources1.SupportClick
        _mainapp.openWebPage("http://www.vendor.example/ecommsupport/")

    End Sub

    Private Sub OptionResources1_AboutMelretroClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionResources1.AboutMelretroClick
        _mainapp.openWebPage("http://www.vendor.example/")

    End Sub

    Private Sub OptionResources1_PScomClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionResources1.PScomClick
        _mainapp.openWebPage("http://community.vendor.example/forums/powershell-community")

    End Sub

    Private Sub OptionResources1_AboutClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionResources1.AboutClick
        _mainapp.ShowLicenseStatus()

    End Sub

    Private Sub CheckBoxUseProxyServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxUseProxyServer.Click
        SetProxyServerFields()

    End Sub

    Private Sub TextBoxProxyPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxProxyPort.KeyPress
        ' Marking the key handled drops it, so only digits and control keys such as Backspace
        ' reach the port box.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Enables or disables all four proxy fields together from the checkbox, and runs on each click
    ''' of that checkbox.
    ''' </summary>
    Private Sub SetProxyServerFields()
        ' The items below will appear grayed if
        ' Not enabled.
        If CheckBoxUseProxyServer.Checked Then
            TextBoxProxyAddress.Enabled = True
            TextBoxProxyPort.Enabled = True
            TextBoxProxyUser.Enabled = True
            TextBoxProxyPassword.Enabled = True
        Else
            TextBoxProxyAddress.Enabled = False
            TextBoxProxyPort.Enabled = False
            TextBoxProxyUser.Enabled = False
            TextBoxProxyPassword.Enabled = False
        End If

    End Sub

    Private Sub TextTabSize_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextTabSize.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        Else
            ' A typed "0" is rejected with an error and discarded, so the tab size box accepts
            ' only the digits 1 to 9.
            If e.KeyChar = "0" Then
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, "Valid range for Tab Size is 1 to 9", "Editor Option", MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub ButtonItemResetTemplates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemResetTemplates.Click
        Try
            ' After confirmation, the template folder under the user's local application data is
            ' overwritten from the Internal\Templates folder in the application folder. Files of
            ' the same name are replaced, and files that exist only in the user folder stay. Any
            ' exception is written to the log with message, source and stack trace, and no message
            ' is shown to the user.
            If DevComponents.DotNetBar.MessageBoxEx.Show(Me, "This will reset to default templates?", "Reset Templates", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then

                'get the appData folder
                ' (C:\Users\<user>\AppData\Local)
                Dim appdataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                'set templates folder in that location
                ' (e.g. C:\Users\<user>\AppData\Local\PowerShellPlus\Templates)
                Dim _tmplFolder As String = IO.Path.Combine(IO.Path.Combine(appdataFolder, "PowerShellPlus"), "Templates")
                'Set reset src folder
                Dim _resetSrcTemplateFolder As String = IO.Path.Combine(IO.Path.Combine(PermissionCheck.PermissionChecker.public_appfolder, "Internal"), "Templates")
                'Call copy code to replace templage files with original ones
                My.Computer.FileSystem.CopyDirectory(_resetSrcTemplateFolder, _tmplFolder, True)
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)

        End Try

    End Sub

    Private Sub TextBoxProxyPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxProxyPassword.TextChanged
        ' The password is trimmed and encrypted before it is stored, and it is saved again on
        ' every keystroke.
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.ProxyPassword, ClassEncrypt.Encrypt(TextBoxProxyPassword.Text.Trim))

    End Sub

    Private Sub TextBoxProxyAddress_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxProxyAddress.TextChanged
        ' The address is stored trimmed as it is typed, with no check that it forms a valid host.
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.ProxyServer, TextBoxProxyAddress.Text.Trim)

    End Sub

    Private Sub TextBoxProxyPort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxProxyPort.TextChanged
        ' The port is stored as a string, and the KeyPress filter above keeps typed characters to
        ' digits.
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.ProxyPort, TextBoxProxyPort.Text.Trim)

    End Sub

    Private Sub TextBoxProxyUser_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxProxyUser.TextChanged
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.ProxyUser, TextBoxProxyUser.Text.Trim)

    End Sub

    Private Sub ButtonItemSourceControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemSourceControl.Click
        ' Switches the options tab control to the second panel.
        Me.TabControl1.SelectedPanel = (Me.TabControlPanel2)

    End Sub

    Private Sub OptionResources1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionResources1.Load

    End Sub
End Class
