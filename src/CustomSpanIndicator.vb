' Marks the current statement with black text on a yellow background. A solid square border is
' drawn around it in the color given to the constructor, or salmon by default.
Imports System.Drawing
Imports ActiproSoftware.SyntaxEditor

Class CustomSpanIndicator
    Inherits CurrentStatementSpanIndicator

    Private color As Color

    Public Sub New()
        Me.New(Color.Salmon)
    End Sub

    Public Sub New(ByVal color As Color)
        MyBase.New("CurLine", Color.Black, Color.Yellow)
        Me.color = color
    End Sub

    Protected Overrides Sub ApplyHighlightingStyleAdornments(ByVal resolver As HighlightingStyleResolver)
        resolver.ApplyBorder(color, HighlightingStyleLineStyle.Solid, HighlightingStyleBorderCornerStyle.Square)
    End Sub

End Class
