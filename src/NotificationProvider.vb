Imports System.Net
Imports System.Net.Mail

''' <summary>
''' Sends mail through the SMTP server set in the e-mail options. GlobalVars.SMTPProvider is the one
''' instance; controlSMTPEmailConfig edits it. Send failures are reported through the shared
''' LogError event and a False result.
''' </summary>
Public Class NotificationProvider
    Public Shared Event LogError(ByVal errortext As String)

    Public ServerName As String = ""
    Public SenderName As String = ""
    Public SenderEmailAddress As String = ""
    Public UserName As String = ""
    Public Password As String = ""
    Public ProviderName As String = ""
    ''' <summary>
    ''' SMTP port; 25 is the plain SMTP default.
    ''' </summary>
    Public Port As Integer = 25
    ''' <summary>
    ''' Send timeout in seconds.
    ''' </summary>
    Public Timeout As Integer = 90
    Public useSSL As Boolean = False
    Public RequiresAuthentication As Boolean = False

    ''' <summary>
    ''' The address asked for last, offered again by the next SendScript.
    ''' </summary>
    Private _lastRecipient As String = ""

    ''' <summary>
    ''' Asks for the recipient and mails the script text as the message body. Cancelling the prompt
    ''' sends nothing and returns True; only a failed send returns False.
    ''' </summary>
    Public Function SendScript(ByVal script As String) As Boolean
        Dim recipientBox As New FormInputBox("Send the script to this e-mail address:", "Email Script", _lastRecipient)
        If recipientBox.ShowDialog() <> DialogResult.OK Then Return True
        Dim recipient As String = recipientBox.TextBoxInput.Text.Trim
        If recipient.Length = 0 Then Return True
        _lastRecipient = recipient
        Return SendMessage(recipient, "Script", script)
    End Function

    Public Function SendMessage(ByVal recipient As String, ByVal subject As String, ByVal body As String) As Boolean
        Try
            Using message As New MailMessage(New MailAddress(SenderEmailAddress, SenderName), New MailAddress(recipient))
                message.Subject = subject
                message.Body = body
                Dim client As New SmtpClient(ServerName, Port)
                client.EnableSsl = useSSL
                client.Timeout = Timeout * 1000
                If RequiresAuthentication Then
                    client.Credentials = New NetworkCredential(UserName, Password)
                End If
                client.Send(message)
            End Using
            Return True
        Catch ex As Exception
            RaiseEvent LogError("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Return False
        End Try
    End Function
End Class
