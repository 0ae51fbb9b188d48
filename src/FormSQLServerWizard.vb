''' <summary>
''' Collects SQL Server connection settings in a dialog, and each property reads or writes its
''' control directly. Changing the server, the user name or the authentication choice rebuilds
''' TextBoxServerName from the server and user texts. Authentication index 0 disables the user name
''' and password fields. Before showing the form, the caller sets currentnodes to a string in which
''' names already in use appear between pipe characters. OK rejects a blank server or a name found
''' in that string; otherwise the form closes with OK.
''' </summary>
Public Class FormSQLServerWizard
    ''' <summary>
    ''' Backing field for currentnodes, which ButtonOK_Click searches for "|name|". It starts empty,
    ''' so with no caller input no name counts as taken.
    ''' </summary>
    Dim _avt As String = ""

#Region "Business Objects"


    Public Property Image() As System.Drawing.Image
        Get
            Return Me.PictureBoxSelectImage.Image
        End Get
        Set(ByVal Value As System.Drawing.Image)
            Me.PictureBoxSelectImage.Image = Value
        End Set
    End Property


    Public Property ServerName() As String
        Get
            Return Me.TextBoxServerName.Text
        End Get
        Set(ByVal Value As String)
            Me.TextBoxServerName.Text = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.TextBoxDescription.Text
        End Get
        Set(ByVal Value As String)
            Me.TextBoxDescription.Text = Value
        End Set
    End Property


    Public Property ServerInstance() As String
        Get
            Return Me.TextBoxServer.Text
        End Get
        Set(ByVal Value As String)
            Me.TextBoxServer.Text = Value
        End Set
    End Property

    Public Property Authentication() As String
        Get
            Return Me.DropDownListAuthentication.Text
        End Get
        Set(ByVal Value As String)
            Me.DropDownListAuthentication.Text = Value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return Me.TextBoxKey.Text
        End Get
        Set(ByVal Value As String)
            Me.TextBoxKey.Text = Value
        End Set
    End Property

    Public Property Username() As String
        Get
            Return Me.TextboxUserName.Text
        End Get
        Set(ByVal Value As String)
            Me.TextboxUserName.Text = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            ' Trim strips the spaces added by the setter, and also any leading or trailing spaces
            ' the user typed.
            Return Me.TextboxPassword.Text.Trim
        End Get
        Set(ByVal Value As String)
            ' Values shorter than 16 characters are padded with spaces to 16. For example, "abc"
            ' is stored as "abc" plus 13 spaces, and the getter returns "abc" again.
            If Value.Length < 16 Then
                Me.TextboxPassword.Text = Value.PadRight(16)
            Else
                Me.TextboxPassword.Text = Value
            End If
        End Set
    End Property

#End Region

    Public Property currentnodes() As String
        Get
            Return _avt
        End Get
        Set(ByVal value As String)
            _avt = value
        End Set
    End Property


    Private Sub authenticationDropDownList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles DropDownListAuthentication.SelectedIndexChanged
        ' Index 0 builds the name from the server alone, so the credential fields are switched
        ' off. Any other index enables them.
        If Me.DropDownListAuthentication.SelectedIndex = 0 Then
            Me.UsernameLabel.Enabled = False
            Me.PasswordLabel.Enabled = False
            Me.TextboxUserName.Enabled = False
            Me.TextboxPassword.Enabled = False
        Else
            Me.UsernameLabel.Enabled = True
            Me.PasswordLabel.Enabled = True
            Me.TextboxUserName.Enabled = True
            Me.TextboxPassword.Enabled = True
        End If
        ' Switching mode changes whether the user name is appended, so the generated name is
        ' rebuilt here.
        TextBoxServer_TextChanged(sender, e)
    End Sub

    Private Sub ButtonSQLServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSQLServer.Click
        Me.Cursor = Cursors.WaitCursor
        ' LoadServers must return True before the list dialog is shown, and the choice is copied
        ' only on OK. Setting TextBoxServer.Text raises its TextChanged handler, which refreshes
        ' the name.
        Dim f As New FormSelectServer()
        Try
            If f.LoadServers Then
                If (f.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                    Me.TextBoxServer.Text = f.SelectedServer
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Error validating Repository", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' These steps sit after the Try, so the cursor is restored and the dialog disposed even
        ' when an exception was shown.
        Me.Cursor = Cursors.Default
        f.Dispose()

    End Sub


    Private Sub TextBoxServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxServer.TextChanged
        Try
            ' Backslashes, as in server\instance, become hyphens before MakeValidFileName. For
            ' example, "SRV\SQL1" with user "sa" and a non-zero index gives "SRV-SQL1-sa",
            ' provided MakeValidFileName keeps those characters.
            Dim servername As String = GlobalTreeViewSQL.MakeValidFileName(Me.TextBoxServer.Text.Replace("\", "-"))
            Dim username As String = GlobalTreeViewSQL.MakeValidFileName(Me.TextboxUserName.Text.Replace("\", "-"))
            If Me.DropDownListAuthentication.SelectedIndex = 0 Then
                Me.TextBoxServerName.Text = servername
            Else
                Me.TextBoxServerName.Text = servername & "-" & username
            End If
        Catch ex As Exception
            ' Failures are only logged, so typing never raises a message box.
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub TextboxUserName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextboxUserName.TextChanged
        Try
            ' Same logic as the server handler, so editing either box keeps the generated name in
            ' step.
            Dim servername As String = GlobalTreeViewSQL.MakeValidFileName(Me.TextBoxServer.Text.Replace("\", "-"))
            Dim username As String = GlobalTreeViewSQL.MakeValidFileName(Me.TextboxUserName.Text.Replace("\", "-"))
            If Me.DropDownListAuthentication.SelectedIndex = 0 Then
                Me.TextBoxServerName.Text = servername
            Else
                Me.TextBoxServerName.Text = servername & "-" & username
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        If Me.TextBoxServer.Text.Trim = "" Then
            DevComponents.DotNetBar.MessageBoxEx.Show("Server field can not be blank", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The result stays None so the dialog stays open. Both checks always run, so two
            ' messages can appear; the form closes with OK only when both pass.
            Me.DialogResult = Windows.Forms.DialogResult.None
        End If
        ' Wrapping the name in pipes matches whole entries only. With currentnodes "|SRV-sa|DB2|",
        ' the name "DB2" is rejected, but "DB" and "SRV" are accepted.
        If _avt.Contains("|" & Me.TextBoxServerName.Text & "|") Then
            DevComponents.DotNetBar.MessageBoxEx.Show("PSDrive is already used", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        ElseIf Me.TextBoxServer.Text.Trim <> "" Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Password edits do not change the generated name; only the server, user name and
    ''' authentication handlers rebuild it.
    ''' </summary>
    Private Sub TextboxPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextboxPassword.TextChanged

    End Sub
End Class
