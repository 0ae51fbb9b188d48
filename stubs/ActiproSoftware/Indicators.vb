' Stand-in for the ActiproSoftware editor library: line and span indicators (bookmarks, breakpoints, marks).

Namespace ActiproSoftware.SyntaxEditor

    ''' <summary>A mark in the indicator margin and/or over a range of text.</summary>
    Public MustInherit Class Indicator
        Private _name As String
        Private _priority As Integer

        Protected Sub New(ByVal name As String, ByVal displayPriority As Integer)
            _name = name
            _priority = displayPriority
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property DisplayPriority() As Integer
            Get
                Return _priority
            End Get
        End Property

        Public Property Tag As Object
        Public Property CanNavigateTo As Boolean = True

        Public Overridable ReadOnly Property HasGlyph() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable Sub DrawGlyph(ByVal e As PaintEventArgs, ByVal bounds As Rectangle)
        End Sub

        Friend MustOverride ReadOnly Property LineIndex() As Integer
    End Class

    ''' <summary>A mark on a whole line, drawn in the indicator margin.</summary>
    Public MustInherit Class LineIndicator
        Inherits Indicator

        Friend _line As Integer
        Friend _document As Document

        Protected Sub New(ByVal name As String, ByVal displayPriority As Integer)
            MyBase.New(name, displayPriority)
        End Sub

        Public ReadOnly Property DocumentLine() As DocumentLine
            Get
                If _document Is Nothing OrElse _line >= _document.Lines.Count Then Return Nothing
                Return _document.Lines(_line)
            End Get
        End Property

        Public ReadOnly Property DocumentLineIndex() As Integer
            Get
                Return _line
            End Get
        End Property

        Friend Overrides ReadOnly Property LineIndex() As Integer
            Get
                Return _line
            End Get
        End Property

        Public Overrides ReadOnly Property HasGlyph() As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public Class BookmarkLineIndicator
        Inherits LineIndicator

        Public Const DefaultName As String = "Bookmark"

        Public Sub New()
            MyBase.New(DefaultName, 100)
        End Sub

        Public Overrides Sub DrawGlyph(ByVal e As PaintEventArgs, ByVal bounds As Rectangle)
            Dim r As New Rectangle(bounds.X + 2, bounds.Y + 2, Math.Max(4, bounds.Width - 4), Math.Max(4, bounds.Height - 4))
            Using b As New SolidBrush(If(CanNavigateTo, Color.SteelBlue, Color.LightGray))
                e.Graphics.FillRectangle(b, r)
            End Using
            e.Graphics.DrawRectangle(Pens.Navy, r)
        End Sub
    End Class

    ''' <summary>A mark over a range of text; it may also draw a glyph in the margin.</summary>
    Public Class SpanIndicator
        Inherits Indicator

        Friend _range As TextRange
        Friend _layer As SpanIndicatorLayer

        Public Sub New(ByVal name As String)
            MyBase.New(name, 0)
        End Sub

        Public Sub New(ByVal name As String, ByVal displayPriority As Integer)
            MyBase.New(name, displayPriority)
        End Sub

        Public ReadOnly Property TextRange() As TextRange
            Get
                Return _range
            End Get
        End Property

        Public ReadOnly Property StartOffset() As Integer
            Get
                Return _range.StartOffset
            End Get
        End Property

        Public ReadOnly Property EndOffset() As Integer
            Get
                Return _range.EndOffset
            End Get
        End Property

        Public ReadOnly Property Layer() As SpanIndicatorLayer
            Get
                Return _layer
            End Get
        End Property

        Friend Overrides ReadOnly Property LineIndex() As Integer
            Get
                If _layer Is Nothing OrElse _layer.Document Is Nothing Then Return -1
                Return _layer.Document.OffsetToPosition(_range.StartOffset).Line
            End Get
        End Property

        Public Overridable ReadOnly Property HasFontChange() As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overridable Sub ApplyHighlightingStyleAdornments(ByVal resolver As HighlightingStyleResolver)
        End Sub

        Protected Overridable Sub ApplyHighlightingStyleColors(ByVal resolver As HighlightingStyleResolver)
        End Sub

        Protected Overridable Sub ApplyHighlightingStyleFont(ByVal resolver As HighlightingStyleResolver)
        End Sub

        ''' <summary>Asks the indicator for its colors, font and adornments.</summary>
        Friend Function Resolve() As HighlightingStyleResolver
            Dim r As New HighlightingStyleResolver()
            ApplyHighlightingStyleColors(r)
            ApplyHighlightingStyleFont(r)
            ApplyHighlightingStyleAdornments(r)
            Return r
        End Function
    End Class

    ''' <summary>A span drawn with the given fore and back colors.</summary>
    Public Class ColorSpanIndicator
        Inherits SpanIndicator

        Private _fore As Color
        Private _back As Color

        Public Sub New(ByVal name As String, ByVal foreColor As Color, ByVal backColor As Color)
            MyBase.New(name)
            _fore = foreColor
            _back = backColor
        End Sub

        Public Property ForeColor() As Color
            Get
                Return _fore
            End Get
            Set(ByVal value As Color)
                _fore = value
            End Set
        End Property

        Public Property BackColor() As Color
            Get
                Return _back
            End Get
            Set(ByVal value As Color)
                _back = value
            End Set
        End Property

        Protected Overrides Sub ApplyHighlightingStyleColors(ByVal resolver As HighlightingStyleResolver)
            If Not _fore.IsEmpty Then resolver.SetForeColor(_fore)
            If Not _back.IsEmpty Then resolver.SetBackColor(_back)
        End Sub
    End Class

    ''' <summary>A red breakpoint line with a round glyph.</summary>
    Public Class BreakpointSpanIndicator
        Inherits ColorSpanIndicator

        Public Const DefaultName As String = "Breakpoint"

        Public Sub New()
            MyBase.New(DefaultName, Color.White, Color.FromArgb(150, 58, 70))
        End Sub

        Public Sub New(ByVal name As String, ByVal foreColor As Color, ByVal backColor As Color)
            MyBase.New(name, foreColor, backColor)
        End Sub

        Public Overrides ReadOnly Property HasGlyph() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>A disabled breakpoint shows as an outline only.</summary>
        Public Property Enabled As Boolean = True

        Protected Overrides Sub ApplyHighlightingStyleColors(ByVal resolver As HighlightingStyleResolver)
            If Enabled Then MyBase.ApplyHighlightingStyleColors(resolver)
        End Sub

        Public Overrides Sub DrawGlyph(ByVal e As PaintEventArgs, ByVal bounds As Rectangle)
            Dim d As Integer = Math.Min(bounds.Width, bounds.Height) - 4
            Dim r As New Rectangle(bounds.X + (bounds.Width - d) \ 2, bounds.Y + (bounds.Height - d) \ 2, d, d)
            If Enabled Then
                Using b As New SolidBrush(Color.FromArgb(150, 58, 70))
                    e.Graphics.FillEllipse(b, r)
                End Using
            Else
                Using p As New Pen(Color.FromArgb(150, 58, 70), 2)
                    e.Graphics.DrawEllipse(p, r)
                End Using
            End If
        End Sub
    End Class

    ''' <summary>The yellow current-statement line with an arrow glyph.</summary>
    Public Class CurrentStatementSpanIndicator
        Inherits ColorSpanIndicator

        Public Const DefaultName As String = "CurrentStatement"

        Public Sub New()
            MyBase.New(DefaultName, Color.Black, Color.Yellow)
        End Sub

        Public Sub New(ByVal name As String, ByVal foreColor As Color, ByVal backColor As Color)
            MyBase.New(name, foreColor, backColor)
        End Sub

        Public Overrides ReadOnly Property HasGlyph() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides Sub DrawGlyph(ByVal e As PaintEventArgs, ByVal bounds As Rectangle)
            Dim cy As Integer = bounds.Y + bounds.Height \ 2
            Dim pts() As Point = {New Point(bounds.X + 2, cy - 3), New Point(bounds.X + bounds.Width \ 2, cy - 3), New Point(bounds.X + bounds.Width \ 2, cy - 6),
                                  New Point(bounds.Right - 2, cy), New Point(bounds.X + bounds.Width \ 2, cy + 6), New Point(bounds.X + bounds.Width \ 2, cy + 3), New Point(bounds.X + 2, cy + 3)}
            e.Graphics.FillPolygon(Brushes.Yellow, pts)
            e.Graphics.DrawPolygon(Pens.Black, pts)
        End Sub
    End Class

    ''' <summary>A wavy red underline for syntax errors.</summary>
    Public Class SyntaxErrorSpanIndicator
        Inherits SpanIndicator

        Public Const DefaultName As String = "SyntaxError"

        Public Sub New()
            MyBase.New(DefaultName)
        End Sub

        Public Sub New(ByVal name As String, ByVal color As Color)
            MyBase.New(name)
            UnderlineColor = color
        End Sub

        Public Property UnderlineColor As Color = Color.Red

        Protected Overrides Sub ApplyHighlightingStyleAdornments(ByVal resolver As HighlightingStyleResolver)
            resolver.ApplyUnderline(UnderlineColor, HighlightingStyleLineStyle.Wave)
        End Sub
    End Class

    ''' <summary>A named group of span indicators.</summary>
    Public Class SpanIndicatorLayer
        Implements IEnumerable

        Private _key As String
        Private _priority As Integer
        Private _list As New List(Of SpanIndicator)
        Friend _document As Document

        Public Const BookmarkDisplayPriority As Integer = 100
        Public Const SyntaxErrorDisplayPriority As Integer = 300

        Public Sub New(ByVal key As String, ByVal displayPriority As Integer)
            _key = key
            _priority = displayPriority
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property

        Public ReadOnly Property DisplayPriority() As Integer
            Get
                Return _priority
            End Get
        End Property

        Public ReadOnly Property Document() As Document
            Get
                Return _document
            End Get
        End Property

        Public Property Visible As Boolean = True

        Public ReadOnly Property Count() As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As SpanIndicator
            Get
                Return _list(index)
            End Get
        End Property

        Public Sub Add(ByVal indicator As SpanIndicator, ByVal textRange As TextRange)
            indicator._range = New TextRange(textRange.FirstOffset, textRange.LastOffset)
            indicator._layer = Me
            _list.Add(indicator)
            _list.Sort(Function(a, b) a.TextRange.StartOffset.CompareTo(b.TextRange.StartOffset))
            _document?.OnIndicatorsChanged()
        End Sub

        Public Sub Remove(ByVal indicator As SpanIndicator)
            _list.Remove(indicator)
            _document?.OnIndicatorsChanged()
        End Sub

        Public Sub Clear()
            _list.Clear()
            _document?.OnIndicatorsChanged()
        End Sub

        Public Function Contains(ByVal indicator As SpanIndicator) As Boolean
            Return _list.Contains(indicator)
        End Function

        ''' <summary>True when an indicator of the layer overlaps the range.</summary>
        Public Function OverlapsWith(ByVal range As TextRange) As Boolean
            Return _list.Any(Function(i) i.TextRange.OverlapsWith(New TextRange(range.FirstOffset, range.LastOffset)))
        End Function

        Public Function IndexOf(ByVal indicator As SpanIndicator) As Integer
            Return _list.IndexOf(indicator)
        End Function

        ''' <summary>The indicators that overlap the range (or touch it when it is empty).</summary>
        Public Function GetIndicatorsForTextRange(ByVal range As TextRange) As SpanIndicator()
            Return _list.Where(Function(i) i.TextRange.FirstOffset <= range.LastOffset AndAlso i.TextRange.LastOffset >= range.FirstOffset).ToArray()
        End Function

        Friend Sub Adjust(ByVal m As DocumentModification)
            Dim delta As Integer = m.InsertedText.Length - m.DeletedText.Length
            Dim delEnd As Integer = m.StartOffset + m.DeletedText.Length
            For Each i As SpanIndicator In _list.ToArray()
                Dim s As Integer = i._range.StartOffset, e As Integer = i._range.EndOffset
                ' Text set anew (Text, LoadFile) takes the indicators on the old text with it.
                If m.IsProgrammaticTextReplacement AndAlso e > s AndAlso s >= m.StartOffset AndAlso e <= delEnd Then
                    _list.Remove(i)
                    Continue For
                End If
                s = Shift(s, m.StartOffset, delEnd, delta)
                e = Shift(e, m.StartOffset, delEnd, delta)
                i._range = New TextRange(s, Math.Max(s, e))
            Next
        End Sub

        Private Shared Function Shift(ByVal offset As Integer, ByVal start As Integer, ByVal delEnd As Integer, ByVal delta As Integer) As Integer
            If offset <= start Then Return offset
            If offset >= delEnd Then Return offset + delta
            Return start
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class SpanIndicatorLayerCollection
        Implements IEnumerable

        Private _document As Document
        Private _list As New List(Of SpanIndicatorLayer)

        Friend Sub New(ByVal document As Document)
            _document = document
        End Sub

        Public Function Add(ByVal layer As SpanIndicatorLayer) As Integer
            layer._document = _document
            _list.Add(layer)
            Return _list.Count - 1
        End Function

        Public Sub Remove(ByVal layer As SpanIndicatorLayer)
            _list.Remove(layer)
        End Sub

        Public Sub Clear()
            _list.Clear()
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As SpanIndicatorLayer
            Get
                Return _list(index)
            End Get
        End Property

        ''' <summary>The layer with the key, or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal key As String) As SpanIndicatorLayer
            Get
                Return _list.FirstOrDefault(Function(l) l.Key = key)
            End Get
        End Property

        Public Function Contains(ByVal key As String) As Boolean
            Return Item(key) IsNot Nothing
        End Function

        Friend Sub Adjust(ByVal m As DocumentModification)
            For Each l As SpanIndicatorLayer In _list
                l.Adjust(m)
            Next
        End Sub

        Friend Function AllIndicators() As List(Of SpanIndicator)
            Dim all As New List(Of SpanIndicator)
            For Each l As SpanIndicatorLayer In _list.OrderBy(Function(x) x.DisplayPriority)
                If l.Visible Then all.AddRange(l.Cast(Of SpanIndicator)())
            Next
            Return all
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>The line indicators of a document.</summary>
    Public Class LineIndicatorCollection
        Implements IEnumerable

        Private _document As Document
        Private _list As New List(Of LineIndicator)

        Friend Sub New(ByVal document As Document)
            _document = document
        End Sub

        Public Function Add(ByVal indicator As LineIndicator, ByVal lineIndex As Integer) As Integer
            indicator._line = lineIndex
            indicator._document = _document
            _list.Add(indicator)
            _list.Sort(Function(a, b) a._line.CompareTo(b._line))
            Return _list.IndexOf(indicator)
        End Function

        Public Sub Remove(ByVal indicator As LineIndicator)
            _list.Remove(indicator)
        End Sub

        Public Sub Clear()
            _list.Clear()
        End Sub

        ''' <summary>Removes the indicators with the name.</summary>
        Public Sub Clear(ByVal name As String)
            _list.RemoveAll(Function(i) i.Name = name)
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As LineIndicator
            Get
                Return _list(index)
            End Get
        End Property

        Friend Function OnLine(ByVal line As Integer) As List(Of LineIndicator)
            Return _list.Where(Function(i) i._line = line).ToList()
        End Function

        ''' <summary>Keeps indicators on their lines when lines are inserted or removed above them.</summary>
        Friend Sub Adjust(ByVal changedLine As Integer, ByVal lineDelta As Integer, ByVal lineCount As Integer)
            If lineDelta = 0 Then Return
            For Each i As LineIndicator In _list.ToArray()
                If i._line > changedLine Then
                    i._line += lineDelta
                    If i._line <= changedLine Then i._line = changedLine
                End If
                If i._line >= lineCount Then _list.Remove(i)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>The span indicators that start on one line.</summary>
    Public Class LineSpanIndicators
        Implements IEnumerable

        Private _line As DocumentLine

        Friend Sub New(ByVal line As DocumentLine)
            _line = line
        End Sub

        Friend Function ToList() As List(Of SpanIndicator)
            Dim doc As Document = _line.Document
            Dim s As Integer = _line.StartOffset, e As Integer = _line.EndOffset
            Return doc.SpanIndicatorLayers.AllIndicators().Where(Function(i) i.TextRange.FirstOffset >= s AndAlso i.TextRange.FirstOffset <= e).ToList()
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return ToList().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As SpanIndicator
            Get
                Return ToList()(index)
            End Get
        End Property

        Public Function Contains(ByVal name As String) As Boolean
            Return ToList().Any(Function(i) i.Name = name)
        End Function

        Public Function IndexOf(ByVal name As String) As Integer
            Return ToList().FindIndex(Function(i) i.Name = name)
        End Function

        ''' <summary>Removes the indicators with the name from their layers.</summary>
        Public Sub Clear(ByVal name As String)
            For Each i As SpanIndicator In ToList()
                If i.Name = name AndAlso i.Layer IsNot Nothing Then i.Layer.Remove(i)
            Next
        End Sub

        Public Sub Clear()
            For Each i As SpanIndicator In ToList()
                If i.Layer IsNot Nothing Then i.Layer.Remove(i)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>The line indicators on one line.</summary>
    Public Class LineLineIndicators
        Implements IEnumerable

        Private _line As DocumentLine

        Friend Sub New(ByVal line As DocumentLine)
            _line = line
        End Sub

        Private Function ToList() As List(Of LineIndicator)
            Return _line.Document.LineIndicators.OnLine(_line.Index)
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return ToList().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As LineIndicator
            Get
                Return ToList()(index)
            End Get
        End Property

        Public Function Contains(ByVal name As String) As Boolean
            Return ToList().Any(Function(i) i.Name = name)
        End Function

        Public Function IndexOf(ByVal name As String) As Integer
            Return ToList().FindIndex(Function(i) i.Name = name)
        End Function

        Public Sub Add(ByVal indicator As LineIndicator)
            _line.Document.LineIndicators.Add(indicator, _line.Index)
        End Sub

        Public Sub Clear(ByVal name As String)
            For Each i As LineIndicator In ToList()
                If i.Name = name Then _line.Document.LineIndicators.Remove(i)
            Next
        End Sub

        Public Sub Clear()
            For Each i As LineIndicator In ToList()
                _line.Document.LineIndicators.Remove(i)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return ToList().GetEnumerator()
        End Function
    End Class

End Namespace
