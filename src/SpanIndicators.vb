' Defines a busy variant of the current-statement marker, drawn black on green-yellow with a
' colored square border. It also defines a line indicator that paints a supplied image as its
' glyph.
Imports System.Drawing
Imports ActiproSoftware.SyntaxEditor

Class CustomSpanIndicatorBusy
    Inherits CurrentStatementSpanIndicator

    Private color As Color

    Public Sub New()
        Me.New(Color.Salmon)
    End Sub

    Public Sub New(ByVal color As Color)
        MyBase.New("CurLineBusy", Color.Black, Color.GreenYellow)
        Me.color = color
    End Sub


    Protected Overrides Sub ApplyHighlightingStyleAdornments(ByVal resolver As HighlightingStyleResolver)
        resolver.ApplyBorder(color, HighlightingStyleLineStyle.Solid, HighlightingStyleBorderCornerStyle.Square)
    End Sub

End Class

Public Class SELineIndicator
    Inherits LineIndicator

    Private glyph As Image

    Public Sub New(ByVal g As Image)
        MyBase.New("syntaxerror", 400)
        glyph = g

    End Sub

    Public Overrides Sub DrawGlyph(ByVal e As System.Windows.Forms.PaintEventArgs, ByVal bounds As System.Drawing.Rectangle)
        ' Shrinking the bounds by one pixel on every side keeps the image inside the edges of the
        ' given rectangle.
        bounds.Inflate(-1, -1)
        e.Graphics.DrawImage(glyph, bounds)
    End Sub
End Class
