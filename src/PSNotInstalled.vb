''' <summary>
''' Dialog that closes with OK or Cancel and offers links that open pages or a program, or show the
''' details of a stored exception. The linked targets all go through openWebPage. It hands the
''' target to the shell and, if that throws, copies the target to the clipboard and shows a message
''' instead.
''' </summary>
Public Class PSNotInstalled
    ''' <summary>
    ''' The exception whose full ToString text, stack trace included, the LinkLabel3 handler shows.
    ''' </summary>
    Friend ex1 As Exception

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
   
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim url As String = "http://www.microsoft.com/windowsserver2003/technologies/management/powershell/download.mspx"
        Me.openWebPage(url)
    End Sub

    Friend Sub openWebPage(ByVal url As String)
        If Me.InvokeRequired Then
            CLog.WriteLog("PSEdit Invoke OpenWebPage")

            ' Off the form's thread, the method runs again on that thread through the _openWebPage
            ' delegate, so the clipboard and message box are only touched there; Invoke waits for
            ' that call to return.
            Me.Invoke(New _openWebPage(AddressOf openWebPage), New Object(0) {url})

        Else
            Try
                System.Diagnostics.Process.Start(url)
            Catch ex As Exception
                System.Windows.Forms.Clipboard.Clear()
                System.Windows.Forms.Clipboard.SetText(url)
                DevComponents.DotNetBar.MessageBoxEx.Show(String.Format("Unable to open: {0}. Your browser may be disabled. The URL has been copied to your clipboard.", url), "Web Browser Unavailable", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            End Try
        End If

    End Sub
    Delegate Sub _openWebPage(ByVal url As String)

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' %windir% is expanded first so Process.Start gets a full program path; if starting it
        ' fails, that path is what gets copied to the clipboard.
        Dim url As String = Environment.ExpandEnvironmentVariables("%windir%\system32\optionalfeatures.exe")
        Me.openWebPage(url)
    End Sub

    Private Function isVista() As Boolean
        Return Environment.OSVersion.Version.Major >= 6
    End Function

    Private Sub LinkLabel3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        DevComponents.DotNetBar.MessageBoxEx.Show(Me, ex1.ToString, "Exception Details", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk)
       
    End Sub

    Private Sub LinkLabel4_LinkClicked(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim url As String = _
            "http://blogs.example/archive/2010/01/21/are-you-using-the-correct-powershell-version.aspx"
        Me.openWebPage(url)
    End Sub

End Class
