''' <summary>
''' Edits the WriteDebug settings that a script run applies to $DebugPreference: off, on and
''' continue (mode 0), or on and ask (mode 1).
''' </summary>
Public Class dlgDebugOptions

    Private Sub dlgDebugOptions_Load(sender As Object, e As EventArgs) Handles Me.Load
        CheckBoxWriteDebug.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.WriteDebug)
        Dim mode As Integer = 0
        ' mode starts at 0 and is read with the range 0 to 1; any value other than 1 selects
        ' Continue.
        UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.WriteDebugMode, mode, 0, 1)
        RadioButtonInquire.Checked = (mode = 1)
        RadioButtonContinue.Checked = (mode <> 1)
        ' The mode choices can be edited only while WriteDebug is checked;
        ' CheckBoxWriteDebug_CheckedChanged keeps them in step after load.
        GroupBox1.Enabled = CheckBoxWriteDebug.Checked
    End Sub

    Private Sub CheckBoxWriteDebug_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxWriteDebug.CheckedChanged
        GroupBox1.Enabled = CheckBoxWriteDebug.Checked
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Dim mode As Integer = If(RadioButtonInquire.Checked, 1, 0)
        ' The choice is saved as settings and also copied into the host's _writeDebug and
        ' _writeDebugMode fields, so the running session uses it too.
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.WriteDebug, CheckBoxWriteDebug.Checked)
        UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.WriteDebugMode, mode)
        PSP.Components.PlusHost.main._writeDebug = CheckBoxWriteDebug.Checked
        PSP.Components.PlusHost.main._writeDebugMode = mode
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
