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
        Public Property Value As Object
        Public Property Image As Image
        Public Property ImageIndex As Integer = -1
        Public Property ForeColor As Color = Color.Empty
        Public Property TextAlignment As StringAlignment
        Public Property TextLineAlignment As StringAlignment

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

End Namespace
