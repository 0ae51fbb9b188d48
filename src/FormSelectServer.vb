Imports System.Data.Sql

''' <summary>
''' Lists the SQL Server instances that answer on the network and lets the user pick one.
''' </summary>
Public Class FormSelectServer

    ''' <summary>
    ''' "server" or "server\instance" of the chosen entry.
    ''' </summary>
    Public ReadOnly Property SelectedServer As String
        Get
            ' CStr of Nothing gives Nothing, so this is Nothing while no entry is selected.
            Return CStr(ListBoxServers.SelectedItem)
        End Get
    End Property

    ''' <summary>
    ''' Fills the list. False (after telling the user) when the search fails or finds nothing.
    ''' </summary>
    Public Function LoadServers() As Boolean
        ListBoxServers.Items.Clear()
        Try
            ' The enumerator returns one row for each instance that answered, with ServerName and
            ' InstanceName columns.
            Dim servers As DataTable = SqlDataSourceEnumerator.Instance.GetDataSources()
            For Each row As DataRow In servers.Rows
                Dim name As String = CStr(row("ServerName"))
                ' A default instance has a null or empty InstanceName and keeps the bare server
                ' name. A named one becomes, for example, "DB1\SQLEXPRESS".
                If Not IsDBNull(row("InstanceName")) AndAlso CStr(row("InstanceName")) <> "" Then
                    name &= "\" & CStr(row("InstanceName"))
                End If
                ' Skips an instance that was reported more than once, so each name appears only
                ' once in the list.
                If Not ListBoxServers.Items.Contains(name) Then ListBoxServers.Items.Add(name)
            Next
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            MessageBox.Show("Unable to search the network for SQL Server instances: " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try
        ' Reached after a search that ran without error but found nothing, so the caller gets
        ' False in both failure cases.
        If ListBoxServers.Items.Count = 0 Then
            MessageBox.Show("No SQL Server instances were found on the network.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        ' Selecting the first entry raises SelectedIndexChanged, which enables OK, so a successful
        ' load always leaves a server chosen.
        ListBoxServers.SelectedIndex = 0
        Return True
    End Function

    Private Sub ListBoxServers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxServers.SelectedIndexChanged
        ' OK is enabled only while an entry is selected.
        OK_Button.Enabled = ListBoxServers.SelectedIndex > -1
    End Sub

    Private Sub ListBoxServers_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxServers.DoubleClick
        ' A double-click confirms the current selection through the same OK handler. PerformClick
        ' does nothing while the button is disabled.
        If ListBoxServers.SelectedIndex > -1 Then OK_Button.PerformClick()
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
