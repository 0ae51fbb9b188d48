' Dialog for managing five profile script slots: each slot can be opened or created, and included
' or skipped. On load, each edit button's Tag receives the profile path from
' GlobalVars._profilesetting(1 to 5). The button reads "create" when that file is missing, and
' each checkbox shows the inverse of its Skip setting. OK writes the checkboxes back as Skip
' settings. An edit button passes its Tag path to _parent, which must be assigned first. The
' status link checks and clears the per-user VirtualStore copy of the PowerShell system folder.
Imports DevComponents.DotNetBar

<DoNotObfuscate()> Partial Friend Class dlgManageProfiles
    ''' <summary>
    ''' Set by the caller before showing the dialog; the edit button handler calls through it
    ''' without a null check.
    ''' </summary>
    Friend _parent As PSPlusApp

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A checked box means the profile is used, while the stored setting means skip, so both
        ' directions invert. Only OK saves; Cancel writes nothing.
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.SkipProfile1, Not CheckProfile1.Checked)
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.SkipProfile2, Not CheckProfile2.Checked)
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.SkipProfile3, Not CheckProfile3.Checked)
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.SkipProfile4, Not CheckProfile4.Checked)
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.SkipProfile5, Not CheckProfile5.Checked)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub Dialog8_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only the first two edit buttons depend on admin rights; buttons 3 to 5 are not changed
        ' here.
        ButtonEdit1.Enabled = GlobalVars.isAdmin
        ButtonEdit2.Enabled = GlobalVars.isAdmin
        LinkLabel1.Visible = Environment.OSVersion.Version.Major >= 6 'only show status for Windows Vista or higher

        ' Slots are read from indices 1 to 5; index 0 is not used by this dialog.
        ButtonEdit1.Tag = GlobalVars._profilesetting(1)
        ButtonEdit2.Tag = GlobalVars._profilesetting(2)
        ButtonEdit3.Tag = GlobalVars._profilesetting(3)
        ButtonEdit4.Tag = GlobalVars._profilesetting(4)
        ButtonEdit5.Tag = GlobalVars._profilesetting(5)

        ' The same File.Exists test is repeated on click, so the label and the action can differ
        ' if the file changes meanwhile.
        If Not IO.File.Exists(CStr(ButtonEdit1.Tag)) Then ButtonEdit1.Text = My.Resources.Messages.txtCreate
        If Not IO.File.Exists(CStr(ButtonEdit2.Tag)) Then ButtonEdit2.Text = My.Resources.Messages.txtCreate
        If Not IO.File.Exists(CStr(ButtonEdit3.Tag)) Then ButtonEdit3.Text = My.Resources.Messages.txtCreate
        If Not IO.File.Exists(CStr(ButtonEdit4.Tag)) Then ButtonEdit4.Text = My.Resources.Messages.txtCreate
        If Not IO.File.Exists(CStr(ButtonEdit5.Tag)) Then ButtonEdit5.Text = My.Resources.Messages.txtCreate

        CheckProfile1.Checked = Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SkipProfile1)
        CheckProfile2.Checked = Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SkipProfile2)
        CheckProfile3.Checked = Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SkipProfile3)
        CheckProfile4.Checked = Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SkipProfile4)
        CheckProfile5.Checked = Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SkipProfile5)
    End Sub

    ''' <summary>
    ''' One handler serves all five buttons; the clicked button's Tag carries its path. TopMost is
    ''' cleared before the parent opens or creates the profile.
    ''' </summary>
    Private Sub ButtonEdit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEdit1.Click, ButtonEdit2.Click, ButtonEdit3.Click, ButtonEdit4.Click, ButtonEdit5.Click
        Dim btn As Button = CType(sender, Button)
        TopMost = False

        If IO.File.Exists(CStr(btn.Tag)) Then
            _parent.CMD_OpenProfile(CStr(btn.Tag))
            ' Closing without setting DialogResult leaves a modal dialog with Cancel, so checkbox
            ' changes made before this click are not saved.
            Me.Close()
        Else
            _parent.CMD_CreateProfile(CStr(btn.Tag))
            Me.Close()
        End If
    End Sub
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Under UAC file virtualization, redirected writes to the system PowerShell folder land in
        ' this per-user path. The folder's existence is the status being tested.
        Dim testpath As String = IO.Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), _
                                                 "VirtualStore\Windows\System32\WindowsPowerShell\v1.0")
        If IO.Directory.Exists(testpath) Then
            If MessageBoxEx.Show(Me, My.Resources.Messages.txtProfileUACDelete, My.Resources.Messages.txtProfileUACHead, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Try
                    ' Recursive delete removes every redirected file. A failure is shown to the
                    ' user, not rethrown.
                    IO.Directory.Delete(testpath, True) 'remove the virtual folder
                Catch ex As Exception
                    MessageBoxEx.Show(Me, My.Resources.Messages.txtUnableDelete & ex.Message, My.Resources.Messages.txtUnableDelete, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If
        Else
            MessageBoxEx.Show(Me, My.Resources.Messages.txtProfileUACOK, "Status OK", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    Private Sub dlgManageProfiles_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ' Shows the help window first, then navigates it to the profiles topic.
            GlobalVars._mainapp.ShowHelpWindow()
            GlobalVars._mainapp.helpform.WebHelp1.Navigate(String.Empty, "PSP/PowerShellPlus Professional Edition/Managing PowerShellPlus/Manage User Settings/Profiles.htm")
        End If
    End Sub

End Class
