' Stand-in for the ActiproSoftware editor library: the SyntaxEditor control itself.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports ActiproSoftware.ComponentModel

Namespace ActiproSoftware.SyntaxEditor

    ''' <summary>
    ''' A code editor drawn in a monospaced font over a Document: caret, selection, scrolling,
    ''' undo/redo, clipboard, token colors, span indicators, an indicator margin and line numbers.
    ''' </summary>
    Public Class SyntaxEditor
        Inherits Control

        Private WithEvents _document As Document
        Private _intelliPrompt As IntelliPrompt
        Private _caret As Caret
        Private _view As EditorView
        Private _caretOffset As Integer
        Private _anchorOffset As Integer
        Private _firstLine As Integer
        Private _scrollX As Integer
        Private _lineHeight As Integer = 16
        Private _charWidth As Integer = 8
        Private _vScroll As VScrollBar
        Private _hScroll As HScrollBar
        Private _caretVisible As Boolean = True
        Private WithEvents _blink As Timer
        Private _paintSuspended As Integer
        Private _mouseSelecting As Boolean
        Private _hoverToken As TokenBase
        Private _tip As ToolTip
        Private _desiredColumn As Integer = -1
        Private _lineNumberFont As Font

        Private Shared _reflectionImageList As ImageList

        Public Event CodeSnippetActivating As EventHandler(Of CodeSnippetEventArgs)
        Public Event CodeSnippetDeactivated As EventHandler(Of CodeSnippetEventArgs)
        Public Event CodeSnippetFieldActivated As EventHandler(Of CodeSnippetFieldEventArgs)
        Public Event DocumentAutomaticOutliningComplete As EventHandler(Of DocumentModificationEventArgs)
        Public Event DocumentOutliningNodeExpandedChanged As EventHandler(Of OutliningNodeEventArgs)
        Public Event DocumentPreTextChanging As EventHandler(Of DocumentModificationEventArgs)
        Public Event DocumentTextChanging As EventHandler(Of DocumentModificationEventArgs)
        Public Event DocumentTextChanged As EventHandler(Of DocumentModificationEventArgs)
        Public Event DocumentModifiedChanged As EventHandler
        Public Event IntelliPromptMemberListClosing As EventHandler(Of CancelEventArgs)
        Public Event IntelliPromptMemberListClosed As EventHandler(Of CancelEventArgs)
        Public Event IntelliPromptParameterInfoParameterIndexChanged As EventHandler
        Public Event IntelliPromptParameterInfoSelectedIndexChanged As EventHandler
        Public Event IntelliPromptTipImageRequested As EventHandler(Of IntelliPromptTipImageRequestedEventArgs)
        Public Event IntelliPromptTipLinkClick As EventHandler(Of IntelliPromptTipLinkClickEventArgs)
        Public Event KeyTyping As EventHandler(Of KeyTypingEventArgs)
        Public Event KeyTyped As EventHandler(Of KeyTypedEventArgs)
        Public Event PasteDragDrop As EventHandler(Of PasteDragDropEventArgs)
        Public Event SelectionChanged As EventHandler(Of SelectionEventArgs)
        Public Event TokenMouseEnter As EventHandler(Of EditorViewMouseEventArgs)
        Public Event TokenMouseLeave As EventHandler(Of EditorViewMouseEventArgs)
        Public Event TriggerActivated As EventHandler(Of TriggerEventArgs)
        Public Event UserInterfaceUpdate As EventHandler
        Public Event ViewMouseDown As EventHandler(Of EditorViewMouseEventArgs)
        Public Event ViewMouseHover As EventHandler(Of EditorViewMouseEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = Color.White
            ForeColor = Color.Black
            Cursor = Cursors.IBeam
            MyBase.Font = New Font(FontFamily.GenericMonospace, 10.0F)
            _caret = New Caret(Me)
            _view = New EditorView(Me)
            _intelliPrompt = New IntelliPrompt(Me)
            _vScroll = New VScrollBar()
            _vScroll.Dock = DockStyle.Right
            _hScroll = New HScrollBar()
            _hScroll.Dock = DockStyle.Bottom
            AddHandler _vScroll.Scroll, Sub(s, e)
                                            _firstLine = LineAtRow(_vScroll.Value)
                                            Invalidate()
                                        End Sub
            AddHandler _hScroll.Scroll, Sub(s, e)
                                            _scrollX = _hScroll.Value
                                            Invalidate()
                                        End Sub
            Controls.Add(_vScroll)
            Controls.Add(_hScroll)
            _blink = New Timer()
            _blink.Interval = 500
            _tip = New ToolTip()
            Document = New Document()
            MeasureFont()
        End Sub

#Region "Properties"

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Document() As Document
            Get
                Return _document
            End Get
            Set(ByVal value As Document)
                If value Is Nothing Then value = New Document()
                _document = value
                _folds = Nothing
                _caretOffset = 0
                _anchorOffset = 0
                _firstLine = 0
                UpdateScrollBars()
                Invalidate()
            End Set
        End Property

        <Browsable(False)>
        Public ReadOnly Property IntelliPrompt() As IntelliPrompt
            Get
                Return _intelliPrompt
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property Caret() As Caret
            Get
                Return _caret
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property SelectedView() As EditorView
            Get
                Return _view
            End Get
        End Property

        Public Shared ReadOnly Property ReflectionImageList() As ImageList
            Get
                If _reflectionImageList Is Nothing Then
                    _reflectionImageList = New ImageList()
                    ' The images are plain colored squares drawn at first use, nine in all. The
                    ' library's list holds member-type icons, so an index a caller picks shows
                    ' only a color here.
                    Dim colors() As Color = {Color.Purple, Color.SteelBlue, Color.Goldenrod, Color.Teal, Color.Olive, Color.DarkCyan, Color.Gray, Color.DarkOrange, Color.DimGray}
                    For Each c As Color In colors
                        Dim bmp As New Bitmap(16, 16)
                        Using g As Graphics = Graphics.FromImage(bmp)
                            Using b As New SolidBrush(c)
                                g.FillRectangle(b, 3, 3, 10, 10)
                            End Using
                        End Using
                        _reflectionImageList.Images.Add(bmp)
                    Next
                End If
                Return _reflectionImageList
            End Get
        End Property

        Public Property LineNumberMarginVisible As Boolean
        Public Property IndicatorMarginVisible As Boolean = True
        Public Property WordWrapGlyphVisible As Boolean
        Public Property WhitespaceTabsVisible As Boolean
        Public Property WhitespaceLineEndsVisible As Boolean
        Public Property WhitespaceSpacesVisible As Boolean
        ''' <summary>
        ''' Stored but never read: this stub never wraps lines and always scrolls horizontally. The
        ''' library wraps long lines when word wrap is on.
        ''' </summary>
        Public Property WordWrap As WordWrapType
        Public Property DefaultContextMenuEnabled As Boolean = True
        Public Property CurrentLineHighlightingVisible As Boolean
        ''' <summary>
        ''' BracketHighlightingVisible, BracketHighlightingInclusive and IndentationGuidesVisible
        ''' are only stored here, and nothing in the painting draws them. The library highlights
        ''' matching brackets and draws indentation guides when they are set.
        ''' </summary>
        Public Property BracketHighlightingVisible As Boolean
        Public Property BracketHighlightingInclusive As Boolean
        Public Property IndentationGuidesVisible As Boolean
        Public Property OutliningIndicatorsVisible As Boolean = True
        Public Property MinimumDisplayLineHeight As Integer
        Public Property SelectionMarginWidth As Integer
        Public Property ScrollBarType As ScrollBarType = ScrollBarType.Both
        Public Property Renderer As ISyntaxEditorRenderer = New VisualStudio2005SyntaxEditorRenderer()

        ''' <summary>The renderer in use (Renderer, or a default one).</summary>
        Public ReadOnly Property RendererResolved() As ISyntaxEditorRenderer
            Get
                If Renderer Is Nothing Then Renderer = New VisualStudio2005SyntaxEditorRenderer()
                Return Renderer
            End Get
        End Property
        Public Property PrintSettings As New PrintSettings()
        ''' <summary>
        ''' Only stored: an unfocused editor here still paints its selection, in light gray. In the
        ''' library, HideSelection hides the selection while the editor does not have focus.
        ''' </summary>
        Public Property HideSelection As Boolean

        Public Property LineNumberMarginFont() As Font
            Get
                Return If(_lineNumberFont, Font)
            End Get
            Set(ByVal value As Font)
                _lineNumberFont = value
                Invalidate()
            End Set
        End Property

        Public Overrides Property Font() As Font
            Get
                Return MyBase.Font
            End Get
            Set(ByVal value As Font)
                MyBase.Font = value
                MeasureFont()
                Invalidate()
            End Set
        End Property

        Public Overrides Property Text() As String
            Get
                Return _document.Text
            End Get
            Set(ByVal value As String)
                _document.Text = value
            End Set
        End Property

        Public ReadOnly Property IsPaintingSuspended() As Boolean
            Get
                Return _paintSuspended > 0
            End Get
        End Property

#End Region

#Region "Geometry"

        Friend ReadOnly Property LineHeight() As Integer
            Get
                Return _lineHeight
            End Get
        End Property

        Friend ReadOnly Property CharWidth() As Integer
            Get
                Return _charWidth
            End Get
        End Property

        Friend ReadOnly Property CaretOffset() As Integer
            Get
                Return Math.Min(_caretOffset, _document.Length)
            End Get
        End Property

        Friend ReadOnly Property AnchorOffset() As Integer
            Get
                Return Math.Min(_anchorOffset, _document.Length)
            End Get
        End Property

        Friend Property FirstVisibleLine() As Integer
            Get
                Return _firstLine
            End Get
            Set(ByVal value As Integer)
                _firstLine = LineAtRow(RowOf(Math.Max(0, Math.Min(value, _document.Lines.Count - 1))))
                UpdateScrollBars()
                Invalidate()
            End Set
        End Property

        Friend ReadOnly Property VisibleLineCount() As Integer
            Get
                Return Math.Max(1, TextAreaHeight \ _lineHeight)
            End Get
        End Property

        Private ReadOnly Property TextAreaHeight() As Integer
            Get
                Return ClientSize.Height - If(_hScroll.Visible, _hScroll.Height, 0)
            End Get
        End Property

        Private Sub MeasureFont()
            Using g As Graphics = CreateGraphics()
                Dim sz As Size = TextRenderer.MeasureText(g, "MMMMMMMMMM", Font, New Size(10000, 1000), TextFormatFlags.NoPadding)
                _charWidth = Math.Max(1, sz.Width \ 10)
                _lineHeight = Math.Max(Math.Max(MinimumDisplayLineHeight, 1), Font.Height + 1)
            End Using
        End Sub

        Private ReadOnly Property IndicatorMarginWidth() As Integer
            Get
                Return If(IndicatorMarginVisible, 18, 0)
            End Get
        End Property

        Private ReadOnly Property LineNumberWidth() As Integer
            Get
                If Not LineNumberMarginVisible Then Return 0
                Return (Math.Max(3, _document.Lines.Count.ToString().Length) + 1) * _charWidth
            End Get
        End Property

        Private ReadOnly Property OutliningMarginWidth() As Integer
            Get
                Return If(OutliningIndicatorsVisible AndAlso _document.Outlining.Mode <> OutliningMode.None, 14, 0)
            End Get
        End Property

        Private ReadOnly Property TextLeft() As Integer
            Get
                Return IndicatorMarginWidth + LineNumberWidth + OutliningMarginWidth + 4
            End Get
        End Property

#Region "Outlining"

        ''' <summary>A collapsed node: the lines after First up to Last are not shown.</summary>
        Private Class Fold
            Public First As Integer
            Public Last As Integer
            Public Node As OutliningNode
        End Class

        Private _folds As List(Of Fold)
        Private _foldsRoot As OutliningNode
        ''' <summary>The outermost node of more than one line that starts on a line.</summary>
        Private _foldStarts As Dictionary(Of Integer, OutliningNode)

        Private Function Folds() As List(Of Fold)
            If _folds Is Nothing OrElse _foldsRoot IsNot _document.Outlining.RootNode Then
                _folds = New List(Of Fold)
                _foldStarts = New Dictionary(Of Integer, OutliningNode)
                _foldsRoot = _document.Outlining.RootNode
                If _document.Outlining.Mode <> OutliningMode.None Then AddFolds(_foldsRoot, False)
            End If
            Return _folds
        End Function

        Private Sub AddFolds(ByVal node As OutliningNode, ByVal hidden As Boolean)
            For i As Integer = 0 To node.Count - 1
                Dim n As OutliningNode = node(i)
                Dim first As Integer = n.StartLine, last As Integer = n.EndLine
                If last > first AndAlso Not _foldStarts.ContainsKey(first) Then _foldStarts.Add(first, n)
                If last > first AndAlso Not n.Expanded AndAlso Not hidden Then _folds.Add(New Fold With {.First = first, .Last = last, .Node = n})
                AddFolds(n, hidden OrElse (last > first AndAlso Not n.Expanded))
            Next
        End Sub

        Private Function FoldStarts() As Dictionary(Of Integer, OutliningNode)
            Folds()
            Return _foldStarts
        End Function

        ''' <summary>The row a line is shown on (a hidden line: the row of its collapsed node).</summary>
        Friend Function RowOf(ByVal line As Integer) As Integer
            Dim row As Integer = line
            For Each f As Fold In Folds()
                If f.First >= line Then Exit For
                row -= Math.Min(line, f.Last) - f.First
            Next
            Return row
        End Function

        ''' <summary>The line shown on a row.</summary>
        Friend Function LineAtRow(ByVal row As Integer) As Integer
            Dim line As Integer = Math.Max(0, row)
            For Each f As Fold In Folds()
                If f.First >= line Then Exit For
                line += f.Last - f.First
            Next
            Return Math.Min(line, _document.Lines.Count - 1)
        End Function

        Private ReadOnly Property RowCount() As Integer
            Get
                Return RowOf(_document.Lines.Count - 1) + 1
            End Get
        End Property

        Private Sub ScrollRows(ByVal rows As Integer)
            FirstVisibleLine = LineAtRow(RowOf(_firstLine) + rows)
        End Sub

        ''' <summary>Collapses or expands the node that starts on the line; a caret it hides goes to its start.</summary>
        Private Sub ToggleFold(ByVal line As Integer)
            Dim n As OutliningNode = Nothing
            If Not FoldStarts().TryGetValue(line, n) Then Return
            n.ToggleExpansion()
            Dim caretLine As Integer = _caret.DocumentPosition.Line
            If caretLine > 0 AndAlso RowOf(caretLine) = RowOf(caretLine - 1) Then SetCaret(n.StartOffset, False)
        End Sub

#End Region

        ''' <summary>The display column of a character, with tabs expanded.</summary>
        Friend Function ColumnOf(ByVal line As Integer, ByVal character As Integer) As Integer
            Dim text As String = _document.Lines(line).Text
            Dim col As Integer = 0
            For i As Integer = 0 To Math.Min(character, text.Length) - 1
                If text.Chars(i) = ControlChars.Tab Then
                    col += _document.TabSize - (col Mod _document.TabSize)
                Else
                    col += 1
                End If
            Next
            Return col
        End Function

        Private Function CharacterAtColumn(ByVal line As Integer, ByVal column As Integer) As Integer
            Dim text As String = _document.Lines(line).Text
            Dim col As Integer = 0
            For i As Integer = 0 To text.Length - 1
                Dim w As Integer = If(text.Chars(i) = ControlChars.Tab, _document.TabSize - (col Mod _document.TabSize), 1)
                If column < col + (w + 1) \ 2 Then Return i
                col += w
            Next
            Return text.Length
        End Function

        Friend Function OffsetToPoint(ByVal offset As Integer) As Point
            Dim p As DocumentPosition = _document.OffsetToPosition(offset)
            Return New Point(TextLeft + ColumnOf(p.Line, p.Character) * _charWidth - _scrollX, (RowOf(p.Line) - RowOf(_firstLine)) * _lineHeight)
        End Function

        Friend Function PointToOffset(ByVal pt As Point) As Integer
            Dim line As Integer = LineAtRow(RowOf(_firstLine) + Math.Max(0, pt.Y) \ _lineHeight)
            Dim column As Integer = Math.Max(0, (pt.X - TextLeft + _scrollX)) \ Math.Max(1, _charWidth)
            Return _document.Lines(line).StartOffset + CharacterAtColumn(line, column)
        End Function

        Friend Function GetCaretScreenPoint(ByVal offset As Integer) As Point
            Return PointToScreen(OffsetToPoint(offset))
        End Function

        Public Function HitTest(ByVal location As Point) As SyntaxEditorHitTestResult
            Dim row As Integer = RowOf(_firstLine) + Math.Max(0, location.Y) \ _lineHeight
            Dim line As Integer = LineAtRow(row)
            Dim docLine As DocumentLine = Nothing
            If row < RowCount Then docLine = _document.Lines(line)
            Dim target As SyntaxEditorHitTestTarget
            If location.X < IndicatorMarginWidth Then
                target = SyntaxEditorHitTestTarget.IndicatorMargin
            ElseIf location.X < IndicatorMarginWidth + LineNumberWidth Then
                target = SyntaxEditorHitTestTarget.LineNumberMargin
            ElseIf location.X < IndicatorMarginWidth + LineNumberWidth + OutliningMarginWidth Then
                target = If(docLine IsNot Nothing AndAlso FoldStarts().ContainsKey(line), SyntaxEditorHitTestTarget.OutliningIndicator, SyntaxEditorHitTestTarget.OutliningMargin)
            ElseIf docLine Is Nothing Then
                target = SyntaxEditorHitTestTarget.None
            Else
                target = SyntaxEditorHitTestTarget.Text
            End If
            Dim offset As Integer = PointToOffset(location)
            Dim token As TokenBase = Nothing
            If target = SyntaxEditorHitTestTarget.Text Then
                If offset >= docLine.EndOffset AndAlso location.X > OffsetToPoint(docLine.EndOffset).X + _charWidth Then
                    target = SyntaxEditorHitTestTarget.WhitespaceAfterLineEnd
                ElseIf _view.Selection.Length > 0 AndAlso offset >= _view.Selection.StartOffset AndAlso offset < _view.Selection.EndOffset Then
                    target = SyntaxEditorHitTestTarget.DocumentSelection
                End If
                Dim realOffset As Integer = offset
                If location.X < OffsetToPoint(offset).X AndAlso offset > docLine.StartOffset Then realOffset = offset - 1
                token = _document.Tokens.GetTokenAtOffset(realOffset)
                ' Text marked by a span indicator named "Snippet" is a code snippet field.
                If target <> SyntaxEditorHitTestTarget.WhitespaceAfterLineEnd AndAlso _document.SpanIndicatorLayers.AllIndicators().Any(Function(i) i.Name = "Snippet" AndAlso realOffset >= i.TextRange.StartOffset AndAlso realOffset < i.TextRange.EndOffset) Then target = SyntaxEditorHitTestTarget.CodeSnippetSpan
            End If
            Return New SyntaxEditorHitTestResult(target, offset, token, docLine)
        End Function

        Friend Function PreviousWordOffset(ByVal offset As Integer) As Integer
            Dim text As String = _document.Text
            Dim i As Integer = offset
            While i > 0 AndAlso Char.IsWhiteSpace(text.Chars(i - 1))
                i -= 1
            End While
            Dim wb As IWordBreakFinder = _document.Language.WordBreakFinder
            If i > 0 AndAlso wb.IsWordCharacter(text.Chars(i - 1)) Then
                While i > 0 AndAlso wb.IsWordCharacter(text.Chars(i - 1))
                    i -= 1
                End While
            ElseIf i > 0 Then
                i -= 1
            End If
            Return i
        End Function

        Private Function NextWordOffset(ByVal offset As Integer) As Integer
            Dim text As String = _document.Text
            Dim i As Integer = offset
            Dim wb As IWordBreakFinder = _document.Language.WordBreakFinder
            If i < text.Length AndAlso wb.IsWordCharacter(text.Chars(i)) Then
                While i < text.Length AndAlso wb.IsWordCharacter(text.Chars(i))
                    i += 1
                End While
            ElseIf i < text.Length Then
                i += 1
            End If
            While i < text.Length AndAlso (text.Chars(i) = " "c OrElse text.Chars(i) = ControlChars.Tab)
                i += 1
            End While
            Return i
        End Function

#End Region

#Region "Caret and selection"

        Friend Sub SetCaret(ByVal offset As Integer, ByVal extend As Boolean)
            If extend Then
                SetSelection(_anchorOffset, offset, True)
            Else
                SetSelection(offset, offset, True)
            End If
        End Sub

        Friend Sub SetSelection(ByVal anchor As Integer, ByVal caret As Integer)
            SetSelection(anchor, caret, True)
        End Sub

        Friend Sub SetSelection(ByVal anchor As Integer, ByVal caret As Integer, ByVal scroll As Boolean)
            Dim oldCaret As DocumentPosition = _document.OffsetToPosition(CaretOffset)
            anchor = Math.Max(0, Math.Min(anchor, _document.Length))
            caret = Math.Max(0, Math.Min(caret, _document.Length))
            Dim changed As Boolean = anchor <> _anchorOffset OrElse caret <> _caretOffset
            _anchorOffset = anchor
            _caretOffset = caret
            _caretVisible = True
            If scroll Then ScrollToCaret()
            Invalidate()
            If changed Then
                RaiseEvent SelectionChanged(Me, New SelectionEventArgs(_view.Selection, oldCaret, _document.OffsetToPosition(caret)))
            End If
        End Sub

        Friend Sub ScrollToCaret()
            ScrollToOffset(CaretOffset)
        End Sub

        Friend Sub ScrollToOffset(ByVal offset As Integer)
            Dim p As DocumentPosition = _document.OffsetToPosition(offset)
            If p.Line > 0 AndAlso RowOf(p.Line) = RowOf(p.Line - 1) Then _document.Outlining.EnsureVisible(offset)
            If RowOf(p.Line) < RowOf(_firstLine) Then
                _firstLine = p.Line
            ElseIf RowOf(p.Line) >= RowOf(_firstLine) + VisibleLineCount Then
                _firstLine = LineAtRow(RowOf(p.Line) - VisibleLineCount + 1)
            End If
            Dim x As Integer = ColumnOf(p.Line, p.Character) * _charWidth
            Dim width As Integer = ClientSize.Width - TextLeft - If(_vScroll.Visible, _vScroll.Width, 0) - _charWidth
            If x < _scrollX Then
                _scrollX = Math.Max(0, x - 4 * _charWidth)
            ElseIf width > 0 AndAlso x > _scrollX + width Then
                _scrollX = x - width + 4 * _charWidth
            End If
            UpdateScrollBars()
            Invalidate()
        End Sub

        Private Sub UpdateScrollBars()
            If _vScroll Is Nothing OrElse _document Is Nothing Then Return
            Dim lines As Integer = _document.Lines.Count
            _firstLine = LineAtRow(RowOf(Math.Max(0, Math.Min(_firstLine, lines - 1))))
            _vScroll.Minimum = 0
            _vScroll.Maximum = Math.Max(0, RowCount - 1 + VisibleLineCount - 1)
            _vScroll.LargeChange = Math.Max(1, VisibleLineCount)
            _vScroll.SmallChange = 1
            _vScroll.Value = Math.Min(RowOf(_firstLine), _vScroll.Maximum)
            _vScroll.Visible = (ScrollBarType And ScrollBarType.Vertical) = ScrollBarType.Vertical
            Dim longest As Integer = 0
            For i As Integer = 0 To Math.Min(lines, 2000) - 1
                longest = Math.Max(longest, _document.Lines(i).Length)
            Next
            _hScroll.Minimum = 0
            _hScroll.Maximum = Math.Max(0, (longest + 10) * _charWidth)
            _hScroll.LargeChange = Math.Max(1, ClientSize.Width)
            _hScroll.Value = Math.Max(0, Math.Min(_scrollX, _hScroll.Maximum))
            _hScroll.Visible = (ScrollBarType And ScrollBarType.Horizontal) = ScrollBarType.Horizontal
        End Sub

#End Region

#Region "Document events"

        Private Sub Document_TextChanging(ByVal sender As Object, ByVal e As DocumentModificationEventArgs) Handles _document.TextChanging
            RaiseEvent DocumentPreTextChanging(Me, e)
            If Not e.Cancel Then RaiseEvent DocumentTextChanging(Me, e)
        End Sub

        Private Sub Document_TextChanged(ByVal sender As Object, ByVal e As DocumentModificationEventArgs) Handles _document.TextChanged
            Dim m As DocumentModification = e.Modification
            _folds = Nothing
            ' Keep the caret and anchor where they were relative to the text around them.
            _caretOffset = ShiftOffset(_caretOffset, m)
            _anchorOffset = ShiftOffset(_anchorOffset, m)
            If m.Type = DocumentModificationType.Undo OrElse m.Type = DocumentModificationType.Redo OrElse m.Type = DocumentModificationType.Text Then
                _caretOffset = Math.Min(m.StartOffset + m.InsertedText.Length, _document.Length)
                _anchorOffset = _caretOffset
            End If
            UpdateScrollBars()
            Invalidate()
            RaiseEvent DocumentTextChanged(Me, e)
            OnTextChanged(EventArgs.Empty)
            RaiseUserInterfaceUpdate()
        End Sub

        Private Shared Function ShiftOffset(ByVal offset As Integer, ByVal m As DocumentModification) As Integer
            If offset <= m.StartOffset Then Return offset
            If offset >= m.StartOffset + m.DeletedText.Length Then Return offset + m.InsertedText.Length - m.DeletedText.Length
            Return m.StartOffset + m.InsertedText.Length
        End Function

        Private Sub Document_ModifiedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _document.ModifiedChanged
            RaiseEvent DocumentModifiedChanged(Me, e)
        End Sub

        Private Sub Document_AutomaticOutliningComplete(ByVal sender As Object, ByVal e As DocumentModificationEventArgs) Handles _document.AutomaticOutliningComplete
            RaiseEvent DocumentAutomaticOutliningComplete(Me, e)
        End Sub

        Private Sub Document_OutliningNodeExpandedChanged(ByVal sender As Object, ByVal e As OutliningNodeEventArgs) Handles _document.OutliningNodeExpandedChanged
            _folds = Nothing
            UpdateScrollBars()
            RaiseEvent DocumentOutliningNodeExpandedChanged(Me, e)
            Invalidate()
        End Sub

        Private Sub Document_LineColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _document.LineColorChanged, _document.IndicatorsChanged
            Invalidate()
        End Sub

        Private Sub Document_LanguageChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _document.LanguageChanged
            Invalidate()
        End Sub

        ' A finished semantic parse is when the UI (outlines, error lists) should be updated.
        Private Sub Document_SemanticParseDataChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _document.SemanticParseDataChanged
            RaiseUserInterfaceUpdate()
        End Sub

        ' The real control raises the update from its own timer, so never while the editor is
        ' not yet on a window (a file loaded into a new editor): then it comes once the pending
        ' messages are done.
        Private _uiUpdatePending As Boolean
        Private _uiUpdateQueued As Boolean

        Private Sub RaiseUserInterfaceUpdate()
            If IsHandleCreated AndAlso TopLevelControl IsNot Nothing Then
                ' This update also stands for any that was still waiting.
                _uiUpdatePending = False
                _uiUpdateQueued = False
                RaiseEvent UserInterfaceUpdate(Me, EventArgs.Empty)
            ElseIf Not IsHandleCreated Then
                _uiUpdatePending = True
            ElseIf Not _uiUpdateQueued Then
                _uiUpdateQueued = True
                BeginInvoke(New MethodInvoker(AddressOf UserInterfaceUpdateNow))
            End If
        End Sub

        Private Sub UserInterfaceUpdateNow()
            If Not _uiUpdateQueued OrElse IsDisposed Then Return
            _uiUpdateQueued = False
            RaiseEvent UserInterfaceUpdate(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            If _uiUpdatePending Then
                _uiUpdatePending = False
                _uiUpdateQueued = True
                BeginInvoke(New MethodInvoker(AddressOf UserInterfaceUpdateNow))
            End If
        End Sub

#End Region

#Region "Raisers used by the IntelliPrompt parts"

        Friend Sub OnIntelliPromptMemberListClosing(ByVal e As CancelEventArgs)
            RaiseEvent IntelliPromptMemberListClosing(Me, e)
        End Sub

        Friend Sub OnIntelliPromptMemberListClosed(ByVal e As CancelEventArgs)
            RaiseEvent IntelliPromptMemberListClosed(Me, e)
        End Sub

        Friend Sub OnIntelliPromptParameterInfoSelectedIndexChanged(ByVal e As EventArgs)
            RaiseEvent IntelliPromptParameterInfoSelectedIndexChanged(Me, e)
        End Sub

        Friend Sub OnIntelliPromptParameterInfoParameterIndexChanged(ByVal e As EventArgs)
            RaiseEvent IntelliPromptParameterInfoParameterIndexChanged(Me, e)
        End Sub

        Friend Sub OnIntelliPromptTipLinkClick(ByVal e As IntelliPromptTipLinkClickEventArgs)
            RaiseEvent IntelliPromptTipLinkClick(Me, e)
        End Sub

        Friend Sub OnIntelliPromptTipImageRequested(ByVal e As IntelliPromptTipImageRequestedEventArgs)
            RaiseEvent IntelliPromptTipImageRequested(Me, e)
        End Sub

        Friend Sub OnCodeSnippetActivating(ByVal e As CodeSnippetEventArgs)
            RaiseEvent CodeSnippetActivating(Me, e)
        End Sub

        Friend Sub OnCodeSnippetDeactivated(ByVal e As CodeSnippetEventArgs)
            RaiseEvent CodeSnippetDeactivated(Me, e)
        End Sub

        Friend Sub OnCodeSnippetFieldActivated(ByVal e As CodeSnippetFieldEventArgs)
            RaiseEvent CodeSnippetFieldActivated(Me, e)
        End Sub

        Friend Sub OnPasteDragDrop(ByVal e As PasteDragDropEventArgs)
            RaiseEvent PasteDragDrop(Me, e)
        End Sub

#End Region

#Region "Painting"

        Public Sub SuspendPainting()
            _paintSuspended += 1
        End Sub

        Public Sub ResumePainting()
            _paintSuspended = Math.Max(0, _paintSuspended - 1)
            If _paintSuspended = 0 Then
                UpdateScrollBars()
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If _paintSuspended > 0 Then Return
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim lines As Integer = _document.Lines.Count
            Dim firstRow As Integer = RowOf(_firstLine)
            Dim lastRow As Integer = Math.Min(RowCount - 1, firstRow + VisibleLineCount)
            Dim selStart As Integer = _view.Selection.StartOffset, selEnd As Integer = _view.Selection.EndOffset
            Dim spans As List(Of SpanIndicator) = _document.SpanIndicatorLayers.AllIndicators()
            Dim tokens As TokenCollection = _document.Tokens
            Dim textClip As New Rectangle(TextLeft, 0, Math.Max(0, ClientSize.Width - TextLeft), TextAreaHeight)

            For row As Integer = firstRow To lastRow
                Dim line As Integer = LineAtRow(row)
                Dim y As Integer = (row - firstRow) * _lineHeight
                Dim dl As DocumentLine = _document.Lines(line)
                Dim lineStart As Integer = dl.StartOffset, lineEnd As Integer = dl.EndOffset
                Dim text As String = dl.Text

                g.SetClip(textClip)
                If Not dl.BackColor.IsEmpty Then
                    Using b As New SolidBrush(dl.BackColor)
                        g.FillRectangle(b, TextLeft, y, ClientSize.Width, _lineHeight)
                    End Using
                ElseIf CurrentLineHighlightingVisible AndAlso line = _caret.DocumentPosition.Line Then
                    Using b As New SolidBrush(RendererResolved.CurrentLineHighlightBackColor)
                        g.FillRectangle(b, TextLeft, y, ClientSize.Width, _lineHeight)
                    End Using
                End If
                ' Span indicator backgrounds and adornments.
                For Each si As SpanIndicator In spans
                    Dim s As Integer = Math.Max(si.TextRange.FirstOffset, lineStart), en As Integer = Math.Min(si.TextRange.LastOffset, lineEnd)
                    ' A span that holds the line's end (its line break) is drawn one character wide there.
                    If s > en OrElse (s = en AndAlso si.TextRange.Length > 0 AndAlso si.TextRange.LastOffset <= lineEnd) Then Continue For
                    Dim r As HighlightingStyleResolver = si.Resolve()
                    Dim x1 As Integer = OffsetToPoint(s).X, x2 As Integer = OffsetToPoint(en).X
                    If s = en Then x2 = x1 + _charWidth
                    If Not r.BackColor.IsEmpty Then
                        Using b As New SolidBrush(r.BackColor)
                            g.FillRectangle(b, x1, y, Math.Max(1, x2 - x1), _lineHeight)
                        End Using
                    End If
                    If Not r.BorderColor.IsEmpty AndAlso r.BorderStyle <> HighlightingStyleLineStyle.None Then
                        Using p As New Pen(r.BorderColor)
                            g.DrawRectangle(p, x1, y, Math.Max(1, x2 - x1), _lineHeight - 1)
                        End Using
                    End If
                    If Not r.UnderlineColor.IsEmpty Then
                        Using p As New Pen(r.UnderlineColor)
                            Dim uy As Integer = y + _lineHeight - 2
                            For x As Integer = x1 To Math.Max(x1 + 2, x2) - 2 Step 4
                                g.DrawLine(p, x, uy, x + 2, uy - 2)
                                g.DrawLine(p, x + 2, uy - 2, x + 4, uy)
                            Next
                        End Using
                    End If
                Next
                ' Selection.
                If selEnd > selStart AndAlso selStart <= lineEnd AndAlso selEnd >= lineStart Then
                    Dim s As Integer = Math.Max(selStart, lineStart), en As Integer = Math.Min(selEnd, lineEnd)
                    Dim x1 As Integer = OffsetToPoint(s).X, x2 As Integer = OffsetToPoint(en).X
                    If selEnd > lineEnd Then x2 += _charWidth
                    Using b As New SolidBrush(If(Focused, SystemColors.Highlight, Color.LightGray))
                        g.FillRectangle(b, x1, y, Math.Max(1, x2 - x1), _lineHeight)
                    End Using
                End If
                ' Tokens.
                If text.Length > 0 Then
                    Dim i As Integer = tokens.IndexOf(lineStart)
                    While i >= 0 AndAlso i < tokens.Count
                        Dim t As TokenBase = tokens(i)
                        If t.StartOffset >= lineEnd Then Exit While
                        Dim s As Integer = Math.Max(t.StartOffset, lineStart), en As Integer = Math.Min(t.EndOffset, lineEnd)
                        If en > s Then DrawRun(g, t, s, en, y, selStart, selEnd, spans)
                        i += 1
                    End While
                End If
                Dim folded As Fold = _folds.Find(Function(f) f.First = line)
                If folded IsNot Nothing Then
                    ' The collapsed text in a box after the line.
                    Dim bx As Integer = OffsetToPoint(lineEnd).X + _charWidth
                    Dim bw As Integer = TextRenderer.MeasureText(folded.Node.CollapsedText, Font, New Size(1000, 100), TextFormatFlags.NoPadding).Width + 4
                    g.DrawRectangle(Pens.Gray, bx, y + 1, bw, _lineHeight - 3)
                    TextRenderer.DrawText(g, folded.Node.CollapsedText, Font, New Point(bx + 2, y), Color.Gray, TextFormatFlags.NoPadding Or TextFormatFlags.NoPrefix)
                End If
                If WhitespaceLineEndsVisible AndAlso line < lines - 1 Then
                    TextRenderer.DrawText(g, "¶", Font, New Point(OffsetToPoint(lineEnd).X, y), Color.LightGray, TextFormatFlags.NoPadding)
                End If
                g.ResetClip()

                ' Margins.
                If LineNumberMarginVisible Then
                    Dim r As New Rectangle(IndicatorMarginWidth, y, LineNumberWidth, _lineHeight)
                    TextRenderer.DrawText(g, (line + 1).ToString(), LineNumberMarginFont, r, Color.Teal, TextFormatFlags.Right Or TextFormatFlags.NoPadding)
                End If
                If OutliningMarginWidth > 0 AndAlso _foldStarts.ContainsKey(line) Then
                    ' The box that collapses (-) or expands (+) the node starting here.
                    Dim bx As Integer = IndicatorMarginWidth + LineNumberWidth + 2, by As Integer = y + (_lineHeight - 9) \ 2
                    g.FillRectangle(Brushes.White, bx, by, 8, 8)
                    g.DrawRectangle(Pens.Gray, bx, by, 8, 8)
                    g.DrawLine(Pens.Black, bx + 2, by + 4, bx + 6, by + 4)
                    If Not _foldStarts(line).Expanded Then g.DrawLine(Pens.Black, bx + 4, by + 2, bx + 4, by + 6)
                End If
                If Not dl.SelectionMarginMarkColor.IsEmpty Then
                    Using b As New SolidBrush(dl.SelectionMarginMarkColor)
                        g.FillRectangle(b, IndicatorMarginWidth + LineNumberWidth + OutliningMarginWidth, y, 3, _lineHeight)
                    End Using
                End If
                If IndicatorMarginVisible Then
                    Dim bounds As New Rectangle(1, y, IndicatorMarginWidth - 2, _lineHeight)
                    Dim indicators As New List(Of Indicator)
                    indicators.AddRange(_document.LineIndicators.OnLine(line).Cast(Of Indicator)())
                    indicators.AddRange(spans.Where(Function(si) si.HasGlyph AndAlso si.LineIndex = line).Cast(Of Indicator)())
                    For Each ind As Indicator In indicators.OrderBy(Function(x) x.DisplayPriority)
                        If ind.HasGlyph Then
                            Try
                                ind.DrawGlyph(New PaintEventArgs(g, bounds), bounds)
                            Catch ex As Exception
                                Trace.WriteLine("Glyph not drawn: " & ex.Message)
                            End Try
                        End If
                    Next
                End If
            Next
            If IndicatorMarginVisible Then
                Using p As New Pen(Color.LightGray)
                    g.DrawLine(p, IndicatorMarginWidth - 1, 0, IndicatorMarginWidth - 1, TextAreaHeight)
                End Using
            End If
            ' Caret.
            If Focused AndAlso _caretVisible Then
                Dim cp As Point = OffsetToPoint(CaretOffset)
                If cp.X >= TextLeft Then
                    Using p As New Pen(ForeColor, 2)
                        g.DrawLine(p, cp.X, cp.Y + 1, cp.X, cp.Y + _lineHeight - 1)
                    End Using
                End If
            End If
            MyBase.OnPaint(e)
        End Sub

        Private Sub DrawRun(ByVal g As Graphics, ByVal t As TokenBase, ByVal s As Integer, ByVal en As Integer, ByVal y As Integer, ByVal selStart As Integer, ByVal selEnd As Integer, ByVal spans As List(Of SpanIndicator))
            Dim style As HighlightingStyle = _document.Language.GetTokenStyle(t)
            Dim fore As Color = ForeColor
            Dim back As Color = Color.Empty
            Dim fontStyle As FontStyle = FontStyle.Regular
            If style IsNot Nothing Then
                If Not style.ForeColor.IsEmpty Then fore = style.ForeColor
                back = style.BackColor
                If style.Bold = DefaultableBoolean.True Then fontStyle = fontStyle Or FontStyle.Bold
                If style.Italic = DefaultableBoolean.True Then fontStyle = fontStyle Or FontStyle.Italic
                If style.IsUnderlined Then fontStyle = fontStyle Or FontStyle.Underline
            End If
            For Each si As SpanIndicator In spans
                If si.TextRange.FirstOffset <= s AndAlso si.TextRange.LastOffset >= en Then
                    Dim r As HighlightingStyleResolver = si.Resolve()
                    If Not r.ForeColor.IsEmpty Then fore = r.ForeColor
                End If
            Next
            If s >= selStart AndAlso en <= selEnd AndAlso selEnd > selStart AndAlso Focused Then fore = SystemColors.HighlightText
            Dim p As Point = OffsetToPoint(s)
            Dim p2 As Point = OffsetToPoint(en)
            If Not back.IsEmpty Then
                Using b As New SolidBrush(back)
                    g.FillRectangle(b, p.X, y, p2.X - p.X, _lineHeight)
                End Using
            End If
            Dim f As Font = Font
            If fontStyle <> FontStyle.Regular Then f = New Font(Font, fontStyle)
            ' Draw piece by piece so tabs land on the tab columns.
            Dim text As String = _document.GetSubstring(s, en - s)
            Dim pos As Integer = s
            For Each piece As String In System.Text.RegularExpressions.Regex.Split(text, "(\t)")
                If piece.Length = 0 Then Continue For
                Dim px As Point = OffsetToPoint(pos)
                If piece = vbTab Then
                    If WhitespaceTabsVisible Then TextRenderer.DrawText(g, "»", f, New Point(px.X, y), Color.LightGray, TextFormatFlags.NoPadding)
                Else
                    TextRenderer.DrawText(g, piece, f, New Point(px.X, y), fore, TextFormatFlags.NoPadding Or TextFormatFlags.NoPrefix)
                End If
                pos += piece.Length
            Next
            If f IsNot Font Then f.Dispose()
        End Sub

        Private Sub Blink_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _blink.Tick
            _caretVisible = Not _caretVisible
            Dim cp As Point = OffsetToPoint(CaretOffset)
            Invalidate(New Rectangle(cp.X - 2, cp.Y, 4, _lineHeight))
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            _blink.Interval = Math.Max(100, _caret.BlinkInterval)
            _blink.Start()
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            _blink.Stop()
            Invalidate()
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            UpdateScrollBars()
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            MeasureFont()
        End Sub

#End Region

#Region "Keyboard"

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Tab, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown, Keys.Enter, Keys.Escape
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>Typed characters are the editor's, not mnemonics of the form's buttons.</summary>
        Protected Overrides Function IsInputChar(ByVal charCode As Char) As Boolean
            Return True
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim shift As Boolean = e.Shift
            Dim ctrl As Boolean = e.Control
            Dim ml As IntelliPromptMemberList = _intelliPrompt.MemberList
            Dim handled As Boolean = True
            Dim keepColumn As Boolean = False
            Select Case e.KeyCode
                Case Keys.Escape
                    If ml.Visible Then
                        ml.Abort()
                    ElseIf _intelliPrompt.ParameterInfo.Visible Then
                        _intelliPrompt.ParameterInfo.Hide()
                    ElseIf _intelliPrompt.QuickInfo.Visible Then
                        _intelliPrompt.QuickInfo.Hide()
                    ElseIf _intelliPrompt.CodeSnippets.IsActive Then
                        _intelliPrompt.CodeSnippets.Cancel()
                    Else
                        handled = False
                    End If
                Case Keys.Up, Keys.Down
                    If ml.Visible AndAlso Not ctrl Then
                        ml.MoveSelection(If(e.KeyCode = Keys.Up, -1, 1))
                    ElseIf _intelliPrompt.ParameterInfo.Visible AndAlso _intelliPrompt.ParameterInfo.ArrowKeySelectionEnabled AndAlso _intelliPrompt.ParameterInfo.Info.Count > 1 Then
                        _intelliPrompt.ParameterInfo.SelectedIndex += If(e.KeyCode = Keys.Up, -1, 1)
                    ElseIf ctrl Then
                        ScrollRows(If(e.KeyCode = Keys.Up, -1, 1))
                    Else
                        MoveLines(If(e.KeyCode = Keys.Up, -1, 1), shift)
                        keepColumn = True
                    End If
                Case Keys.PageUp, Keys.PageDown
                    If ml.Visible Then
                        ml.MoveSelection(If(e.KeyCode = Keys.PageUp, -8, 8))
                    Else
                        Dim n As Integer = VisibleLineCount - 1
                        ScrollRows(If(e.KeyCode = Keys.PageUp, -n, n))
                        MoveLines(If(e.KeyCode = Keys.PageUp, -n, n), shift)
                        keepColumn = True
                    End If
                Case Keys.Left
                    If _view.Selection.Length > 0 AndAlso Not shift Then
                        SetCaret(_view.Selection.StartOffset, False)
                    Else
                        SetCaret(If(ctrl, PreviousWordOffset(CaretOffset), CaretOffset - 1), shift)
                    End If
                    If ml.Visible AndAlso CaretOffset < ml.TextRange.StartOffset Then ml.Abort()
                Case Keys.Right
                    If _view.Selection.Length > 0 AndAlso Not shift Then
                        SetCaret(_view.Selection.EndOffset, False)
                    Else
                        SetCaret(If(ctrl, NextWordOffset(CaretOffset), CaretOffset + 1), shift)
                    End If
                Case Keys.Home
                    If ctrl Then
                        SetCaret(0, shift)
                    Else
                        Dim dl As DocumentLine = _view.CurrentDocumentLine
                        Dim first As Integer = dl.StartOffset + (dl.Text.Length - dl.Text.TrimStart(" "c, ControlChars.Tab).Length)
                        SetCaret(If(CaretOffset = first, dl.StartOffset, first), shift)
                    End If
                Case Keys.End
                    SetCaret(If(ctrl, _document.Length, _view.CurrentDocumentLine.EndOffset), shift)
                Case Keys.Enter
                    If ml.Visible AndAlso ml.SelectedItem IsNot Nothing Then
                        ml.Complete()
                    ElseIf _document.ReadOnly Then
                        handled = True
                    Else
                        ' A list with no item selected closes unused: the Enter breaks the line.
                        ml.Abort()
                        If _intelliPrompt.CodeSnippets.IsActive Then _intelliPrompt.CodeSnippets.Cancel()
                        If Not RaiseTyping(ControlChars.Lf, e.KeyData) Then
                            _view.InsertLineBreak()
                            RaiseEvent KeyTyped(Me, New KeyTypedEventArgs(ControlChars.Lf, e.KeyData))
                        End If
                    End If
                Case Keys.Tab
                    If ctrl Then
                        handled = False
                    ElseIf ml.Visible Then
                        ml.Complete()
                    ElseIf _document.ReadOnly Then
                        handled = True
                    ElseIf _intelliPrompt.CodeSnippets.IsActive Then
                        _intelliPrompt.CodeSnippets.MoveToNextField()
                    ElseIf shift Then
                        _view.Outdent()
                    Else
                        If Not RaiseTyping(ControlChars.Tab, e.KeyData) Then
                            _view.Indent()
                            RaiseEvent KeyTyped(Me, New KeyTypedEventArgs(ControlChars.Tab, e.KeyData))
                        End If
                    End If
                Case Keys.Back
                    If _document.ReadOnly Then Return
                    If ctrl AndAlso _view.Selection.Length = 0 Then SetCaret(PreviousWordOffset(CaretOffset), True)
                    _view.Backspace()
                    If ml.Visible Then
                        If CaretOffset < ml.TextRange.StartOffset Then ml.Abort() Else ml.SelectMatch()
                    End If
                Case Keys.Delete
                    If _document.ReadOnly Then Return
                    If shift Then
                        _view.CutToClipboard()
                    Else
                        _view.Delete()
                    End If
                Case Keys.Insert
                    If ctrl Then
                        _view.CopyToClipboard()
                    ElseIf shift Then
                        _view.PasteFromClipboard()
                    Else
                        handled = False
                    End If
                Case Keys.A
                    If ctrl Then _view.Selection.SelectAll() Else handled = False
                Case Keys.C
                    If ctrl Then _view.CopyToClipboard() Else handled = False
                Case Keys.X
                    If ctrl Then _view.CutToClipboard() Else handled = False
                Case Keys.V
                    If ctrl Then _view.PasteFromClipboard() Else handled = False
                Case Keys.Z
                    If ctrl Then Undo() Else handled = False
                Case Keys.Y
                    If ctrl Then Redo() Else handled = False
                Case Else
                    handled = False
            End Select
            If Not keepColumn Then _desiredColumn = -1
            If handled Then
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End Sub

        Private Sub MoveLines(ByVal delta As Integer, ByVal extend As Boolean)
            Dim p As DocumentPosition = _caret.DocumentPosition
            If _desiredColumn < 0 Then _desiredColumn = ColumnOf(p.Line, p.Character)
            Dim line As Integer = LineAtRow(RowOf(p.Line) + delta)
            Dim col As Integer = _desiredColumn
            SetCaret(_document.Lines(line).StartOffset + CharacterAtColumn(line, col), extend)
            _desiredColumn = col
        End Sub

        ''' <summary>Raises KeyTyping; returns True when a handler cancelled the key.</summary>
        Private Function RaiseTyping(ByVal c As Char, ByVal keyData As Keys) As Boolean
            Dim e As New KeyTypingEventArgs(c, keyData)
            RaiseEvent KeyTyping(Me, e)
            Return e.Cancel
        End Function

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled Then Return
            Dim c As Char = e.KeyChar
            If Char.IsControl(c) Then Return
            e.Handled = True
            If _document.ReadOnly Then Return
            Dim ml As IntelliPromptMemberList = _intelliPrompt.MemberList
            If ml.Visible AndAlso Not ml.IsAllowed(c) Then
                ' A Space is typed: the partly typed word it ends ($v = 1) is the user's, not the entry it matches.
                If c = "("c OrElse c = "."c OrElse c = ";"c Then
                    ml.Complete()
                Else
                    ml.Abort()
                End If
            End If
            Dim keyData As Keys = Control.ModifierKeys
            If RaiseTyping(c, keyData) Then Return
            _view.ReplaceSelectedText(DocumentModificationType.Typing, c.ToString())
            RaiseEvent KeyTyped(Me, New KeyTypedEventArgs(c, keyData))
            If ml.Visible Then ml.SelectMatch()
            ' Triggers of the language fire for their character in their lexical states.
            For Each t As Trigger In _document.Language.Triggers
                Dim kt As KeyPressTrigger = TryCast(t, KeyPressTrigger)
                If kt Is Nothing OrElse Not kt.Matches(c) Then Continue For
                ' The state of the character just typed decides.
                Dim tok As TokenBase = _document.Tokens.GetTokenAtOffset(Math.Max(0, CaretOffset - 1))
                If kt.IsValidIn(If(tok Is Nothing, Nothing, tok.LexicalState)) Then
                    RaiseEvent TriggerActivated(Me, New TriggerEventArgs(t))
                End If
            Next
        End Sub

        Public Sub Undo()
            If _document.UndoRedo.Undo() Then SetCaret(_document.UndoRedo.LastOffset, False)
        End Sub

        Public Sub Redo()
            If _document.UndoRedo.Redo() Then SetCaret(_document.UndoRedo.LastOffset, False)
        End Sub

#End Region

#Region "Mouse"

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Focus()
            Dim hit As SyntaxEditorHitTestResult = HitTest(e.Location)
            Dim args As New EditorViewMouseEventArgs(e, hit)
            RaiseEvent ViewMouseDown(Me, args)
            MyBase.OnMouseDown(e)
            If args.Cancel Then Return
            _intelliPrompt.MemberList.Abort()
            If e.Button = MouseButtons.Left Then
                If hit.Target = SyntaxEditorHitTestTarget.OutliningIndicator Then
                    ToggleFold(hit.DocumentLine.Index)
                ElseIf hit.Target = SyntaxEditorHitTestTarget.IndicatorMargin OrElse hit.Target = SyntaxEditorHitTestTarget.LineNumberMargin Then
                    If hit.DocumentLine IsNot Nothing Then SetSelection(hit.DocumentLine.StartOffset, Math.Min(_document.Length, hit.DocumentLine.EndOffset + 1))
                ElseIf e.Clicks >= 2 Then
                    Dim r As TextRange = _document.GetWordTextRange(hit.Offset)
                    SetSelection(r.StartOffset, r.EndOffset)
                Else
                    SetCaret(hit.Offset, (Control.ModifierKeys And Keys.Shift) = Keys.Shift)
                    _mouseSelecting = True
                End If
            ElseIf e.Button = MouseButtons.Right Then
                If Not (hit.Offset >= _view.Selection.StartOffset AndAlso hit.Offset <= _view.Selection.EndOffset AndAlso _view.Selection.Length > 0) Then SetCaret(hit.Offset, False)
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _mouseSelecting AndAlso e.Button = MouseButtons.Left Then
                SetCaret(PointToOffset(e.Location), True)
                Return
            End If
            Dim hit As SyntaxEditorHitTestResult = HitTest(e.Location)
            Cursor = If(hit.Target = SyntaxEditorHitTestTarget.Text AndAlso hit.Token IsNot Nothing AndAlso _document.Language.GetTokenStyle(hit.Token) IsNot Nothing AndAlso _document.Language.GetTokenStyle(hit.Token).Cursor IsNot Nothing, _document.Language.GetTokenStyle(hit.Token).Cursor, If(hit.Target = SyntaxEditorHitTestTarget.Text, Cursors.IBeam, Cursors.Arrow))
            If hit.Token IsNot _hoverToken Then
                If _hoverToken IsNot Nothing Then RaiseEvent TokenMouseLeave(Me, New EditorViewMouseEventArgs(e, New SyntaxEditorHitTestResult(hit.Target, hit.Offset, _hoverToken, hit.DocumentLine)))
                _hoverToken = hit.Token
                If _hoverToken IsNot Nothing Then RaiseEvent TokenMouseEnter(Me, New EditorViewMouseEventArgs(e, hit))
                ResetMouseEventArgs()
                _tip.Hide(Me)
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            _mouseSelecting = False
            If e.Button = MouseButtons.Right AndAlso DefaultContextMenuEnabled AndAlso ContextMenuStrip Is Nothing Then ShowDefaultContextMenu(e.Location)
        End Sub

        Protected Overrides Sub OnMouseHover(ByVal e As EventArgs)
            MyBase.OnMouseHover(e)
            Dim pt As Point = PointToClient(Control.MousePosition)
            Dim args As New EditorViewMouseEventArgs(New MouseEventArgs(MouseButtons.None, 0, pt.X, pt.Y, 0), HitTest(pt))
            RaiseEvent ViewMouseHover(Me, args)
            If Not String.IsNullOrEmpty(args.ToolTipText) Then
                _tip.Show(IntelliPrompt.MarkupToPlainText(args.ToolTipText), Me, pt.X, pt.Y + _lineHeight + 4, 8000)
            End If
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            ScrollRows(-Math.Sign(e.Delta) * 3)
        End Sub

        Private Sub ShowDefaultContextMenu(ByVal location As Point)
            Dim menu As New ContextMenuStrip()
            menu.Items.Add("Undo", Nothing, Sub() Undo()).Enabled = _document.UndoRedo.CanUndo
            menu.Items.Add("Redo", Nothing, Sub() Redo()).Enabled = _document.UndoRedo.CanRedo
            menu.Items.Add(New ToolStripSeparator())
            menu.Items.Add("Cut", Nothing, Sub() _view.CutToClipboard()).Enabled = _view.Selection.Length > 0 AndAlso Not _document.ReadOnly
            menu.Items.Add("Copy", Nothing, Sub() _view.CopyToClipboard()).Enabled = _view.Selection.Length > 0
            menu.Items.Add("Paste", Nothing, Sub() _view.PasteFromClipboard()).Enabled = _view.CanPaste
            menu.Items.Add(New ToolStripSeparator())
            menu.Items.Add("Select All", Nothing, Sub() _view.Selection.SelectAll())
            menu.Show(Me, location)
        End Sub

        Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
            MyBase.OnDragOver(e)
            If e.Data.GetDataPresent(DataFormats.Text) Then
                Dim args As New PasteDragDropEventArgs(e.Data, CStr(e.Data.GetData(DataFormats.Text)), e, PasteDragDropSource.DragOver)
                e.Effect = DragDropEffects.Copy
                RaiseEvent PasteDragDrop(Me, args)
            End If
        End Sub

        Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
            MyBase.OnDragDrop(e)
            Dim text As String = If(e.Data.GetDataPresent(DataFormats.Text), CStr(e.Data.GetData(DataFormats.Text)), Nothing)
            Dim args As New PasteDragDropEventArgs(e.Data, text, e, PasteDragDropSource.DragDrop)
            RaiseEvent PasteDragDrop(Me, args)
            If Not String.IsNullOrEmpty(args.Text) AndAlso Not _document.ReadOnly Then
                SetCaret(PointToOffset(PointToClient(New Point(e.X, e.Y))), False)
                _view.ReplaceSelectedText(DocumentModificationType.Paste, args.Text)
            End If
        End Sub

#End Region

#Region "Commands"

        ''' <summary>Asks for a line number and moves the caret there.</summary>
        Public Sub ShowGoToLineForm(ByVal owner As IWin32Window)
            ' The owner is ignored, and the question is asked with a plain InputBox. The library
            ' shows its own go-to-line form owned by the given window.
            ShowGoToLineForm()
        End Sub

        Public Sub ShowGoToLineForm()
            Dim answer As String = Microsoft.VisualBasic.Interaction.InputBox("Line number (1 - " & _document.Lines.Count & "):", "Go To Line", (Caret.DocumentPosition.Line + 1).ToString())
            Dim n As Integer
            If Integer.TryParse(answer, n) Then _view.GoToLine(n - 1)
        End Sub

        Private _printLine As Integer

        Private Function CreatePrintDocument() As PrintDocument
            Dim pd As New PrintDocument()
            pd.DocumentName = If(PrintSettings.DocumentTitle, _document.Filename)
            AddHandler pd.BeginPrint, Sub() _printLine = 0
            AddHandler pd.PrintPage, AddressOf PrintPage
            Return pd
        End Function

        ''' <summary>
        ''' Lines are drawn one per row with tabs turned into TabSize spaces, so text past the right
        ''' margin is cut off. Only DocumentTitle, Font and LineNumberMarginVisible of PrintSettings
        ''' have any effect here. The library also honors the word wrap, whitespace and outlining
        ''' print settings.
        ''' </summary>
        Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Dim f As Font = If(PrintSettings.Font, Font)
            Dim h As Single = f.GetHeight(e.Graphics)
            Dim y As Single = e.MarginBounds.Top
            While _printLine < _document.Lines.Count AndAlso y + h <= e.MarginBounds.Bottom
                Dim text As String = _document.Lines(_printLine).Text.Replace(vbTab, New String(" "c, _document.TabSize))
                If PrintSettings.LineNumberMarginVisible Then text = (_printLine + 1).ToString().PadLeft(5) & "  " & text
                e.Graphics.DrawString(text, f, Brushes.Black, e.MarginBounds.Left, y)
                y += h
                _printLine += 1
            End While
            e.HasMorePages = _printLine < _document.Lines.Count
        End Sub

        Public Sub Print(ByVal showDialog As Boolean)
            Print(showDialog, False)
        End Sub

        ''' <summary>
        ''' allowSelection only enables the Selection choice in the dialog. The whole document is
        ''' printed whatever the user picks, whereas the library prints just the selected text when
        ''' that choice is made.
        ''' </summary>
        Public Sub Print(ByVal showDialog As Boolean, ByVal allowSelection As Boolean)
            Using pd As PrintDocument = CreatePrintDocument()
                If showDialog Then
                    Using dlg As New PrintDialog()
                        dlg.Document = pd
                        dlg.AllowSelection = allowSelection
                        If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                    End Using
                End If
                pd.Print()
            End Using
        End Sub

        Public Sub PrintPreview()
            Using pd As PrintDocument = CreatePrintDocument()
                Using dlg As New PrintPreviewDialog()
                    dlg.Document = pd
                    dlg.ShowDialog(Me)
                End Using
            End Using
        End Sub

#End Region

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                _blink.Dispose()
                _tip.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
