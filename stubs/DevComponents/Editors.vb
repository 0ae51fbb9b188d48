' Replacement for the DevComponents Editors library: items for combo boxes.

Namespace DevComponents.Editors

    ''' <summary>An entry of a combo box; it shows its Text.</summary>
    Public Class ComboItem
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public Property Text As String = ""
        Public Property Tag As Object

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

End Namespace
