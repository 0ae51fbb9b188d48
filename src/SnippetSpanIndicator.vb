' Highlights snippet spans with red text on a pale green background inside a solid square red
' border. It changes no font and draws no glyph.
Imports System.Drawing
Imports System.Windows.Forms
Imports ActiproSoftware.SyntaxEditor

Public Class SnippetSpanIndicator
    Inherits SpanIndicator
    Private color As Color

    Public Sub New()
        Me.New((Color.Red))
    End Sub

    Public Sub New(ByVal color As Color)
    ' Passes the name Snippet to the base indicator.
    MyBase.New("Snippet")
    Me.color = (color)
    End Sub

    Protected Overrides Sub ApplyHighlightingStyleAdornments(ByVal resolver As ActiproSoftware.SyntaxEditor.HighlightingStyleResolver)
        resolver.ApplyBorder(Color.Red, HighlightingStyleLineStyle.Solid, HighlightingStyleBorderCornerStyle.Square)
    End Sub

    Protected Overrides Sub ApplyHighlightingStyleColors(ByVal resolver As ActiproSoftware.SyntaxEditor.HighlightingStyleResolver)
    ' The background is the RGB triple 240, 255, 240, a light green tint behind the red text.
    resolver.SetBackColor(Color.FromArgb(240, 255, 240))
    resolver.SetForeColor(Color.Red)
    End Sub

    Protected Overrides Sub ApplyHighlightingStyleFont(ByVal resolver As ActiproSoftware.SyntaxEditor.HighlightingStyleResolver)
    End Sub

    ''' <summary>
    ''' Returning False here and from HasGlyph tells the editor that this indicator changes no font
    ''' and draws no glyph, which matches the empty overrides.
    ''' </summary>
    Public Overrides ReadOnly Property HasFontChange() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property HasGlyph() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub DrawGlyph(ByVal e As PaintEventArgs, ByVal bounds As System.Drawing.Rectangle)

    End Sub


End Class
