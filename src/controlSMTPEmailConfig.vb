Imports System.Net.Mail

''' <summary>
''' Edits the mail settings of a NotificationProvider. InitializeControl fills the boxes from the
''' provider, OK tells whether the boxes hold usable values, and updateProviderInfo writes them
''' back. Nothing reaches the provider before updateProviderInfo.
''' </summary>
Public Class controlSMTPEmailConfig
    Private _provider As NotificationProvider

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UpdateLogonState()
    End Sub

    Public Sub InitializeControl(ByVal provider As NotificationProvider)
        _provider = provider
        TextBoxXServer.Text = provider.ServerName
        TextBoxXPort.Text = provider.Port.ToString
        TextBoxXTimeout.Text = provider.Timeout.ToString
        CheckBoxUseSSL.Checked = provider.useSSL
        TextBoxXSenderName.Text = provider.SenderName
        TextBoxXSenderAddress.Text = provider.SenderEmailAddress
        CheckBoxRequiresAuthentication.Checked = provider.RequiresAuthentication
        TextBoxXUserName.Text = provider.UserName
        TextBoxXPassword.Text = provider.Password
        UpdateLogonState()
    End Sub

    ''' <summary>
    ''' True when port and timeout are whole numbers in range, the sender address (if any) is a
    ''' valid address and, with authentication on, a user name is given. A blank server is allowed:
    ''' it means mail is not set up.
    ''' </summary>
    Public ReadOnly Property OK() As Boolean
        Get
            Dim port, timeout As Integer
            If Not Integer.TryParse(TextBoxXPort.Text.Trim, port) OrElse port < 1 OrElse port > 65535 Then Return False
            If Not Integer.TryParse(TextBoxXTimeout.Text.Trim, timeout) OrElse timeout < 1 Then Return False
            If TextBoxXSenderAddress.Text.Trim.Length > 0 Then
                Try
                    Dim address As New MailAddress(TextBoxXSenderAddress.Text.Trim)
                Catch ex As FormatException
                    Return False
                End Try
            End If
            If CheckBoxRequiresAuthentication.Checked AndAlso TextBoxXUserName.Text.Trim.Length = 0 Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Copies the boxes into the provider given to InitializeControl. Callers check OK first.
    ''' </summary>
    Public Sub updateProviderInfo()
        If _provider Is Nothing Then Exit Sub
        _provider.ServerName = TextBoxXServer.Text.Trim
        _provider.Port = CInt(TextBoxXPort.Text.Trim)
        _provider.Timeout = CInt(TextBoxXTimeout.Text.Trim)
        _provider.useSSL = CheckBoxUseSSL.Checked
        _provider.SenderName = TextBoxXSenderName.Text.Trim
        _provider.SenderEmailAddress = TextBoxXSenderAddress.Text.Trim
        _provider.RequiresAuthentication = CheckBoxRequiresAuthentication.Checked
        _provider.UserName = TextBoxXUserName.Text.Trim
        _provider.Password = TextBoxXPassword.Text
    End Sub

    Private Sub CheckBoxRequiresAuthentication_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRequiresAuthentication.CheckedChanged
        UpdateLogonState()
    End Sub

    ''' <summary>
    ''' User name and password are only editable while the server requires authentication.
    ''' </summary>
    Private Sub UpdateLogonState()
        TextBoxXUserName.Enabled = CheckBoxRequiresAuthentication.Checked
        TextBoxXPassword.Enabled = CheckBoxRequiresAuthentication.Checked
    End Sub
End Class
