' A modal dialog that creates or edits one remoting configuration entry. The caller runs
' AddRemoteSetting or EditRemoteSetting, which fill the controls, show the form modally, and on OK
' copy the control values into a ClassRemoteEntry. The credentials combo's SelectedIndexChanged
' handler keeps _credentialType and the enabled state of the user fields in step, and both
' copy-back paths read _credentialType to decide what Username and Password hold. OK_Button_Click
' checks the entered name against the caller's _setupnames list. The username "<CurrentUser>"
' marks current-user credentials, and an empty username marks the prompt choice.
Imports System.Management.Automation.Runspaces
Imports System.Management.Automation


Public Class dlgRemoteSetup
    ''' <summary>
    ''' The values line up with ComboBoxExCredentials indices 0, 1 and 2, because the change handler
    ''' casts SelectedIndex straight to this enum.
    ''' </summary>
    Private Enum CredentialType
        Prompt
        CurrentUser
        UserSpecified
    End Enum
    ''' <summary>
    ''' These are the names already in use, set by AddRemoteSetting or EditRemoteSetting before the
    ''' form is shown; OK_Button_Click calls Contains on it, so it must not be Nothing.
    ''' </summary>
    Private _setupnames As List(Of String)
    ''' <summary>
    ''' This is empty when adding and holds the entry's original name when editing, so keeping the
    ''' same name does not fail the uniqueness check.
    ''' </summary>
    Private editSetupname As String
    Private _credentialType As CredentialType

    ''' <summary>
    ''' A mode of 1 gives the Add title and any other value gives the Edit title; mode changes
    ''' nothing else.
    ''' </summary>
    Public Sub New(ByVal mode As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Init(mode)
    End Sub
    Private Sub Init(ByVal mode As Integer)
        If mode = 1 Then
            Text = "Add Remoting Configuration"
        Else
            Text = "Edit Remoting Configuration"
        End If
    End Sub
    ''' <summary>
    ''' It returns a new entry filled from the controls on OK, or Nothing on any other result; the
    ''' credentials default to index 1, which is CurrentUser.
    ''' </summary>
    Public Function AddRemoteSetting(ByVal setupnames As List(Of String)) As ClassRemoteEntry
        Me._setupnames = setupnames
        Me.editSetupname = ""

        Me.TextBoxXSetupName.Enabled = True
        Me.TextBoxXComputers.Text = ""
        Me.TextBoxXPassword.Enabled = False
        Me.TextBoxXUsername.Enabled = False
        Me.ComboBoxExCredentials.SelectedIndex = 1
        Me.ComboBoxExAuthentication.SelectedIndex = 0
        Dim res As ClassRemoteEntry = New ClassRemoteEntry
        Me.ShowDialog()
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            res.SetupName = Me.TextBoxXSetupName.Text
            ' Spaces, commas, line breaks and tabs all count as separators and empty pieces are
            ' dropped, so "a, b" then a newline then "c" becomes "a,b,c".
            res.Computers = String.Join(",", Me.TextBoxXComputers.Text.Split(New Char() {" "c, ","c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries))
            If Me._credentialType = CredentialType.UserSpecified Then
                res.Username = Me.TextBoxXUsername.Text
                If Me.CheckBoxSavePassword.Checked Then
                    ' Trim removes the space padding that EditRemoteSetting adds to short saved
                    ' passwords.
                    res.Password = Me.TextBoxXPassword.Text.Trim()
                Else
                    res.Password = ""
                End If
            ElseIf Me._credentialType = CredentialType.CurrentUser Then
                res.Username = "<CurrentUser>"
                res.Password = ""
            Else
                res.Username = ""
                res.Password = ""
            End If

            res.Authentication = Me.ComboBoxExAuthentication.SelectedIndex
            res.Port = Me.TextBoxXPort.Text
            res.ThrottleLimit = Me.TextBoxXThrottleLimit.Text
            res.UseSSL = Me.CheckBoxUseSSL.Checked
            res.Hidecomputername = Me.CheckBoxHideComputerName.Checked
        Else
            res = Nothing
        End If
        Return res
    End Function

    ''' <summary>
    ''' The caller's entry is changed in place only on OK; on cancel it is left as it was.
    ''' eds.Username and eds.Password are read with .Length, so they must not be Nothing.
    ''' </summary>
    Public Sub EditRemoteSetting(ByRef eds As ClassRemoteEntry, ByVal setupnames As List(Of String))

        Me._setupnames = setupnames

        Me.TextBoxXSetupName.Enabled = True
        Me.TextBoxXSetupName.Text = eds.SetupName
        Me.editSetupname = eds.SetupName
        Me.TextBoxXComputers.Text = eds.Computers
        If eds.Username.Length <> 0 Then
            If eds.Username = "<CurrentUser>" Then
                Me.ComboBoxExCredentials.SelectedIndex = 1
                Me.TextBoxXUsername.Enabled = False
                Me.TextBoxXPassword.Enabled = False
                Me.CheckBoxSavePassword.Checked = False
            Else
                Me.ComboBoxExCredentials.SelectedIndex = 2
                Me.TextBoxXUsername.Text = eds.Username
                If eds.Password.Length <> 0 Then
                    Me.TextBoxXPassword.Text = eds.Password
                    ' A saved password shorter than 16 characters is padded with spaces, for
                    ' example "abc" plus 13 spaces; the Trim on OK strips this padding again.
                    If Me.TextBoxXPassword.Text.Length < 16 Then
                        Me.TextBoxXPassword.Text = Me.TextBoxXPassword.Text.PadRight(16)
                    End If
                    Me.CheckBoxSavePassword.Checked = True
                Else
                    Me.TextBoxXPassword.Text = ""
                    Me.CheckBoxSavePassword.Checked = False
                    ' With no saved password, the password box starts disabled until Save Password
                    ' is checked.
                    Me.TextBoxXPassword.Enabled = False
                End If
            End If
        Else
            Me.ComboBoxExCredentials.SelectedIndex = 0
            Me.TextBoxXUsername.Enabled = False
            Me.TextBoxXPassword.Enabled = False
            Me.CheckBoxSavePassword.Checked = False
        End If

        ' Authentication is stored as a combo index, so the stored value must be a valid index for
        ' ComboBoxExAuthentication.
        Me.ComboBoxExAuthentication.SelectedIndex = eds.Authentication
        Me.TextBoxXPort.Text = eds.Port
        Me.TextBoxXThrottleLimit.Text = eds.ThrottleLimit
        Me.CheckBoxUseSSL.Checked = eds.UseSSL
        Me.CheckBoxHideComputerName.Checked = eds.Hidecomputername

        Me.ShowDialog()
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            eds.SetupName = Me.TextBoxXSetupName.Text
            eds.Computers = String.Join(",", Me.TextBoxXComputers.Text.Split(New Char() {" "c, ","c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries))
            If Me._credentialType = CredentialType.UserSpecified Then
                eds.Username = Me.TextBoxXUsername.Text
                If Me.CheckBoxSavePassword.Checked Then
                    eds.Password = Me.TextBoxXPassword.Text.Trim()
                Else
                    eds.Password = ""
                End If
            ElseIf Me._credentialType = CredentialType.CurrentUser Then
                eds.Username = "<CurrentUser>"
                eds.Password = ""
            Else
                eds.Username = ""
                eds.Password = ""
            End If

            eds.Authentication = Me.ComboBoxExAuthentication.SelectedIndex
            eds.Port = Me.TextBoxXPort.Text
            eds.ThrottleLimit = Me.TextBoxXThrottleLimit.Text
            eds.UseSSL = Me.CheckBoxUseSSL.Checked
            eds.Hidecomputername = Me.CheckBoxHideComputerName.Checked
        End If
    End Sub

    ''' <summary>
    ''' F1 opens the main application's help window and sends it to this dialog's help topic.
    ''' </summary>
    Private Sub dlgRemoteSetup_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            GlobalVars._mainapp.ShowHelpWindow()
            GlobalVars._mainapp.helpform.WebHelp1.Navigate("", "PSP/PowerShellPlus Professional Edition/Managing PowerShellPlus/Using Tool Windows/Remoting Configurations/Setup.htm")
        End If
    End Sub
 
    Private Sub btnQueryComputers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQueryComputers.Click
        Dim slectcomp As FormADComputer = New FormADComputer()
        ' This turns the text into a comma list for the picker: "a  b" first becomes "a b", then
        ' "a,b". A line break becomes a space before this step.
        slectcomp.SelectComputerString = Me.TextBoxXComputers.Text.Replace(vbCrLf, " ").Trim.Replace("  ", " ").Replace(" ", ",").Replace(",,", ",")
        If slectcomp.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TextBoxXComputers.Text = slectcomp.SelectComputerString
        End If
    End Sub

    ''' <summary>
    ''' The form closes with OK only when every check passes; each failed check keeps DialogResult
    ''' at None, so the dialog stays open.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim msg As String = ""
        If Me.TextBoxXSetupName.Text.Trim.Length <= 0 Then
            msg = "Configuration name can not be blank."
            Me.DisplayValidationMessage(msg)
            Return
        End If
        ' The uniqueness test uses List.Contains, which is case-sensitive, so "Lab" and "lab" both
        ' pass. The test is skipped when the trimmed name equals the name being edited.
        If editSetupname <> Me.TextBoxXSetupName.Text.Trim AndAlso Me._setupnames.Contains(Me.TextBoxXSetupName.Text.Trim) Then
            msg = "Configuration name has to be unique."
            Me.DisplayValidationMessage(msg)
            Return
        End If
        If Me.TextBoxXComputers.Text.Trim.Length <= 0 Then
            msg = "One or more computers must be selected."
            Me.DisplayValidationMessage(msg)
            Return
        End If
        ' Only the trimmed text's final character is checked; commas in the middle are allowed,
        ' and the split on OK drops any empty entries.
        If Me.TextBoxXComputers.Text.Trim.EndsWith(",") Then
            msg = "Computers list should not end with a comma."
            Me.DisplayValidationMessage(msg)
            Return
        End If
        If Me._credentialType = CredentialType.UserSpecified And Me.TextBoxXUsername.Text.Trim.Length <= 0 Then
            msg = "A user name must be specified when 'Specify user credentials' is selected."
            Me.DisplayValidationMessage(msg)
            Return
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub DisplayValidationMessage(ByVal msg As String)
        DevComponents.DotNetBar.MessageBoxEx.Show(msg, "Remoting Configuration Invalid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' The result stays None so the user can correct the input.
        Me.DialogResult = System.Windows.Forms.DialogResult.None
    End Sub
    ''' <summary>
    ''' Only keystrokes are filtered: digits and control keys such as Backspace pass, but pasted
    ''' text is not checked here.
    ''' </summary>
    Private Sub TextBoxXPort_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxXPort.KeyPress
        If (Not System.Char.IsDigit(e.KeyChar)) And (Not System.Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxXThrottleLimit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxXThrottleLimit.KeyPress
        If (Not System.Char.IsDigit(e.KeyChar)) And (Not System.Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The password box is enabled only while Save Password is checked; the credentials handler
    ''' enables or disables the checkbox itself.
    ''' </summary>
    Private Sub CheckBoxSavePassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSavePassword.CheckedChanged
        If CheckBoxSavePassword.Checked Then
            Me.TextBoxXPassword.Enabled = True
        Else
            Me.TextBoxXPassword.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The index is cast directly to CredentialType. Any value other than UserSpecified or
    ''' CurrentUser goes to the prompt branch on copy-back, which clears both Username and Password.
    ''' </summary>
    Private Sub ComboBoxExCredentials_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExCredentials.SelectedIndexChanged
        Me._credentialType = CType(Me.ComboBoxExCredentials.SelectedIndex, CredentialType)
        If Me._credentialType = CredentialType.UserSpecified Then
            Me.TextBoxXUsername.Enabled = True
            Me.CheckBoxSavePassword.Enabled = True
        Else
            Me.TextBoxXUsername.Enabled = False
            Me.CheckBoxSavePassword.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Enter (character 13) inside the tab control runs the same validation as the OK button; when
    ''' all checks pass, setting DialogResult to OK closes the modal form.
    ''' </summary>
    Private Sub TabControl1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TabControl1.KeyPress
        If Asc(e.KeyChar) = 13 Then
            Me.OK_Button_Click(sender, e)
        End If
    End Sub
End Class
