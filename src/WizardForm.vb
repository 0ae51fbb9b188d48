' Runs a first-run setup wizard that reviews the current user's PowerShell execution policy,
' validates SMTP email settings, adds remoting configurations and SQL Server connections, and then
' shows a summary. Radio buttons record the chosen policy in iSelectPolicy. Entering the execution
' policy page reads the live policy into policyId. Finish compares the two values and runs
' Set-ExecutionPolicy only when they differ. The add buttons bump counters that the summary page
' reports, and every PowerShell call goes through RunScript, which uses a private runspace that is
' created and disposed on each call.
Imports DevComponents.DotNetBar
Imports PSP.Components.CodeExpansion

<DoNotObfuscate()> _
Friend Class WizardForm
    ''' <summary>
    ''' Raised after a remoting configuration row has been added, so listeners outside the wizard
    ''' can reload their own remoting lists.
    ''' </summary>
    Event updateRemoteSetting()
    ''' <summary>
    ''' Reset in the Load handler and incremented on each successful return from the add-remote
    ''' dialog.
    ''' </summary>
    Private remorteconfigadded = 0
    Friend iSelectPolicy As Integer = 0
    'iSelectPolicy=0  restricted
    'iSelectPolicy=1  AllSigned
    'iSelectPolicy=2  RemoteSigned
    'iSelectPolicy=3  Unrestricted
    'iSelectPolicy=4  Bypass
    Private policy As String = ""
    ''' <summary>
    ''' Uses the same 0 to 4 numbering as iSelectPolicy, so Finish can compare the two directly; it
    ''' stays 0 until the execution policy page has been entered.
    ''' </summary>
    Private policyId As Integer
    ''' <summary>
    ''' Incremented only when AddServer reports success, and read by the summary page.
    ''' </summary>
    Private addSQLcounter = 0
    ''' <summary>
    ''' Lets openWebPage re-invoke itself on the UI thread through Control.Invoke.
    ''' </summary>
    Delegate Sub _openWebPage(ByVal url As String)


    ''' <summary>
    ''' Each radio button writes its policy code whenever its checked state changes; the button
    ''' numbers do not follow the code order, for example RadioButton4 maps to 2 and RadioButton3
    ''' maps to 3.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        iSelectPolicy = 0
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        iSelectPolicy = 1
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        iSelectPolicy = 2
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        iSelectPolicy = 3
    End Sub


    Private Sub RadioButton5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged
        iSelectPolicy = 4
    End Sub

    Private Sub Wizard1_FinishButtonClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Wizard1.FinishButtonClick
        Try
            ' The email page is validated again here because the user can reach Finish without
            ' leaving the email page through the page-changing check.
            If ControlSMTPEmailConfig1.OK = False Then
                MessageBoxEx.Show("Email setting error", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Cancel = True
                Exit Sub
            End If

            ControlSMTPEmailConfig1.updateProviderInfo()
            ' Writes the three check boxes back to the same settings that the Load handler read
            ' them from.
            UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.DoNotAskExecutionPolicy, CheckBox1.Checked)
            UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.DoNotAskSetupRemoting, CheckBox2.Checked)
            UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning, CheckBox3.Checked)
            Me.TopMost = False
            ' Example: if the current policy is RemoteSigned (policyId 2) and the user picks
            ' Bypass (iSelectPolicy 4), the Bypass command is run; if they match, PowerShell is
            ' not called.
            If policyId <> iSelectPolicy Then
                Dim runstring As String = ""

                Select Case iSelectPolicy
                    Case (0)
                        runstring = "Set-executionpolicy Restricted -scope CurrentUser -force"
                    Case (1)
                        runstring = "Set-executionpolicy AllSigned -scope CurrentUser -force"
                    Case (2)
                        runstring = "Set-executionpolicy RemoteSigned -scope CurrentUser -force"
                    Case (3)
                        runstring = "Set-executionpolicy Unrestricted -scope CurrentUser -force"
                    Case (4)
                        runstring = "Set-executionpolicy Bypass -scope CurrentUser -force"
                End Select

                ' Set-ExecutionPolicy normally writes nothing to the output stream, so any text
                ' returned here, after trimming, is shown to the user as information.
                Dim error_message = RunScript(runstring)
                If error_message.Trim() <> "" Then
                    MessageBoxEx.Show(error_message, "Wizard", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            If Not UserControlSQLExplorerSetup1.SaveXML() Then MessageBoxEx.Show("The file could not be saved.", "Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' If an exception is thrown before this point, DialogResult is not set to OK here, but
            ' the form still closes below.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MessageBoxEx.Show(ex.Message & vbCrLf & If(ex.InnerException Is Nothing, "", ex.InnerException.ToString), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Runs on both the success and the exception path; the early Exit Sub for invalid email
        ' settings is the only way to keep the form open.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles entry into a page by filling it from live data, and handles leaving the email page
    ''' by vetoing the change when the settings do not validate.
    ''' </summary>
    Private Sub Wizard1_WizardPageChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.WizardCancelPageChangeEventArgs) Handles Wizard1.WizardPageChanging
        Try
            If e.NewPage Is WizardPageFinish Then
                ' populate summary page
                Select Case iSelectPolicy
                    Case (0)
                        SummaryItem1.Text = "Windows PowerShell execution policy has been reviewed and set to Restricted."
                    Case (1)
                        SummaryItem1.Text = "Windows PowerShell execution policy has been reviewed and set to AllSigned."
                    Case (2)
                        SummaryItem1.Text = "Windows PowerShell execution policy has been reviewed and set to RemoteSigned."
                    Case (3)
                        SummaryItem1.Text = "Windows PowerShell execution policy has been reviewed and set to Unrestricted."
                    Case (4)
                        SummaryItem1.Text = "Windows PowerShell execution policy has been reviewed and set to Bypass."
                End Select

                ''''''''''''''''''''''''''''''''''''''''
                ' Get the number of existing connections
                ''''''''''''''''''''''''''''''''''''''''
                Dim ds As DataSet = Database.GetRemoteDatabase

                ' Chooses singular or plural wording; a count of 1 gives the singular message, and
                ' 0 or more than 1 gives the plural one.
                If ds.Tables("Remote").Rows.Count = 1 Then
                    SummaryItem2.Text = "1 Remoting Configuration is available."
                Else
                    SummaryItem2.Text = ds.Tables("Remote").Rows.Count.ToString & " Remoting Configurations are available."
                End If

                ' Example: 0 gives "0 SQL Server connections have been added.", 1 gives "1 SQL
                ' Server connection has been added.", and 2 gives the plural form.
                If addSQLcounter = 0 Or addSQLcounter > 1 Then
                    SummaryItem3.Text = addSQLcounter.ToString & " SQL Server connections have been added."
                Else
                    SummaryItem3.Text = addSQLcounter.ToString & " SQL Server connection has been added."
                End If


            ElseIf e.NewPage Is WizardPageExecutionPolicy Then
                ''''''''''''''''''''''''''''''''''''''''
                ' Get the current execution policy
                ''''''''''''''''''''''''''''''''''''''''
                Try
                    ' The output from Out-String ends with a line break, so it is trimmed before
                    ' the comparison; if RunScript fails it returns an empty string, which falls
                    ' through to "Unknown".
                    policy = RunScript("Get-ExecutionPolicy").Trim
                    If policy Is Nothing Then policy = ""
                Catch ex As Exception
                End Try

                ' The comparison ignores case; for example "RemoteSigned" lowercases to
                ' "remotesigned" and gives policyId 2, which matches the numbering of the radio
                ' buttons.
                If policy.ToLower = "restricted" Or _
                    policy.ToLower = "allsigned" Or _
                    policy.ToLower = "remotesigned" Or _
                    policy.ToLower = "unrestricted" Or _
                    policy.ToLower = "bypass" Then
                    LabelCurrentPolicy.Text = policy

                    Select Case policy.ToLower
                        Case ("restricted")
                            policyId = 0
                        Case ("allsigned")
                            policyId = 1
                        Case ("remotesigned")
                            policyId = 2
                        Case ("unrestricted")
                            policyId = 3
                        Case ("bypass")
                            policyId = 4
                    End Select
                Else
                    ' When the policy is unrecognised, policyId keeps its previous value.
                    LabelCurrentPolicy.Text = "Unknown"
                End If
            End If

            ' This runs after the NewPage branch above, so that branch's work has already happened
            ' even when the change is cancelled; it checks OldPage, so it applies in both
            ' directions.
            If e.OldPage Is WizardPageEmail Then
                If ControlSMTPEmailConfig1.OK = False Then
                    MessageBoxEx.Show("Email setting error", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.Cancel = True
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            MessageBoxEx.Show(ex.Message & vbCrLf & If(ex.InnerException Is Nothing, "", ex.InnerException.ToString), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub ButtonXAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXAdd.Click
        Dim setupList As New List(Of String)
        Dim i As Integer
        ' Collects the names of the setups already in the grid and passes them to the add dialog;
        ' the row Tags must hold ClassRemoteEntry objects.
        For i = 0 To UserControlRemote1.DataGridViewXRemote.Rows.Count - 1
            setupList.Add(TryCast(UserControlRemote1.DataGridViewXRemote.Rows(i).Tag, ClassRemoteEntry).SetupName)
        Next

        Dim dlgRemoteSetup1 As New dlgRemoteSetup(1) 'Adding mode
        Dim remoteEntry As ClassRemoteEntry = dlgRemoteSetup1.AddRemoteSetting(setupList)
        ' The dialog returns Nothing when no entry is produced, and in that case nothing is added
        ' or refreshed.
        If Not remoteEntry Is Nothing Then
            Try
                remorteconfigadded += 1

                Dim ds As DataSet = Database.GetRemoteDatabase()
                Try
                    ' Copies the entry field by field into a new row of the "Remote" table of the
                    ' DataSet from GetRemoteDatabase.
                    Dim datarow As DataRow = ds.Tables("Remote").NewRow
                    datarow("Name") = remoteEntry.SetupName
                    datarow("Computers") = remoteEntry.Computers
                    datarow("Username") = remoteEntry.Username
                    datarow("Password") = remoteEntry.Password
                    datarow("Authentication") = remoteEntry.Authentication
                    datarow("Port") = remoteEntry.Port
                    datarow("ThrottleLimit") = remoteEntry.ThrottleLimit
                    datarow("UseSSL") = remoteEntry.UseSSL
                    datarow("HideComputerName") = remoteEntry.Hidecomputername
                    datarow("SelectedIndex") = remoteEntry.SelectIndex
                    ds.Tables("Remote").Rows.Add(datarow)
                Catch ex As Exception
                    MessageBoxEx.Show("Error saving remoting configuration: " & ex.Message, "Add a Remoting Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

                ' Runs even when adding the row failed above, so the grid and any event listeners
                ' are refreshed in either case.
                Me.UserControlRemote1.LoadRemoteSetting()
                RaiseEvent updateRemoteSetting()
            Catch ex As Exception
                MessageBoxEx.Show("Unable to save remoting configuration: " & ex.Message, "Add a Remoting Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                CLog.WriteLog("Unable to save remoting configuration: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Runs before the first page is shown: it restores the SMTP provider, limits the remote
    ''' control to non-interactive use, and loads the check boxes from user settings.
    ''' </summary>
    Private Sub WizardForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ControlSMTPEmailConfig1.InitializeControl(GlobalVars.SMTPProvider)

        remorteconfigadded = 0

        ' Set UserControlRemote1
        UserControlRemote1.bInteractive = False
        UserControlRemote1.ToolStripButtonHelp.Enabled = False
        UserControlRemote1.ContextMenuStrip1.Items("InteractiveToolStripMenuItem").Enabled = False
        UserControlRemote1.ContextMenuStrip1.Items("EndInteractiveSessionToolStripMenuItem").Enabled = False


        ControlSMTPEmailConfig1.labelX1.BackColor = Color.Transparent
        ControlSMTPEmailConfig1.labelX2.BackColor = Color.Transparent
        ControlSMTPEmailConfig1.labelX3.BackColor = Color.Transparent


        ' Set check boxes
        CheckBox1.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DoNotAskExecutionPolicy)
        CheckBox2.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.DoNotAskSetupRemoting)
        CheckBox3.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning)

        ' Shows the raw output of Get-ExecutionPolicy; the execution policy page replaces it with
        ' a checked value when that page is entered.
        LabelCurrentPolicy.Text = RunScript("Get-ExecutionPolicy")

    End Sub

    Private Sub LinkLabel3_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        Dim url As String = "http://technet.microsoft.com/en-us/library/dd347628.aspx"
        openWebPage(url)
    End Sub


    Friend Sub openWebPage(ByVal url As String)

        ' When called from a non-UI thread, the call is marshalled back through the delegate and
        ' the same method runs again on the UI thread.
        If Me.InvokeRequired Then
            ' Need to call this on the Event Handlers UI thread.
            CLog.WriteLog("PSEdit Invoke OpenWebPage")
            Me.Invoke(New _openWebPage(AddressOf openWebPage), New Object() {url})
        Else
            Try
                ' Hands the URL to the shell; if that fails, the URL is put on the clipboard and a
                ' warning is shown instead of throwing.
                System.Diagnostics.Process.Start(url)
            Catch ex As Exception
                ' Just copy links to clipboard if there are any errors.
                Clipboard.Clear()
                Clipboard.SetText(url)
                MessageBoxEx.Show(String.Format("Unable to open: {0}. Your browser may be disabled. The URL has been copied to your clipboard.", url), _
                                  "Web Browser Unavailable", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Runs scriptText in a new runspace and returns its output as text; any exception is shown in
    ''' a message box and an empty string is returned.
    ''' </summary>
    Private Function RunScript(ByVal scriptText As String) As String

        Dim s As String = ""

        Try
            ' create Powershell runspace
            Dim MyRunSpace As System.Management.Automation.Runspaces.Runspace = Management.Automation.Runspaces.RunspaceFactory.CreateRunspace()

            Try
                ' open it
                MyRunSpace.Open()

                ' create a new pipeline object
                Dim MyPipeline As System.Management.Automation.Runspaces.Pipeline = MyRunSpace.CreatePipeline()

                ' insert powershell script as a command
                MyPipeline.Commands.AddScript(scriptText)

                ' format object into string form
                MyPipeline.Commands.Add("Out-String")

                Dim results As Collections.ObjectModel.Collection(Of Management.Automation.PSObject) = MyPipeline.Invoke

                ' close the runspace
                MyRunSpace.Close()

                Dim sb As New System.Text.StringBuilder

                ' Each result is followed by a line break, which is why callers trim the returned
                ' text before using it.
                For Each obj In results
                    sb.AppendLine(obj.ToString())
                Next
                s = sb.ToString
            Finally
                ' Disposes the runspace even if Invoke throws, because that exception skips the
                ' Close call above.
                MyRunSpace.Dispose()
            End Try

        Catch ex As Exception
            MessageBoxEx.Show(ex.Message & vbCrLf & If(ex.InnerException Is Nothing, "", ex.InnerException.ToString), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return s
    End Function

    Private Sub ButtonAddServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddServer.Click
        ' The counter only counts servers that AddServer reports as added, so a cancelled or
        ' failed add does not change the summary.
        Dim rc As Boolean = UserControlSQLExplorerSetup1.AddServer
        If rc = True Then
            addSQLcounter += 1
        End If
    End Sub
End Class
