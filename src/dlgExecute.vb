Imports DevComponents
Imports DevComponents.Editors
Imports DevComponents.DotNetBar
Imports System.Text

Friend Class dlgExecute
    ''' <summary>
    ''' Holds the adhoc configuration shown as item 0 of ComboBoxExSetup. OK, save and cancel copy
    ''' the controls into it, and so does leaving item 0. Choosing item 0 again copies it back into
    ''' the controls, so adhoc edits survive switching to a saved setup and back.
    ''' </summary>
    Private oUserClassRemoteEntry As New ClassRemoteEntry
    ''' <summary>
    ''' Index of the setup that was showing before the latest selection change. The selection
    ''' handler checks it to decide whether the controls still hold adhoc values that must be copied
    ''' into oUserClassRemoteEntry first.
    ''' </summary>
    Private currentselectindex As Integer
    ''' <summary>
    ''' Mirrors ComboBoxExCredentials.SelectedIndex through the CredentialType values. It decides
    ''' how the username and password are captured: the typed name, the "&lt;CurrentUser&gt;"
    ''' marker, or blanks for a prompt.
    ''' </summary>
    Private _credentialType As CredentialType
    ''' <summary>
    ''' Filled by OK_Button_Click with the Invoke-Command switches built from the controls. The
    ''' caller reads it after the dialog hides.
    ''' </summary>
    Public InvokeCommandOption As String
    Public targetpath As String

    ''' <summary>
    ''' Raised after a new configuration row has been added and the setup list rebuilt, so listeners
    ''' can refresh their own view of the remote configurations.
    ''' </summary>
    Friend Event updateRemote()

    ''' <summary>
    ''' The checkbox is bound to the EchoRemoteExecute setting, so RunSilent is the inverse of its
    ''' state: checked means echo, which reads as False here. The setter does nothing with its
    ''' value.
    ''' </summary>
    Public Property RunSilent() As Boolean
        Get
            Return Not CheckBoxRunSilent.Checked
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the setup list with the adhoc entry at index 0, followed by one item per row of the
    ''' Remote table. Each row's values travel in the item's Tag for the selection handler to read
    ''' back.
    ''' </summary>
    Public Sub LoadRemoteSetting()
        Try
            Dim mDB As DataSet = PSP.Components.CodeExpansion.Database.GetRemoteDatabase
            ' Resetting to CurrentUser before item 0 is selected means the adhoc view starts from
            ' the current-user credential type each time the list is reloaded.
            _credentialType = CredentialType.CurrentUser

            Dim _ComboItemTry As New DevComponents.Editors.ComboItem("<Use adhoc remote configuration>")

            ComboBoxExSetup.Items.Clear()
            ComboBoxExSetup.Items.Add(_ComboItemTry)
            ' Moving the selection to item 0 runs the adhoc branch of
            ' ComboBoxExSetup_SelectedIndexChanged, which fills and enables the controls from
            ' oUserClassRemoteEntry.
            ComboBoxExSetup.SelectedItem = ComboBoxExSetup.Items(0)

            For Each _datarow As DataRow In mDB.Tables("Remote").Rows
                ' Each row has its own Try, so a row with a missing column or a value that will
                ' not convert is logged and skipped while the other rows still load.
                Try
                    Dim oClassRemoteEntry As New ClassRemoteEntry
                    oClassRemoteEntry.SetupName = _datarow("Name")
                    oClassRemoteEntry.Computers = _datarow("Computers")
                    oClassRemoteEntry.Username = _datarow("Username")
                    oClassRemoteEntry.Password = _datarow("Password")
                    oClassRemoteEntry.Authentication = _datarow("Authentication")
                    oClassRemoteEntry.Port = _datarow("Port")
                    oClassRemoteEntry.ThrottleLimit = _datarow("ThrottleLimit")
                    oClassRemoteEntry.UseSSL = _datarow("UseSSL")
                    oClassRemoteEntry.Hidecomputername = _datarow("Hidecomputername")

                    Dim _ComboItemTry1 As DevComponents.Editors.ComboItem
                    _ComboItemTry1 = New DevComponents.Editors.ComboItem(oClassRemoteEntry.SetupName)
                    _ComboItemTry1.Text = oClassRemoteEntry.SetupName
                    ' The selection handler reads this Tag back with TryCast to show the saved
                    ' setup's values.
                    _ComboItemTry1.Tag = oClassRemoteEntry

                    Me.ComboBoxExSetup.Items.Add(_ComboItemTry1)
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
            Next


            ' Reads back the RemoteLastRunIndex written by OK, save and cancel, passing the setup
            ' combo's SelectedIndex together with the bounds 0 and 1000.
            UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.RemoteLastRunIndex, ComboBoxExSetup.SelectedIndex, 0, 1000)

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Validates the input and copies it into the adhoc entry. It then records the selected index,
    ''' builds InvokeCommandOption and the credential, and finally hides the dialog with an OK
    ''' result.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click


        ' A list made only of spaces counts as empty. Setting DialogResult to None keeps the
        ' dialog open after the message.
        If Me.TextBoxXComputers.Text.Trim.Length <= 0 Then
            DisplayValidationMessage("One or more computers must be selected.")
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        ' A user name is required only for the user-specified credential type; the prompt and
        ' current-user types need none.
        If _credentialType = CredentialType.UserSpecified And Me.TextBoxXUsername.Text.Trim.Length <= 0 Then
            DisplayValidationMessage("A user name must be specified when 'Specify user credentials' is selected.")
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        ' This copy runs whichever setup is selected, so after OK on a saved setup, item 0 later
        ' shows that setup's values.
        oUserClassRemoteEntry.Computers = Me.TextBoxXComputers.Text

        ' The stored username encodes the credential type for the selection handler: an empty name
        ' maps to index 0, "<CurrentUser>" to index 1, and any other name to index 2.
        If _credentialType = CredentialType.UserSpecified Then
            oUserClassRemoteEntry.Username = Me.TextBoxXUsername.Text
            oUserClassRemoteEntry.Password = Me.TextBoxXPassword.Text.Trim
        ElseIf _credentialType = CredentialType.CurrentUser Then
            oUserClassRemoteEntry.Username = "<CurrentUser>"
            oUserClassRemoteEntry.Password = ""
        Else
            oUserClassRemoteEntry.Username = ""
            oUserClassRemoteEntry.Password = ""
        End If

        ' Authentication is kept as the combo index and restored through SelectedIndex. Port and
        ' throttle limit are kept as their raw text.
        oUserClassRemoteEntry.Authentication = Me.ComboBoxExAuthentication.SelectedIndex
        oUserClassRemoteEntry.Port = Me.TextBoxXPort.Text
        oUserClassRemoteEntry.ThrottleLimit = Me.TextBoxXThrottleLimit.Text
        oUserClassRemoteEntry.UseSSL = Me.CheckBoxUseSSL.Checked
        oUserClassRemoteEntry.Hidecomputername = Me.CheckBoxHideComputerName.Checked
        UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.RemoteLastRunIndex, Me.ComboBoxExSetup.SelectedIndex)

        ' Each switch is appended with a leading and a trailing space and its value is inserted as
        ' typed. For example, computers "srv1,srv2", port 5985 and SSL give "Invoke-Command
        ' -ComputerName srv1,srv2  -Port 5985  -UseSSL ".
        Me.InvokeCommandOption = "Invoke-Command "
        If Me.TextBoxXComputers.Text.Trim.Length > 0 Then
            Me.InvokeCommandOption = Me.InvokeCommandOption & " -ComputerName " & Me.TextBoxXComputers.Text & " "
        End If
        If Me.TextBoxXArgumentList.Text.Trim.Length > 0 Then
            Me.InvokeCommandOption = Me.InvokeCommandOption & " -ArgumentList " & Me.TextBoxXArgumentList.Text & " "
        End If
        If Me.TextBoxXPort.Text.Trim.Length > 0 Then
            Me.InvokeCommandOption = Me.InvokeCommandOption & " -Port " & Me.TextBoxXPort.Text & " "
        End If
        If Me.TextBoxXThrottleLimit.Text.Trim.Length > 0 Then
            Me.InvokeCommandOption = Me.InvokeCommandOption & " -ThrottleLimit " & Me.TextBoxXThrottleLimit.Text & " "
        End If
        If Me.CheckBoxUseSSL.Checked Then
            Me.InvokeCommandOption = Me.InvokeCommandOption & " -UseSSL "
        End If
        If CheckBoxHideComputerName.Checked Then
            Me.InvokeCommandOption = Me.InvokeCommandOption & " -HideComputerName "
        End If
        ' The switch uses the combo's displayed text, whereas the stored entry keeps the index.
        If Me.ComboBoxExAuthentication.Text.Trim.Length > 0 Then
            Me.InvokeCommandOption = Me.InvokeCommandOption & " -Authentication " & Me.ComboBoxExAuthentication.Text & " "
        End If


        ' There are four credential outcomes. An empty name appends -Credential(Get-Credential).
        ' "<CurrentUser>" adds no switch, so the command runs as the current user. A name with no
        ' password passes the bare name, which makes PowerShell ask for that user's password. A
        ' name with a password builds a PSCredential.
        If Me.TextBoxXUsername.Text.Trim.Length > 0 Then
            If Me.TextBoxXUsername.Text.Trim = "<CurrentUser>" Then  'Current user
            ElseIf Me.TextBoxXPassword.Text.Trim.Length = 0 Then
                'Prompt for user/password
                GlobalVars.storeCredential = Nothing
                Me.InvokeCommandOption = Me.InvokeCommandOption & " -Credential " & Me.TextBoxXUsername.Text.Trim & " "
            Else

                ' Trim also strips the spaces added by PadRight(16) when a saved setup is
                ' displayed. For example, "pw1" shown as "pw1" followed by 13 spaces comes back as
                ' "pw1". Real leading or trailing spaces in a password are lost the same way.
                Dim ptrStr As New StringBuilder(Me.TextBoxXPassword.Text.Trim, 256)
                Dim securePasswordObj As New System.Security.SecureString
                Dim intLoopCounter As Integer

                ' Each character is moved into the SecureString and then overwritten with Chr(0)
                ' in the builder.
                For intLoopCounter = 0 To ptrStr.Length - 1
                    securePasswordObj.AppendChar(ptrStr(intLoopCounter))
                    ptrStr(intLoopCounter) = Chr(0)
                Next
                ' The command text names $psplus.PSCredential instead of embedding the password.
                ' The credential object itself is left in GlobalVars.storeCredential.
                GlobalVars.storeCredential = New System.Management.Automation.PSCredential(Me.TextBoxXUsername.Text.Trim, securePasswordObj)

                Me.InvokeCommandOption = Me.InvokeCommandOption & " -Credential $psplus.PSCredential "
            End If
        Else
            'Prompt for user/password
            Me.InvokeCommandOption = Me.InvokeCommandOption & " -Credential(Get-Credential) "
            GlobalVars.storeCredential = Nothing
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' Hide rather than Close keeps this instance, and so the adhoc entry and
        ' InvokeCommandOption, alive for the caller and for the next showing.
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Index -1, as during Items.Clear in LoadRemoteSetting, is ignored. Item 0 restores and
    ''' unlocks the adhoc values. Any other item first saves the adhoc edits if they were showing,
    ''' then displays the saved setup read-only apart from the credentials it holds.
    ''' </summary>
    Private Sub ComboBoxExSetup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExSetup.SelectedIndexChanged
        If Me.ComboBoxExSetup.SelectedIndex < 0 Then Exit Sub

        If Me.ComboBoxExSetup.SelectedIndex = 0 Then  'The first item.

            Me.TextBoxXComputers.Text = ""
            Me.ComboBoxExCredentials.Enabled = True
            Me.TextBoxXUsername.Enabled = True
            Me.TextBoxXPassword.Enabled = True
            Me.TextBoxXUsername.Text = ""
            Me.TextBoxXPassword.Text = ""
            Me.TextBoxXComputers.Enabled = True
            Me.btnQueryComputers.Visible = True
            Me.ButtonXSaveConfig.Visible = True
            Me.TextBoxXPort.Enabled = True
            Me.TextBoxXThrottleLimit.Enabled = True
            Me.CheckBoxHideComputerName.Enabled = True
            Me.CheckBoxUseSSL.Enabled = True
            Me.ComboBoxExAuthentication.Enabled = True

            Me.ComboBoxExAuthentication.SelectedIndex = 0
            ' Changing ComboBoxExCredentials.SelectedIndex runs its handler, which rewrites
            ' _credentialType and the username box. That is why each branch below sets the index
            ' before it assigns the username text.
            Me.ComboBoxExCredentials.SelectedIndex = _credentialType

            If oUserClassRemoteEntry.Username.Length = 0 Then
                Me.ComboBoxExCredentials.SelectedIndex = 0
                Me.TextBoxXUsername.Enabled = False
                Me.TextBoxXPassword.Enabled = False
            Else

                If oUserClassRemoteEntry.Username = "<CurrentUser>" Then  'Current user
                    Me.ComboBoxExCredentials.SelectedIndex = 1
                    Me.TextBoxXUsername.Text = oUserClassRemoteEntry.Username  '<CurrentUser>
                    Me.TextBoxXPassword.Text = ""
                    Me.TextBoxXUsername.Enabled = False
                    Me.TextBoxXPassword.Enabled = False
                Else
                    ' Index 2 makes the credentials handler clear the username box, so the stored
                    ' name has to be written after this line or it would be wiped.
                    Me.ComboBoxExCredentials.SelectedIndex = 2
                    Me.TextBoxXUsername.Enabled = True
                    Me.TextBoxXUsername.Text = oUserClassRemoteEntry.Username
                    Me.TextBoxXPassword.Text = oUserClassRemoteEntry.Password
                    ' Pads a short password with spaces to 16 characters; OK, save and cancel trim
                    ' them off again before storing or using it.
                    If Me.TextBoxXPassword.Text.Length < 16 Then
                        Me.TextBoxXPassword.Text = Me.TextBoxXPassword.Text.PadRight(16)
                    End If
                    Me.TextBoxXPassword.Enabled = True
                End If
            End If

            If _credentialType = CredentialType.CurrentUser Then
                Me.TextBoxXUsername.Text = "<CurrentUser>"
            End If

            Me.ComboBoxExAuthentication.SelectedIndex = oUserClassRemoteEntry.Authentication
            Me.TextBoxXComputers.Text = oUserClassRemoteEntry.Computers
            Me.TextBoxXPort.Text = oUserClassRemoteEntry.Port
            Me.TextBoxXThrottleLimit.Text = oUserClassRemoteEntry.ThrottleLimit
            Me.CheckBoxUseSSL.Checked = oUserClassRemoteEntry.UseSSL
            Me.CheckBoxHideComputerName.Checked = oUserClassRemoteEntry.Hidecomputername
            currentselectindex = Me.ComboBoxExSetup.SelectedIndex
        Else
            'save old setting
            If currentselectindex = 0 Then
                oUserClassRemoteEntry.Computers = Me.TextBoxXComputers.Text

                If _credentialType = CredentialType.UserSpecified Then
                    oUserClassRemoteEntry.Username = Me.TextBoxXUsername.Text
                    oUserClassRemoteEntry.Password = Me.TextBoxXPassword.Text.Trim
                ElseIf _credentialType = CredentialType.CurrentUser Then
                    oUserClassRemoteEntry.Username = "<CurrentUser>"
                    oUserClassRemoteEntry.Password = ""
                Else
                    oUserClassRemoteEntry.Username = ""
                    oUserClassRemoteEntry.Password = ""
                End If

                oUserClassRemoteEntry.Authentication = Me.ComboBoxExAuthentication.SelectedIndex
                oUserClassRemoteEntry.Port = Me.TextBoxXPort.Text
                oUserClassRemoteEntry.ThrottleLimit = Me.TextBoxXThrottleLimit.Text
                oUserClassRemoteEntry.UseSSL = Me.CheckBoxUseSSL.Checked
                oUserClassRemoteEntry.Hidecomputername = Me.CheckBoxHideComputerName.Checked
            End If

            'load new setting
            Me.TextBoxXComputers.Enabled = False
            Me.btnQueryComputers.Visible = False
            Me.ButtonXSaveConfig.Visible = False
            Me.TextBoxXPort.Enabled = False
            Me.TextBoxXThrottleLimit.Enabled = False
            Me.CheckBoxHideComputerName.Enabled = False
            Me.CheckBoxUseSSL.Enabled = False
            Me.ComboBoxExAuthentication.Enabled = False
            Me.ComboBoxExCredentials.Enabled = False
            ' Every item after index 0 was built by LoadRemoteSetting with a ClassRemoteEntry in
            ' its Tag.
            Dim oUserClassRemoteEntry1 As ClassRemoteEntry = TryCast((TryCast(Me.ComboBoxExSetup.SelectedItem, DevComponents.Editors.ComboItem)).Tag, ClassRemoteEntry)


            If oUserClassRemoteEntry1.Username.Length = 0 Then
                Me.ComboBoxExCredentials.SelectedIndex = 0
                Me.TextBoxXUsername.Text = ""
                Me.TextBoxXPassword.Text = ""
                Me.TextBoxXUsername.Enabled = False
                Me.TextBoxXPassword.Enabled = False
            Else
                If oUserClassRemoteEntry1.Username = "<CurrentUser>" Then
                    Me.ComboBoxExCredentials.SelectedIndex = 1
                    Me.TextBoxXUsername.Text = oUserClassRemoteEntry1.Username  '<CurrentUser>
                    Me.TextBoxXPassword.Text = ""
                    Me.TextBoxXUsername.Enabled = False
                    Me.TextBoxXPassword.Enabled = False
                Else
                    Me.ComboBoxExCredentials.SelectedIndex = 2
                    Me.TextBoxXUsername.Enabled = True
                    Me.TextBoxXUsername.Text = oUserClassRemoteEntry1.Username
                    Me.TextBoxXPassword.Text = oUserClassRemoteEntry1.Password
                    If Me.TextBoxXPassword.Text.Length < 16 Then
                        Me.TextBoxXPassword.Text = Me.TextBoxXPassword.Text.PadRight(16)
                    End If
                    Me.TextBoxXPassword.Enabled = True
                End If
            End If

            Me.ComboBoxExAuthentication.SelectedIndex = oUserClassRemoteEntry1.Authentication
            Me.TextBoxXComputers.Text = oUserClassRemoteEntry1.Computers
            Me.TextBoxXPort.Text = oUserClassRemoteEntry1.Port
            Me.TextBoxXThrottleLimit.Text = oUserClassRemoteEntry1.ThrottleLimit
            Me.CheckBoxUseSSL.Checked = oUserClassRemoteEntry1.UseSSL
            Me.CheckBoxHideComputerName.Checked = oUserClassRemoteEntry1.Hidecomputername
            currentselectindex = Me.ComboBoxExSetup.SelectedIndex
            ' The type is read from the combo directly, because assigning an index the combo
            ' already had does not raise its change event.
            _credentialType = Me.ComboBoxExCredentials.SelectedIndex
        End If

    End Sub

    ''' <summary>
    ''' Maps authentication indices 0 to 6 to their names; any other index yields an empty string.
    ''' </summary>
    Private Function authenticationString(ByVal aIndex As Integer) As String
        Dim retText As String = ""
        Select Case aIndex
            Case 0
                retText = "Default"
            Case 1
                retText = "Basic"
            Case 2
                retText = "Credssp"
            Case 3
                retText = "Digest"
            Case 4
                retText = "Kerberos"
            Case 5
                retText = "Negotiate"
            Case 6
                retText = "NegotiateWithImplicitCredential"
        End Select
        Return retText
    End Function

    ''' <summary>
    ''' Only digits and control keys such as Backspace get through; setting Handled swallows every
    ''' other typed key.
    ''' </summary>
    Private Sub TextBoxXPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxXPort.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxXThrottleLimit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxXThrottleLimit.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the computer picker seeded with the current list. Only an OK result replaces the text.
    ''' </summary>
    Private Sub btnQueryComputers_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQueryComputers.Click
        Dim dlg As New FormADComputer
        dlg.SelectComputerString = Me.TextBoxXComputers.Text
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TextBoxXComputers.Text = dlg.SelectComputerString
        End If
    End Sub

    ''' <summary>
    ''' F1 opens the help window and navigates it to the remote execution page.
    ''' </summary>
    Private Sub dlgExecute_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            GlobalVars._mainapp.ShowHelpWindow()
            GlobalVars._mainapp.helpform.WebHelp1.Navigate("", "PSP/PowerShellPlus Professional Edition/Managing PowerShellPlus/Using Tool Windows/Remoting Configurations/Execution.htm")
        End If
    End Sub

    ''' <summary>
    ''' Runs both for user clicks and for the index assignments in the setup handler. The
    ''' user-specified type clears and unlocks the username. The other two types put
    ''' "&lt;CurrentUser&gt;" or blank text in it and lock both boxes.
    ''' </summary>
    Private Sub ComboBoxExCredentials_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxExCredentials.SelectedIndexChanged
        _credentialType = Me.ComboBoxExCredentials.SelectedIndex
        If _credentialType = CredentialType.UserSpecified Then
            Me.TextBoxXUsername.Text = ""
            Me.TextBoxXUsername.Enabled = True
            Me.TextBoxXPassword.Enabled = True
        Else
            If _credentialType = CredentialType.CurrentUser Then
                Me.TextBoxXUsername.Text = "<CurrentUser>"
            Else
                Me.TextBoxXUsername.Text = ""
            End If

            Me.TextBoxXUsername.Enabled = False
            Me.TextBoxXPassword.Enabled = False
        End If
    End Sub

