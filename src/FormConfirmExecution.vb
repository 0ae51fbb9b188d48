''' <summary>
''' Exposes a label's text so callers can set the task message the confirmation form shows.
''' </summary>
Public Class FormConfirmExecution

    Friend Property TaskMessage() As String
        Get
            Return LabelTaskMessage.Text
        End Get
        Set(ByVal value As String)
            LabelTaskMessage.Text = value
        End Set
    End Property
End Class
