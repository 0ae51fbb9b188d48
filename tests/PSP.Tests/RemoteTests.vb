Imports PSP.Components.CodeExpansion

Public Class RemoteTests
    ''' <summary>
    ''' Runs code that opens modal windows and answers them in order: on each timer tick the newest
    ''' open modal form (message boxes are forms too; their Text is the caption), if no step has
    ''' acted on it yet, goes to the next step. A window left waiting over 5 s, or with no step
    ''' left, is closed. Returns the captions of the windows seen.
    ''' </summary>
    Friend Shared Function Answer(run As Action, ParamArray steps() As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of String)
        Dim forms As New List(Of Form)
        Dim queue As New Queue(Of Action(Of Form))(steps)
        Dim last As Form = Nothing
        Dim since As Date = Date.Now
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                               If f Is Nothing Then Return
                               If f Is last Then
                                   If Date.Now.Subtract(since).TotalSeconds > 5 Then f.Close()
                                   Return
                               End If
                               last = f
                               since = Date.Now
                               seen.Add(f.Text)
                               forms.Add(f)
                               ' Run outside Tick: a timer does not tick again while its handler waits in a
                               ' nested dialog.
                               Dim s = If(queue.Count > 0, queue.Dequeue(), CloseIt)
                               f.BeginInvoke(Sub() s(f))
                           End Sub
        t.Start()
        Try
            run()
        Finally
            t.Stop()
            t.Dispose()
            ' Disposed here, not by the finalizer, which fails on Mono for a form that had an owner.
            ' A file dialog's form is kept: the program shows the same dialog again.
            For Each f In forms
                If f.GetType.DeclaringType IsNot GetType(CommonDialog) Then f.Dispose()
            Next
        End Try
        Return seen
    End Function

    ''' <summary>Calls a private event handler of a control as its button or menu would.</summary>
    Friend Shared Sub Click(target As Object, handler As String)
        target.GetType().GetMethod(handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(target, New Object() {Nothing, EventArgs.Empty})
    End Sub

    Private Shared ReadOnly CloseIt As Action(Of Form) = Sub(f) f.Close()

    Private Shared Function NewRemoteBin() As String
        Dim bin As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "remote.bin")
        Directory.CreateDirectory(Path.GetDirectoryName(bin))
        Database.LoadRemoteDatabase(bin)
        Database.GetRemoteDatabase().Clear()
        Return bin
    End Function

    Private Shared Function Entry(name As String, computers As String, user As String, password As String) As ClassRemoteEntry
        Return New ClassRemoteEntry With {.SetupName = name, .Computers = computers, .Username = user, .Password = password}
    End Function

    ' Job: keep remoting configurations. A configuration added through the Add button and its
    ' dialog is saved to remote.bin on exit and comes back in a new panel after a restart.
    <Fact>
    Public Sub AddedConfigurationIsSavedToRemoteBinAndLoadedBack()
        Dim bin As String = NewRemoteBin()
        Dim uc As New UserControlRemote
        uc.LoadRemoteSetting()
        Answer(Sub() uc.ToolStripButtonAdd_Click(Nothing, EventArgs.Empty),
               Sub(f)
                   Dim d = CType(f, dlgRemoteSetup)
                   d.TextBoxXSetupName.Text = "Lab"
                   d.TextBoxXComputers.Text = "srv1, srv2" & vbCrLf & "srv3"
                   d.ComboBoxExCredentials.SelectedIndex = 2
                   d.TextBoxXUsername.Text = "CORP\admin"
                   d.CheckBoxSavePassword.Checked = True
                   d.TextBoxXPassword.Text = "s3cret"
                   d.TextBoxXPort.Text = "5986"
                   d.CheckBoxUseSSL.Checked = True
                   d.ComboBoxExAuthentication.SelectedIndex = 4
                   d.OK_Button.PerformClick()
               End Sub)
        uc.SaveRemoteSetting(True)
        Database.SaveRemoteDatabase(bin)

        Database.GetRemoteDatabase().Clear()
        Database.LoadRemoteDatabase(bin)
        Dim uc2 As New UserControlRemote
        uc2.LoadRemoteSetting()
        Assert.Equal(1, uc2.DataGridViewXRemote.Rows.Count)
        Dim row = uc2.DataGridViewXRemote.Rows(0)
        Assert.Equal("Lab", row.Cells(0).Value)
        Assert.Equal(New Object() {"srv1", "srv2", "srv3"}, CType(row.Cells(1), DataGridViewComboBoxCell).Items.Cast(Of Object).ToArray)
        Dim re = CType(row.Tag, ClassRemoteEntry)
        Assert.Equal({"CORP\admin", "s3cret", "5986", "True", "4"}, {re.Username, re.Password, re.Port, re.UseSSL.ToString, re.Authentication.ToString})
    End Sub

    ' The session command follows the stored configuration: chosen computer, port, SSL,
    ' authentication and the credential rule (current user: none; no user: prompt; user without
    ' saved password: name only; saved password: $psplus.PSCredential, a bare name gets "\").
    <Fact>
    Public Sub SessionCommandFollowsTheStoredConfiguration()
        NewRemoteBin()
        Dim t As DataTable = Database.GetRemoteDatabase().Tables("Remote")
        For Each r In {New Object() {"A", "srv1,srv2", "admin", "pw", "4", "5986", "", "True", "False", "1"},
                       New Object() {"B", "b1", "<CurrentUser>", "", "0", "", "", "False", "False", "7"},
                       New Object() {"C", "c1", "", "", "0", "", "", "False", "False", "-1"},
                       New Object() {"D", "d1", "CORP\u", "", "5", "", "", "False", "False", "0"}}
            Dim dr = t.NewRow()
            For i As Integer = 0 To 9
                dr({"Name", "Computers", "Username", "Password", "Authentication", "Port", "ThrottleLimit", "UseSSL", "HideComputerName", "SelectedIndex"}(i)) = r(i)
            Next
            t.Rows.Add(dr)
        Next
        Dim uc As New UserControlRemote
        uc.LoadRemoteSetting()
        Dim sent As New List(Of String)
        AddHandler uc.eExecuteStatementAndReturn, Sub(code) sent.Add(code)
        For Each row As DataGridViewRow In uc.DataGridViewXRemote.Rows
            uc.DataGridViewXRemote.ClearSelection()
            row.Selected = True
            Click(uc, "ToolStripButtonInteractive_Click")
            If row.Index = 0 Then Assert.Equal("\admin", GlobalVars.storeCredential.UserName)
        Next
        Click(uc, "ToolStripButtonDisconnect_Click")
        Assert.Equal({"Enter-PSSession -ComputerName srv2  -Port 5986  -Credential $psplus.PSCredential  -UseSSL  -Authentication Kerberos ",
                      "Enter-PSSession -ComputerName b1  -Authentication Default ",
                      "Enter-PSSession -ComputerName c1  -Credential(Get-Credential)  -Authentication Default ",
                      "Enter-PSSession -ComputerName d1  -Credential CORP\u  -Authentication Negotiate ",
                      "Exit-PSSession"}, sent.ToArray)
    End Sub

    ' The set-up dialog refuses a blank or taken name, no computers, a trailing comma and a
    ' specified user without a name, each with a message, and adds nothing. Editing may keep the
    ' entry's own name, and the 16-character padding of a saved password is trimmed again.
    <Fact>
    Public Sub SetupDialogChecksItsInputAndEditKeepsTheEntry()
        For Each c In {({" ", "a", "1"}), ({"Lab", "a", "1"}), ({"New", " ", "1"}), ({"New", "a,b,", "1"}), ({"New", "a", "2"})}
            Dim added As ClassRemoteEntry = New ClassRemoteEntry
            Dim seen = Answer(Sub() added = New dlgRemoteSetup(1).AddRemoteSetting(New List(Of String) From {"Lab"}),
                              Sub(f)
                                  Dim d = CType(f, dlgRemoteSetup)
                                  d.TextBoxXSetupName.Text = c(0)
                                  d.TextBoxXComputers.Text = c(1)
                                  d.ComboBoxExCredentials.SelectedIndex = CInt(c(2))
                                  d.OK_Button.PerformClick()
                              End Sub, CloseIt)
            Assert.Null(added)
            Assert.Equal({"Add Remoting Configuration", "Remoting Configuration Invalid"}, seen.Take(2).ToArray)
        Next

        Dim re = Entry("Lab", "x y", "CORP\u", "pw")
        Dim d2 As New dlgRemoteSetup(2)
        Answer(Sub() d2.EditRemoteSetting(re, New List(Of String) From {"Lab", "Other"}), Sub(f) CType(f, dlgRemoteSetup).OK_Button.PerformClick())
        Assert.Equal({"Lab", "x,y", "CORP\u", "pw"}, {re.SetupName, re.Computers, re.Username, re.Password})
    End Sub

    ' Job: set remote-run options. A stored configuration picked in the run dialog fills the
    ' fields and Execute builds the Invoke-Command prefix; the ad hoc entry prompts for
    ' credentials, or passes a given user through $psplus.PSCredential, and can be saved as a new
    ' configuration. Without WinRM the built command fails in the engine at the remote call (an
    ' error record), not as a parse error.
    <Fact>
    Public Sub RunDialogBuildsTheInvokeCommandPrefix()
        NewRemoteBin()
        Dim t As DataTable = Database.GetRemoteDatabase().Tables("Remote")
        Dim dr = t.NewRow()
        dr("Name") = "Lab" : dr("Computers") = "srv1,srv2" : dr("Username") = "<CurrentUser>" : dr("Password") = ""
        dr("Authentication") = "4" : dr("Port") = "5986" : dr("ThrottleLimit") = "8" : dr("UseSSL") = "True" : dr("HideComputerName") = "False"
        t.Rows.Add(dr)
        Dim d As New dlgExecute
        d.LoadRemoteSetting()
        Assert.Equal(2, d.ComboBoxExSetup.Items.Count)
        d.ComboBoxExSetup.SelectedIndex = 1
        d.TextBoxXArgumentList.Text = "1,2"
        Click(d, "OK_Button_Click")
        Assert.Equal("Invoke-Command  -ComputerName srv1,srv2  -ArgumentList 1,2  -Port 5986  -ThrottleLimit 8  -UseSSL  -Authentication Kerberos ", d.InvokeCommandOption)

        Dim d2 As New dlgExecute
        d2.LoadRemoteSetting()
        d2.ComboBoxExSetup.SelectedIndex = 0
        d2.TextBoxXComputers.Text = "h1"
        d2.ComboBoxExCredentials.SelectedIndex = 0
        Click(d2, "OK_Button_Click")
        Assert.Equal("Invoke-Command  -ComputerName h1  -Authentication Default  -Credential(Get-Credential) ", d2.InvokeCommandOption)
        d2.ComboBoxExCredentials.SelectedIndex = 2
        d2.TextBoxXUsername.Text = "CORP\u"
        d2.TextBoxXPassword.Text = "pw"
        Click(d2, "OK_Button_Click")
        Assert.EndsWith(" -Credential $psplus.PSCredential ", d2.InvokeCommandOption)
        Assert.Equal("CORP\u", GlobalVars.storeCredential.UserName)
        Dim updated As Boolean = False
        AddHandler d2.updateRemote, Sub() updated = True
        Answer(Sub() Click(d2, "ButtonXSaveConfig_Click"),
               Sub(f)
                   f.Controls.OfType(Of TextBox).First().Text = "Saved"
                   f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
               End Sub)
        Assert.True(updated)
        Assert.Equal({"Lab", "Saved"}, t.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))).ToArray)
        Assert.Equal({"h1", "CORP\u"}, {CStr(t.Rows(1)("Computers")), CStr(t.Rows(1)("Username"))})
        Assert.Equal(3, d2.ComboBoxExSetup.Items.Count)

        Dim rs = System.Management.Automation.Runspaces.RunspaceFactory.CreateRunspace()
        rs.Open()
        Try
            Dim p = rs.CreatePipeline(d.InvokeCommandOption & "-ScriptBlock {Get-Date} ")
            p.Invoke()
            Assert.NotEmpty(p.Error.NonBlockingRead())
        Finally
            rs.Close()
        End Try
    End Sub

    ' Move up/down and delete change the grid and the stored list in the same order; a delete is
    ' only done when the question is answered Yes.
    <Fact>
    Public Sub ConfigurationsAreReorderedAndDeletedInTheStoredList()
        NewRemoteBin()
        Dim uc As New UserControlRemote
        For Each n In {"A", "B", "C"}
            uc.AddRemote(Entry(n, n & "1," & n & "2", "<CurrentUser>", ""))
        Next
        Dim stored = Function() Database.GetRemoteDatabase().Tables("Remote").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))).ToArray
        Dim shown = Function() uc.DataGridViewXRemote.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value) & "/" & CType(r.Tag, ClassRemoteEntry).SetupName).ToArray
        Dim pick = Sub(i As Integer)
                       uc.DataGridViewXRemote.ClearSelection()
                       uc.DataGridViewXRemote.Rows(i).Selected = True
                   End Sub
        pick(2)
        Click(uc, "ToolStripButtonMoveUp_Click")
        Assert.Equal({"A/A", "C/C", "B/B"}, shown())
        Assert.Equal({"A", "C", "B"}, stored())
        pick(0)
        Click(uc, "ToolStripButtonMoveDown_Click")
        Assert.Equal({"C/C", "A/A", "B/B"}, shown())
        Assert.Equal({"C", "A", "B"}, stored())
        Assert.Equal(1, uc.DataGridViewXRemote.SelectedRows(0).Index)

        Answer(Sub() Click(uc, "ToolStripButtonDelete_Click"), Sub(f) f.DialogResult = DialogResult.No)
        Assert.Equal({"C", "A", "B"}, stored())
        Answer(Sub() Click(uc, "ToolStripButtonDelete_Click"), Sub(f) f.DialogResult = DialogResult.Yes)
        Assert.Equal({"C/C", "B/B"}, shown())
        Assert.Equal({"C", "B"}, stored())
    End Sub
End Class
