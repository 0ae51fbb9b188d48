Imports System.Collections.Specialized
Imports System.Net
Imports System.Text

Namespace Global.CommunityScripts

    ''' <summary>
    ''' Uploads one script file to the community gallery. The caller fills filepath and the stored
    ''' account values and reads the account values back afterwards.
    ''' </summary>
    Public Class WizardUpload

        ''' <summary>
        ''' The script file to upload.
        ''' </summary>
        Public Property filepath As String = ""

        ''' <summary>
        ''' Reads and writes the text box itself, with no copy kept, so a value the caller sets
        ''' before showing the form appears in the box, and afterwards the caller reads back
        ''' whatever the user typed.
        ''' </summary>
        Public Property UploadUserName As String
            Get
                Return TextBoxUserName.Text
            End Get
            Set(ByVal value As String)
                TextBoxUserName.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Works like UploadUserName, on the key's text box.
        ''' </summary>
        Public Property UploadKey As String
            Get
                Return TextBoxKey.Text
            End Get
            Set(ByVal value As String)
                TextBoxKey.Text = value
            End Set
        End Property

        ''' <summary>
        ''' filepath must be set before the form loads. The title is filled only when empty, so a
        ''' title the caller set is kept: for "C:\s\Get-Disk.ps1" the label shows "Script:
        ''' Get-Disk.ps1" and the title becomes "Get-Disk".
        ''' </summary>
        Private Sub WizardUpload_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            LabelFile.Text = "Script: " & IO.Path.GetFileName(filepath)
            If TextBoxTitle.Text = "" Then
                TextBoxTitle.Text = IO.Path.GetFileNameWithoutExtension(filepath)
            End If
        End Sub

        Private Sub Upload_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Upload_Button.Click
            ' The values are trimmed before the check, so input of only spaces counts as missing
            ' and nothing is sent.
            If UploadUserName.Trim = "" OrElse UploadKey.Trim = "" Then
                LabelStatus.Text = "Enter your user name and upload key."
                Return
            End If
            If TextBoxTitle.Text.Trim = "" Then
                LabelStatus.Text = "Enter a title for the script."
                Return
            End If
            Me.Cursor = Cursors.WaitCursor
            LabelStatus.Text = "Uploading..."
            ' The upload blocks the UI thread, so the label is repainted now or the status would
            ' not show during the wait.
            LabelStatus.Refresh()
            Try
                Dim values As New NameValueCollection
                values.Add("username", UploadUserName.Trim)
                values.Add("key", UploadKey.Trim)
                values.Add("title", TextBoxTitle.Text.Trim)
                values.Add("description", TextBoxDescription.Text)
                values.Add("filename", IO.Path.GetFileName(filepath))
                ' The whole file is read as text when the button is pressed; a missing or locked
                ' file throws and reaches the general Catch.
                values.Add("script", IO.File.ReadAllText(filepath))
                Dim answer As String
                Using client As New WebClient
                    answer = Encoding.UTF8.GetString(client.UploadValues(MediaGalleryHelper.ServiceUrl & "upload", "POST", values))
                End Using
                Me.Cursor = Cursors.Default
                MessageBox.Show(Me, "The script was uploaded." & vbCrLf & answer.Trim, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' OK tells the caller the upload succeeded.
                DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            Catch ex As WebException
                Me.Cursor = Cursors.Default
                ' ex.Response is Nothing when the server never answered, so only a real 401 answer
                ' gets the account message.
                Dim response As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
                If response IsNot Nothing AndAlso response.StatusCode = HttpStatusCode.Unauthorized Then
                    LabelStatus.Text = "The user name or upload key was not accepted."
                Else
                    LabelStatus.Text = "Upload failed: " & ex.Message
                End If
                ' The form stays open on failure, so the user can correct the input and press
                ' Upload again.
                ErrorLog.WriteError("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                LabelStatus.Text = "Upload failed: " & ex.Message
                ErrorLog.WriteError("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        End Sub

        Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
            ' Cancel closes the form without sending anything.
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End Sub

    End Class

End Namespace
