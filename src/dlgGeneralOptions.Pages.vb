' Provides page navigation and the OK/Cancel handling for the options dialog. SelectIndex clamps a
' page number to 0–9, runs InitializeValues, then checks the matching navigation button and calls
' its click handler, so opening the dialog on a page behaves like a user click. Each navigation
' handler only swaps the panel shown in TabControl1. OK checks the email or sharing settings only
' when that tab is showing. A failed check keeps the dialog open without saving, and a passing one
' calls SaveValues and closes with an OK result.
Partial Class dlgGeneralOptions
    Inherits System.Windows.Forms.Form

    Friend Sub SelectIndex(ByVal index As Integer)
        ' Out-of-range numbers are pulled to the nearest end, so -3 becomes 0 and 12 becomes 9,
        ' and the Select Case below always finds a match.
        If index < 0 Then
            index = 0
        End If
        If index > 9 Then
            index = 9
        End If

        ' This is the same initialization the Load handler runs, done here before a page is
        ' chosen.
        InitializeValues()

        Select Case index
            Case 0
                ' The click handler is called directly after checking the button, so the panel
                ' switch happens without a real click.
                ButtonItemStartup.Checked = True
                ButtonItemStartup_Click(Me, EventArgs.Empty)
            Case 1
                ButtonItemAutoCompletion.Checked = True
                ButtonItemAutoCompletion_Click(Me, EventArgs.Empty)
            Case 2
                ButtonItemConsole.Checked = True
                ButtonItemConsole_Click(Me, EventArgs.Empty)
            Case 3
                ButtonItemEditor.Checked = True
                ButtonItemEditor_Click(Me, EventArgs.Empty)
            Case 4
                ButtonItemUserSettings.Checked = True
                ButtonItemUserSettings_Click(Me, EventArgs.Empty)
            Case 5
                ButtonItemQuickClickLibrary.Checked = True
                ButtonItemQuickClickLibrary_Click(Me, EventArgs.Empty)
            Case 6
                ButtonItemEmail.Checked = True
                ButtonItemEmail_Click(Me, EventArgs.Empty)
            Case 7
                ButtonItemSharing.Checked = True
                ButtonItemSharing_Click(Me, EventArgs.Empty)
            Case 8
                ButtonItemSourceControl.Checked = True
                ButtonItemSourceControl_Click(Me, EventArgs.Empty)
            Case 9
                ButtonItemResources.Checked = True
                ButtonItemResources_Click(Me, EventArgs.Empty)
        End Select
    End Sub

    Private Sub OK_Button_Click( _
      ByVal sender As System.Object, _
      ByVal e As System.EventArgs) Handles OK_Button.Click

        ' Only the tab currently shown is validated, and settings on other tabs are not checked
        ' before saving.
        If TabControl1.SelectedTab.Name = TabItemEmail.Name Then
            If ControlSMTPEmailConfig1.OK = False Then
                DevComponents.DotNetBar.MessageBoxEx.Show(Me, "Email setting error", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Setting DialogResult to None keeps the form open so the entry can be corrected,
                ' and returning here skips SaveValues.
                DialogResult = Windows.Forms.DialogResult.None
                Return
            End If
        End If

        If TabControl1.SelectedTab.Name = TabItemSharing.Name Then
            ' An empty share directory skips the permission test, and a TestPathPermission result
            ' of zero or less counts as no access.
            If TextBoxItemShareDir.TextBox.Text.Length > 0 Then
                If TestPathPermission(TextBoxItemShareDir.TextBox.Text) <= 0 Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(Me, "No access to selected directory", "Options", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    DialogResult = Windows.Forms.DialogResult.None
                    Return
                End If
            End If

        End If

        ' This is reached only when neither check above failed.
        SaveValues()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click( _
      ByVal sender As System.Object, _
      ByVal e As System.EventArgs) Handles Cancel_Button.Click

        ' Closes without calling SaveValues.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonItemStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemStartup.Click
        ' This handler, like the other navigation handlers, only changes which panel TabControl1
        ' shows.
        TabControl1.SelectedPanel = TabControlPanelStartup
    End Sub

    Private Sub ButtonItemAutoCompletion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemAutoCompletion.Click
        TabControl1.SelectedPanel = TabControlPanelCodeComplete

    End Sub

    Private Sub ButtonItemEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemEditor.Click
        TabControl1.SelectedPanel = TabControlPanelEditor
    End Sub

    Private Sub ButtonItemUserSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemUserSettings.Click
        TabControl1.SelectedPanel = TabControlPanelUserSettings
    End Sub

    Private Sub ButtonItemConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemConsole.Click
        TabControl1.SelectedPanel = TabControlPanelConsole
    End Sub

    Private Sub ButtonItemQuickClickLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemQuickClickLibrary.Click
        TabControl1.SelectedPanel = TabControlPanelQuickClick
    End Sub


    Private Sub dlgGeneralOptions_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' F1 first makes sure the help window is shown, then moves it to the options intro page.
        If e.KeyCode = Keys.F1 Then
            _mainapp.ShowHelpWindow()
            _mainapp.helpform.WebHelp1.Navigate("", "PSP/PowerShellPlus Professional Edition/Managing PowerShellPlus/Manage User Settings/Options/Intro.htm")
        End If
    End Sub


    Private Sub GeneralOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InitializeValues()
        Me.TopMost = False
    End Sub


End Class
