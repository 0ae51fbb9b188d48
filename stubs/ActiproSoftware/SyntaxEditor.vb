' Stand-in for the ActiproSoftware editor library: the SyntaxEditor control (a drawn, monospaced code editor).
Imports System.ComponentModel
Imports System.Drawing.Printing

Namespace ActiproSoftware.SyntaxEditor

    Public Class SyntaxEditorHitTestResult
        Public Sub New(ByVal target As SyntaxEditorHitTestTarget, ByVal offset As Integer, ByVal token As TokenBase, ByVal line As DocumentLine)
            Me.Target = target
            Me.Offset = offset
            Me.Token = token
            Me.DocumentLine = line
            Me.DisplayLine = New DisplayLine(If(line Is Nothing, -1, line.Index))
        End Sub

        Public ReadOnly Property Target As SyntaxEditorHitTestTarget
        Public ReadOnly Property Offset As Integer
        Public ReadOnly Property Token As TokenBase
        Public ReadOnly Property DocumentLine As DocumentLine
        Public ReadOnly Property DisplayLine As DisplayLine
    End Class

    ''' <summary>A line as shown; without word wrap each document line is one display line.</summary>
    Public Class DisplayLine
        Public Sub New(ByVal index As Integer)
            Me.Index = index
        End Sub

        Public ReadOnly Property Index As Integer

        ''' <summary>
        ''' Always True here, because this stub never wraps lines and so each document line is one
        ''' display line. In the library, with word wrap on, the later display lines of a wrapped
        ''' document line give False.
        ''' </summary>
        Public ReadOnly Property IsFirstForDocumentLine() As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public Class EditorViewMouseEventArgs
        Inherits MouseEventArgs

        Public Sub New(ByVal e As MouseEventArgs, ByVal hitTestResult As SyntaxEditorHitTestResult)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            Me.HitTestResult = hitTestResult
        End Sub

        Public ReadOnly Property HitTestResult As SyntaxEditorHitTestResult
        ''' <summary>Set by a ViewMouseHover handler to show a tip.</summary>
        Public Property ToolTipText As String
        Public Property Cancel As Boolean
    End Class

    ''' <summary>The caret of an editor.</summary>
    Public Class Caret
        Private _editor As SyntaxEditor

        Friend Sub New(ByVal editor As SyntaxEditor)
            _editor = editor
        End Sub

        Public Property Offset() As Integer
            Get
                Return _editor.CaretOffset
            End Get
            Set(ByVal value As Integer)
                _editor.SetCaret(value, False)
            End Set
        End Property

        Public Property DocumentPosition() As DocumentPosition
            Get
                Return _editor.Document.OffsetToPosition(_editor.CaretOffset)
            End Get
            Set(ByVal value As DocumentPosition)
                Offset = _editor.Document.PositionToOffset(value)
            End Set
        End Property

        Public Property DisplayDocumentPosition() As DocumentPosition
            Get
                Return DocumentPosition
            End Get
            Set(ByVal value As DocumentPosition)
                DocumentPosition = value
            End Set
        End Property

        Public Property DisplayPosition() As DocumentPosition
            Get
                Return DocumentPosition
            End Get
            Set(ByVal value As DocumentPosition)
                DocumentPosition = value
            End Set
        End Property

        ''' <summary>The column with tabs expanded.</summary>
        Public ReadOnly Property DisplayCharacterColumn() As Integer
            Get
                Dim p As DocumentPosition = DocumentPosition
                Return _editor.ColumnOf(p.Line, p.Character)
            End Get
        End Property

        Public ReadOnly Property CharacterColumn() As Integer
            Get
                Return DisplayCharacterColumn
            End Get
        End Property

        Public Property BlinkInterval As Integer = 500
    End Class

    ''' <summary>The selection of an editor: from an anchor offset to the caret.</summary>
    Public Class Selection
        Private _editor As SyntaxEditor

        Friend Sub New(ByVal editor As SyntaxEditor)
            _editor = editor
        End Sub

        ''' <summary>
        ''' The mode is only stored: every selection here still runs as one continuous stream from
        ''' anchor to caret. The library's block mode selects a rectangle of columns instead.
        ''' </summary>
        Public Property Mode As SelectionModes = SelectionModes.ContinuousStream

        ''' <summary>The selection start; setting it collapses the selection there.</summary>
        Public Property StartOffset() As Integer
            Get
                Return Math.Min(_editor.AnchorOffset, _editor.CaretOffset)
            End Get
            Set(ByVal value As Integer)
                _editor.SetSelection(value, value)
            End Set
        End Property

        ''' <summary>The selection end; setting it selects from the start to the value.</summary>
        Public Property EndOffset() As Integer
            Get
                Return Math.Max(_editor.AnchorOffset, _editor.CaretOffset)
            End Get
            Set(ByVal value As Integer)
                _editor.SetSelection(StartOffset, value)
            End Set
        End Property

        Public ReadOnly Property Length() As Integer
            Get
                Return EndOffset - StartOffset
            End Get
        End Property

        Public ReadOnly Property TextRange() As TextRange
            Get
                Return New TextRange(_editor.AnchorOffset, _editor.CaretOffset)
            End Get
        End Property

        Public ReadOnly Property StartDocumentPosition() As DocumentPosition
            Get
                Return _editor.Document.OffsetToPosition(StartOffset)
            End Get
        End Property

        Public ReadOnly Property EndDocumentPosition() As DocumentPosition
            Get
                Return _editor.Document.OffsetToPosition(EndOffset)
            End Get
        End Property

        Public ReadOnly Property FirstDocumentPosition() As DocumentPosition
            Get
                Return StartDocumentPosition
            End Get
        End Property

        Public ReadOnly Property LastDocumentPosition() As DocumentPosition
            Get
                Return EndDocumentPosition
            End Get
        End Property

        Public ReadOnly Property StartEditPosition() As DocumentPosition
            Get
                Return _editor.Document.OffsetToPosition(_editor.AnchorOffset)
            End Get
        End Property

        Public ReadOnly Property EndEditPosition() As DocumentPosition
            Get
                Return _editor.Document.OffsetToPosition(_editor.CaretOffset)
            End Get
        End Property

        Public Sub Collapse()
            _editor.SetCaret(_editor.CaretOffset, False)
        End Sub

        Public Sub SelectRange(ByVal offset As Integer, ByVal length As Integer)
            _editor.SetSelection(offset, offset + length)
        End Sub

        Public Sub SelectRange(ByVal range As TextRange)
            _editor.SetSelection(range.StartOffset, range.EndOffset)
        End Sub

        Public Sub SelectAll()
            _editor.SetSelection(0, _editor.Document.Length)
        End Sub

        Public Sub SelectWord()
            Dim r As TextRange = _editor.Document.GetWordTextRange(_editor.CaretOffset)
            _editor.SetSelection(r.StartOffset, r.EndOffset)
        End Sub

        ''' <summary>Extends the selection back to the start of the previous word.</summary>
        Public Sub SelectBlockToPreviousWord()
            _editor.SetSelection(_editor.AnchorOffset, _editor.PreviousWordOffset(_editor.CaretOffset), True)
        End Sub

        Public Sub MoveToDocumentStart()
            _editor.SetCaret(0, False)
        End Sub
    End Class

    ''' <summary>Find and replace within one view.</summary>
    Public Class EditorViewFindReplace
        Private _view As EditorView

        Friend Sub New(ByVal view As EditorView)
            _view = view
        End Sub

        ''' <summary>Finds the next match after the selection and selects it.</summary>
        Public Function Find(ByVal options As FindReplaceOptions) As FindReplaceResultSet
            Dim ed As SyntaxEditor = _view.Editor
            Dim start As Integer = If(options.SearchUp, ed.SelectedView.Selection.StartOffset, ed.SelectedView.Selection.EndOffset)
            Dim r As FindReplaceResult = FindReplaceEngine.FindNext(ed.Document, options, start, ed.SelectedView.Selection.TextRange)
            Dim rs As New FindReplaceResultSet()
            If r IsNot Nothing Then
                rs.Add(r)
                ed.SetSelection(r.StartOffset, r.EndOffset)
                ed.ScrollToCaret()
            End If
            Return rs
        End Function

        ''' <summary>Replaces the selection when it is a match, then finds the next one.</summary>
        Public Function Replace(ByVal options As FindReplaceOptions) As FindReplaceResultSet
            Dim ed As SyntaxEditor = _view.Editor
            Dim sel As TextRange = New TextRange(ed.SelectedView.Selection.StartOffset, ed.SelectedView.Selection.EndOffset)
            Dim rs As New FindReplaceResultSet()
            If sel.Length > 0 Then
                Dim m As FindReplaceResult = FindReplaceEngine.FindNext(ed.Document, options, sel.StartOffset, New TextRange(sel.StartOffset, sel.StartOffset))
                If m IsNot Nothing AndAlso m.StartOffset = sel.StartOffset AndAlso m.EndOffset = sel.EndOffset Then
                    Dim text As String = FindReplaceEngine.ReplacementFor(ed.Document, options, m)
                    ed.Document.ReplaceText(DocumentModificationType.Replace, New TextRange(m.StartOffset, m.EndOffset), text)
                    ed.SetCaret(m.StartOffset + text.Length, False)
                    rs.Add(m)
                    rs.ReplaceOccurred = True
                End If
            End If
            Dim nextResult As FindReplaceResultSet = Find(options)
            For Each r As FindReplaceResult In nextResult
                rs.Add(r)
            Next
            Return rs
        End Function

        Public Function ReplaceAll(ByVal options As FindReplaceOptions) As FindReplaceResultSet
            Dim ed As SyntaxEditor = _view.Editor
            Dim range As New TextRange(0, ed.Document.Length)
            If options.SearchInSelection AndAlso ed.SelectedView.Selection.Length > 0 Then range = New TextRange(ed.SelectedView.Selection.StartOffset, ed.SelectedView.Selection.EndOffset)
            Return FindReplaceEngine.ReplaceAll(ed.Document, options, range)
        End Function
    End Class

    ''' <summary>The view of an editor: selection, caret line and editing commands.</summary>
    Public Class EditorView
        Private _editor As SyntaxEditor
        Private _selection As Selection
        Private _findReplace As EditorViewFindReplace

        Friend Sub New(ByVal editor As SyntaxEditor)
            _editor = editor
            _selection = New Selection(editor)
            _findReplace = New EditorViewFindReplace(Me)
        End Sub

        Friend ReadOnly Property Editor() As SyntaxEditor
            Get
                Return _editor
            End Get
        End Property

        Public ReadOnly Property SyntaxEditor() As SyntaxEditor
            Get
                Return _editor
            End Get
        End Property

        Public ReadOnly Property Selection() As Selection
            Get
                Return _selection
            End Get
        End Property

        Public ReadOnly Property FindReplace() As EditorViewFindReplace
            Get
                Return _findReplace
            End Get
        End Property

        Public Property SelectedText() As String
            Get
                Return _editor.Document.GetSubstring(_selection.StartOffset, _selection.Length)
            End Get
            Set(ByVal value As String)
                ReplaceSelectedText(DocumentModificationType.Replace, value)
            End Set
        End Property

        Public ReadOnly Property CurrentDocumentLine() As DocumentLine
            Get
                Return _editor.Document.Lines(_editor.Caret.DocumentPosition.Line)
            End Get
        End Property

        Public ReadOnly Property CurrentDisplayLine() As DisplayLine
            Get
                Return New DisplayLine(_editor.Caret.DocumentPosition.Line)
            End Get
        End Property

        Public Property FirstVisibleDisplayLineIndex() As Integer
            Get
                Return _editor.FirstVisibleLine
            End Get
            Set(ByVal value As Integer)
                _editor.FirstVisibleLine = value
            End Set
        End Property

        Public ReadOnly Property VisibleDisplayLineCount() As Integer
            Get
                Return _editor.VisibleLineCount
            End Get
        End Property

        ''' <summary>The token that holds the caret offset (the document end token at the end).</summary>
        Public Function GetCurrentToken() As TokenBase
            Dim tokens As TokenCollection = _editor.Document.Tokens
            If tokens.Count = 0 Then Return Nothing
            Return tokens(tokens.IndexOf(_editor.CaretOffset))
        End Function

        Public Function GetCurrentWordText() As String
            Return _editor.Document.GetWordText(_editor.CaretOffset)
        End Function

        Public Function ReplaceSelectedText(ByVal type As DocumentModificationType, ByVal text As String) As Boolean
            Dim s As Integer = _selection.StartOffset
            text = Document.Normalize(text)
            If Not _editor.Document.ReplaceText(type, New TextRange(s, _selection.EndOffset), text) Then Return False
            _editor.SetCaret(s + text.Length, False)
            Return True
        End Function

        Public Function ReplaceSelectedText(ByVal type As DocumentModificationType, ByVal text As String, ByVal selectText As Boolean) As Boolean
            Dim s As Integer = _selection.StartOffset
            If Not ReplaceSelectedText(type, text) Then Return False
            If selectText Then _editor.SetSelection(s, s + Document.Normalize(text).Length)
            Return True
        End Function

        Public Sub InsertText(ByVal text As String)
            ReplaceSelectedText(DocumentModificationType.Insert, text)
        End Sub

        Public Sub InsertText(ByVal text As String, ByVal selectText As Boolean)
            ReplaceSelectedText(DocumentModificationType.Insert, text, selectText)
        End Sub

        ''' <summary>Inserts a line break and repeats the indentation of the current line.</summary>
        Public Sub InsertLineBreak()
            Dim line As String = CurrentDocumentLine.Text
            Dim indent As String = line.Substring(0, line.Length - line.TrimStart(" "c, ControlChars.Tab).Length)
            Dim col As Integer = _editor.Caret.DocumentPosition.Character
            If indent.Length > col Then indent = indent.Substring(0, col)
            ReplaceSelectedText(DocumentModificationType.Typing, vbLf & indent)
        End Sub

        Public Sub Backspace()
            If _selection.Length > 0 Then
                ReplaceSelectedText(DocumentModificationType.Delete, "")
            ElseIf _editor.CaretOffset > 0 Then
                Dim c As Integer = _editor.CaretOffset
                _editor.Document.ReplaceText(DocumentModificationType.Delete, New TextRange(c - 1, c), "")
                _editor.SetCaret(c - 1, False)
            End If
        End Sub

        Public Sub Delete()
            If _selection.Length > 0 Then
                ReplaceSelectedText(DocumentModificationType.Delete, "")
            ElseIf _editor.CaretOffset < _editor.Document.Length Then
                Dim c As Integer = _editor.CaretOffset
                _editor.Document.ReplaceText(DocumentModificationType.Delete, New TextRange(c, c + 1), "")
                _editor.SetCaret(c, False)
            End If
        End Sub

        Public Sub EnsureVisible(ByVal offset As Integer)
            _editor.Document.Outlining.EnsureVisible(offset)
            _editor.ScrollToOffset(offset)
        End Sub

        ''' <summary>Shows the offset; with centerLine it is moved to the middle of the view.</summary>
        Public Sub EnsureVisible(ByVal offset As Integer, ByVal centerLine As Boolean)
            EnsureVisible(offset)
            If centerLine Then _editor.FirstVisibleLine = _editor.Document.OffsetToPosition(offset).Line - _editor.VisibleLineCount \ 2
        End Sub

        Public Sub EnsureVisible(ByVal position As DocumentPosition)
            EnsureVisible(_editor.Document.PositionToOffset(position))
        End Sub

        Public Sub ScrollToCaret()
            _editor.ScrollToCaret()
        End Sub

        Public Sub GoToLine(ByVal lineIndex As Integer)
            GoToLine(lineIndex, 0)
        End Sub

        Public Sub GoToLine(ByVal lineIndex As Integer, ByVal scrollLines As Integer)
            lineIndex = Math.Max(0, Math.Min(lineIndex, _editor.Document.Lines.Count - 1))
            _editor.SetCaret(_editor.Document.Lines(lineIndex).StartOffset, False)
            _editor.FirstVisibleLine = Math.Max(0, lineIndex - scrollLines)
            _editor.ScrollToCaret()
        End Sub

        Public Sub SelectToDocumentPosition(ByVal position As DocumentPosition)
            _editor.SetSelection(_editor.AnchorOffset, _editor.Document.PositionToOffset(position), True)
        End Sub

        ''' <summary>The bounds of the character at the offset, in client coordinates.</summary>
        Public Function GetCharacterBounds(ByVal offset As Integer) As Rectangle
            Dim p As Point = _editor.OffsetToPoint(offset)
            Return New Rectangle(p.X, p.Y, _editor.CharWidth, _editor.LineHeight)
        End Function

        Public Function LocationToOffset(ByVal location As Point) As Integer
            Return _editor.PointToOffset(location)
        End Function

        ''' <summary>
        ''' The algorithm argument is ignored here, so this gives the same offset as the
        ''' one-argument overload. The library uses the algorithm to choose how a point between or
        ''' past characters maps to an offset.
        ''' </summary>
        Public Function LocationToOffset(ByVal location As Point, ByVal algorithm As LocationToPositionAlgorithm) As Integer
            Return _editor.PointToOffset(location)
        End Function

        ''' <summary>Runs an action for each selected line (or the caret line).</summary>
        Private Sub ForSelectedLines(ByVal type As DocumentModificationType, ByVal change As Func(Of String, String))
            Dim doc As Document = _editor.Document
            Dim first As Integer = doc.OffsetToPosition(_selection.StartOffset).Line
            Dim lastPos As DocumentPosition = doc.OffsetToPosition(_selection.EndOffset)
            Dim last As Integer = lastPos.Line
            If last > first AndAlso lastPos.Character = 0 Then last -= 1
            Dim s As Integer = doc.Lines(first).StartOffset
            Dim e As Integer = doc.Lines(last).EndOffset
            Dim lines() As String = doc.GetSubstring(s, e - s).Split(ControlChars.Lf)
            For i As Integer = 0 To lines.Length - 1
                lines(i) = change(lines(i))
            Next
            Dim text As String = String.Join(vbLf, lines)
            doc.ReplaceText(type, New TextRange(s, e), text)
            If _selection.Length > 0 OrElse first <> last Then
                _editor.SetSelection(s, s + text.Length)
            End If
        End Sub

        Public Sub Indent()
            If _selection.Length = 0 Then
                ReplaceSelectedText(DocumentModificationType.Indent, vbTab)
            Else
                ForSelectedLines(DocumentModificationType.Indent, Function(l) If(l.Length > 0, vbTab & l, l))
            End If
        End Sub

        Public Sub Outdent()
            Dim size As Integer = _editor.Document.TabSize
            ForSelectedLines(DocumentModificationType.Outdent, Function(l)
                                                                  If l.StartsWith(vbTab) Then Return l.Substring(1)
                                                                  Dim n As Integer = 0
                                                                  While n < size AndAlso n < l.Length AndAlso l.Chars(n) = " "c
                                                                      n += 1
                                                                  End While
                                                                  Return l.Substring(n)
                                                              End Function)
        End Sub

        ''' <summary>Puts the mark before each selected line.</summary>
        Public Sub CommentLines(ByVal mark As String)
            ForSelectedLines(DocumentModificationType.CommentLines, Function(l) mark & l)
        End Sub

        ''' <summary>Removes the mark (or the mark without its trailing space) from each selected line.</summary>
        Public Sub UncommentLines(ByVal mark As String)
            Dim bare As String = mark.TrimEnd()
            ForSelectedLines(DocumentModificationType.UncommentLines, Function(l)
                                                                         Dim t As String = l.TrimStart()
                                                                         Dim lead As String = l.Substring(0, l.Length - t.Length)
                                                                         If t.StartsWith(mark, StringComparison.OrdinalIgnoreCase) Then Return lead & t.Substring(mark.Length)
                                                                         If bare.Length > 0 AndAlso t.StartsWith(bare, StringComparison.OrdinalIgnoreCase) Then Return lead & t.Substring(bare.Length)
                                                                         Return l
                                                                     End Function)
        End Sub

        Public Sub CopyToClipboard()
            If _selection.Length > 0 Then Clipboard.SetText(Document.ConvertLineEnds(SelectedText, LineTerminator.CarriageReturnNewline))
        End Sub

        Public Sub CutToClipboard()
            If _selection.Length = 0 OrElse _editor.Document.ReadOnly Then Return
            CopyToClipboard()
            ReplaceSelectedText(DocumentModificationType.Delete, "")
        End Sub

        Public Sub CopyAndAppendToClipboard()
            If _selection.Length = 0 Then Return
            Dim existing As String = If(Clipboard.ContainsText(), Clipboard.GetText(), "")
            Clipboard.SetText(existing & Document.ConvertLineEnds(SelectedText, LineTerminator.CarriageReturnNewline))
        End Sub

        Public ReadOnly Property CanPaste() As Boolean
            Get
                Return Not _editor.Document.ReadOnly AndAlso ClipboardText() IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' The clipboard's text. Mono's Clipboard.GetDataObject asks the owner for every format it
        ''' knows and deserializes what comes under a name the program once put serializable data
        ''' under (any Clipboard.SetText); an owner that answers every name (xclip) makes it throw.
        ''' So the text format alone is asked for, as the console's paste does.
        ''' </summary>
        Private Shared Function ClipboardText() As String
            Dim xplat As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI")
            Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static
            Dim clip As Object = xplat.GetMethod("ClipboardOpen", flags).Invoke(Nothing, {False})
            Return TryCast(xplat.GetMethod("ClipboardRetrieve", flags).Invoke(Nothing, {clip, DataFormats.GetFormat(DataFormats.UnicodeText).Id, Nothing}), String)
        End Function

        ''' <summary>Pastes the clipboard text; PasteDragDrop handlers may change or drop it.</summary>
        Public Sub PasteFromClipboard()
            If _editor.Document.ReadOnly Then Return
            Dim text As String = ClipboardText()
            Dim e As New PasteDragDropEventArgs(New DataObject(DataFormats.UnicodeText, If(text, "")), text, Nothing, PasteDragDropSource.Paste)
            _editor.OnPasteDragDrop(e)
            If Not String.IsNullOrEmpty(e.Text) Then ReplaceSelectedText(DocumentModificationType.Paste, e.Text)
        End Sub

        Public Function FindNextSpanIndicator(ByVal layer As SpanIndicatorLayer, ByVal name As String) As SpanIndicator
            If layer Is Nothing Then Return Nothing
            Dim caret As Integer = _editor.CaretOffset
            Dim list As List(Of SpanIndicator) = layer.Cast(Of SpanIndicator)().Where(Function(i) i.Name = name).OrderBy(Function(i) i.StartOffset).ToList()
            If list.Count = 0 Then Return Nothing
            Dim found As SpanIndicator = list.FirstOrDefault(Function(i) i.StartOffset > caret)
            If found Is Nothing Then found = list(0)
            _editor.SetCaret(found.StartOffset, False)
            _editor.ScrollToCaret()
            Return found
        End Function

        Public Function GotoNextLineIndicator(ByVal name As String) As Boolean
            Return GotoLineIndicator(name, True)
        End Function

        Public Function GotoPreviousLineIndicator(ByVal name As String) As Boolean
            Return GotoLineIndicator(name, False)
        End Function

        Private Function GotoLineIndicator(ByVal name As String, ByVal forward As Boolean) As Boolean
            Dim line As Integer = _editor.Caret.DocumentPosition.Line
            Dim lines As List(Of Integer) = _editor.Document.LineIndicators.Cast(Of LineIndicator)().Where(Function(i) i.Name = name AndAlso i.CanNavigateTo).Select(Function(i) i.LineIndex).Distinct().OrderBy(Function(i) i).ToList()
            If lines.Count = 0 Then Return False
            Dim target As Integer
            If forward Then
                target = lines.Where(Function(l) l > line).DefaultIfEmpty(lines(0)).First()
            Else
                target = lines.Where(Function(l) l < line).DefaultIfEmpty(lines(lines.Count - 1)).Last()
            End If
            GoToLine(target)
            Return True
        End Function
    End Class

    ''' <summary>Settings for printing an editor's document.</summary>
    Public Class PrintSettings
        Public Property DocumentTitle As String
        Public Property LineNumberMarginVisible As Boolean
        Public Property WordWrap As Boolean
        Public Property WordWrapGlyphVisible As Boolean
        Public Property WhitespaceTabsVisible As Boolean
        Public Property WhitespaceLineEndsVisible As Boolean
        Public Property OutliningIndicatorsVisible As Boolean
        Public Property ExpandOutliningNodes As Boolean
        Public Property Font As Font
    End Class

    ''' <summary>The colors and fills an editor is drawn with.</summary>
    Public Interface ISyntaxEditorRenderer
        Property CurrentLineHighlightBackColor As Color
        Property CurrentLineHighlightBorderColor As Color
    End Interface

    Public Class VisualStudio2005SyntaxEditorRenderer
        Implements ISyntaxEditorRenderer

        Public Property ResetAllPropertiesOnSystemColorChange As Boolean
        Public Property Border As Global.ActiproSoftware.Drawing.Border
        Public Property SelectionMarginBackgroundFill As Global.ActiproSoftware.Drawing.BackgroundFill
        Public Property TextAreaBackgroundFill As Global.ActiproSoftware.Drawing.BackgroundFill
        Public Property TextAreaDisabledBackgroundFill As Global.ActiproSoftware.Drawing.BackgroundFill
        Public Property CurrentLineHighlightBackColor As Color = Color.FromArgb(240, 240, 255) Implements ISyntaxEditorRenderer.CurrentLineHighlightBackColor
        Public Property CurrentLineHighlightBorderColor As Color = Color.FromArgb(240, 240, 255) Implements ISyntaxEditorRenderer.CurrentLineHighlightBorderColor
    End Class

End Namespace
