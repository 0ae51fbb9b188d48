Imports PSP.Components.CodeExpansion

''' <summary>
''' Offers to set up a remoting configuration when none exists. The caller stores
''' chkDoNotAskAgain as the setting that decides whether this is offered again at start-up.
''' </summary>
Public Class dlgRemoting

    ''' <summary>
    ''' Raised after a configuration was added, so lists of configurations can be reloaded.
    ''' </summary>
    Event updateRemoteSetting()

    Private Sub Add_Button_Click(sender As Object, e As EventArgs) Handles Add_Button.Click
        Try
            Dim ds As DataSet = Database.GetRemoteDatabase()
            Dim setupList As New List(Of String)
            For Each row As DataRow In ds.Tables("Remote").Rows
                setupList.Add(CStr(row("Name")))
            Next

            Dim dlgRemoteSetup1 As New dlgRemoteSetup(1) 'Adding mode
            Dim remoteEntry As ClassRemoteEntry = dlgRemoteSetup1.AddRemoteSetting(setupList)
            If remoteEntry Is Nothing Then Return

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

            RaiseEvent updateRemoteSetting()
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, "Unable to save remoting configuration: " & ex.Message, "Add a Remoting Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CLog.WriteLog("Unable to save remoting configuration: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub Close_Button_Click(sender As Object, e As EventArgs) Handles Close_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