#Region "Helpful methods"
    ''' <summary>
    ''' Callers return right after this message, so nothing is copied or built from invalid input.
    ''' </summary>
    Private Sub DisplayValidationMessage(ByVal msg As String)
        MessageBoxEx.Show(msg, "Remoting Configuration Invalid", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

#End Region
#Region "Remote Configurations"

    ''' <summary>
    ''' Applies the same validation and adhoc copy as OK, asks for a name, and adds a row to the
    ''' Remote table. It then reloads the list and raises updateRemote. The button is visible only
    ''' while item 0 is selected.
    ''' </summary>
    Private Sub ButtonXSaveConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonXSaveConfig.Click


        If Me.TextBoxXComputers.Text.Trim.Length <= 0 Then
            DisplayValidationMessage("One or more computers must be selected.")
            Exit Sub
        End If

        If _credentialType = CredentialType.UserSpecified And Me.TextBoxXUsername.Text.Trim.Length <= 0 Then
            DisplayValidationMessage("A user name must be specified when 'Specify user credentials' is selected.")
            Exit Sub
        End If


        oUserClassRemoteEntry.Computers = Me.TextBoxXComputers.Text

        If _credentialType = CredentialType.UserSpecified Then
            oUserClassRemoteEntry.Username = Me.TextBoxXUsername.Text
            oUserClassRemoteEntry.Password = Me.TextBoxXPassword.Text.Trim
        ElseIf _credentialType = CredentialType.CurrentUser Then
            oUserClassRemoteEntry.Username = "<CurrentUser>"
            oUserClassRemoteEntry.Password = ""
        Else
            oUserClassRemoteEntry.Username = ""
            oUserClassRemoteEntry.Password = ""
        End If

        oUserClassRemoteEntry.Authentication = Me.ComboBoxExAuthentication.SelectedIndex
        oUserClassRemoteEntry.Port = Me.TextBoxXPort.Text
        oUserClassRemoteEntry.ThrottleLimit = Me.TextBoxXThrottleLimit.Text
        oUserClassRemoteEntry.UseSSL = Me.CheckBoxUseSSL.Checked
        oUserClassRemoteEntry.Hidecomputername = Me.CheckBoxHideComputerName.Checked


        Dim result As String

        result = InputBox("Enter remote configuration name", "Save Remote Configuration")
        ' InputBox returns an empty string on cancel, so a length of 0 skips the save. The length
        ' text is compared as a number.
        If result.Length.ToString.Trim > 0 Then
            Dim configsetting As String = result

            ' Stores the current index, which is 0 because saving is reachable only from the adhoc
            ' item.
            UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.RemoteLastRunIndex, Me.ComboBoxExSetup.SelectedIndex)
            Me.oUserClassRemoteEntry.SetupName = configsetting
            Try
                Dim mDB As DataSet = PSP.Components.CodeExpansion.Database.GetRemoteDatabase
                Dim setting As DataRow = mDB.Tables("Remote").NewRow()


                setting("Name") = Me.oUserClassRemoteEntry.SetupName
                setting("Computers") = Me.oUserClassRemoteEntry.Computers
                setting("Username") = Me.oUserClassRemoteEntry.Username
                setting("Password") = Me.oUserClassRemoteEntry.Password
                setting("Authentication") = Me.oUserClassRemoteEntry.Authentication
                setting("Port") = Me.oUserClassRemoteEntry.Port
                setting("ThrottleLimit") = Me.oUserClassRemoteEntry.ThrottleLimit
                setting("UseSSL") = Me.oUserClassRemoteEntry.UseSSL
                setting("HideComputerName") = Me.oUserClassRemoteEntry.Hidecomputername
                setting("SelectedIndex") = Me.oUserClassRemoteEntry.SelectIndex

                ' A failure while building or adding the row is shown in a message box, but the
                ' list is still reloaded and the event still raised.
                mDB.Tables("Remote").Rows.Add(setting)


            Catch ex As Exception
                MessageBoxEx.Show("Error saving remoting configuration: " & ex.Message, "Remoting Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' The reload lists the new row as an item, reselects item 0, and resets the credential
            ' type to CurrentUser.
            Me.LoadRemoteSetting()

            RaiseEvent updateRemote()
        End If

    End Sub

    ''' <summary>
    ''' Cancel keeps the adhoc edits and the last-run index only when item 0 is showing. A saved
    ''' setup leaves both untouched.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        If Me.ComboBoxExSetup.SelectedIndex = 0 Then
            oUserClassRemoteEntry.Computers = Me.TextBoxXComputers.Text

            If _credentialType = CredentialType.UserSpecified Then
                oUserClassRemoteEntry.Username = Me.TextBoxXUsername.Text
                oUserClassRemoteEntry.Password = Me.TextBoxXPassword.Text.Trim
            ElseIf _credentialType = CredentialType.CurrentUser Then
                oUserClassRemoteEntry.Username = "<CurrentUser>"
                oUserClassRemoteEntry.Password = ""
            Else
                oUserClassRemoteEntry.Username = ""
                oUserClassRemoteEntry.Password = ""
            End If

            oUserClassRemoteEntry.Authentication = Me.ComboBoxExAuthentication.SelectedIndex
            oUserClassRemoteEntry.Port = Me.TextBoxXPort.Text
            oUserClassRemoteEntry.ThrottleLimit = Me.TextBoxXThrottleLimit.Text
            oUserClassRemoteEntry.UseSSL = Me.CheckBoxUseSSL.Checked
            oUserClassRemoteEntry.Hidecomputername = Me.CheckBoxHideComputerName.Checked
            UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.RemoteLastRunIndex, Me.ComboBoxExSetup.SelectedIndex)
        End If
    End Sub


#End Region

    ''' <summary>
    ''' The code converts directly between these values and ComboBoxExCredentials.SelectedIndex, so
    ''' they must stay in the combo's item order.
    ''' </summary>
    Private Enum CredentialType As Integer
        Prompt = 0
        CurrentUser = 1
        UserSpecified = 2
    End Enum

    ''' <summary>
    ''' Setting Checked raises CheckedChanged, which writes the same value straight back to
    ''' EchoRemoteExecute.
    ''' </summary>
    Private Sub dlgExecute_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.EchoRemoteExecute) Then
            Me.CheckBoxRunSilent.Checked = True
        Else
            Me.CheckBoxRunSilent.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Every toggle is saved at once, so the next showing starts from the last choice.
    ''' </summary>
    Private Sub CheckBoxRunSilent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRunSilent.CheckedChanged
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.EchoRemoteExecute, Me.CheckBoxRunSilent.Checked)
    End Sub
End Class
