' Stand-in for the ActiproSoftware editor library: the document model (text, lines, undo, files).
Imports System.IO
Imports System.Text

Namespace ActiproSoftware.SyntaxEditor

    ''' <summary>
    ''' The text of an editor. Lines end with a single line feed inside the document; files are
    ''' read with any line ends and written with the line terminator asked for.
    ''' </summary>
    Public Class Document
        Private _text As String = ""
        Private _lineStarts As New List(Of Integer)
        Private _lines As DocumentLineCollection
        Private _language As SyntaxLanguage
        Private _tokens As TokenCollection
        Private _filename As String = ""
        Private _modified As Boolean
        Private _readOnly As Boolean
        Private _outlining As OutliningManager
        Private _spanLayers As SpanIndicatorLayerCollection
        Private _lineIndicators As LineIndicatorCollection
        Private _undoRedo As UndoRedoManager
        Private _guid As Guid = Guid.NewGuid()
        Private _tabSize As Integer = 4
        Private _semanticParseData As Object
        Private _updating As Integer

        Public Event TextChanging As EventHandler(Of DocumentModificationEventArgs)
        Public Event TextChanged As EventHandler(Of DocumentModificationEventArgs)
        Public Event ModifiedChanged As EventHandler
        Public Event AutomaticOutliningComplete As EventHandler(Of DocumentModificationEventArgs)
        Public Event OutliningNodeExpandedChanged As EventHandler(Of OutliningNodeEventArgs)
        Public Event SemanticParseDataChanged As EventHandler
        Public Event LanguageChanged As EventHandler

        Public Sub New()
            _lines = New DocumentLineCollection(Me)
            _outlining = New OutliningManager(Me)
            _spanLayers = New SpanIndicatorLayerCollection(Me)
            _lineIndicators = New LineIndicatorCollection(Me)
            _undoRedo = New UndoRedoManager(Me)
            _language = SyntaxLanguage.PlainText
            RebuildLines()
        End Sub

#Region "Properties"

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                ReplaceText(DocumentModificationType.Text, New TextRange(0, _text.Length), value, DocumentModificationOptions.Undoable, True)
            End Set
        End Property

        Public ReadOnly Property Length() As Integer
            Get
                Return _text.Length
            End Get
        End Property

        Public ReadOnly Property Chars(ByVal offset As Integer) As Char
            Get
                Return _text.Chars(offset)
            End Get
        End Property

        Public ReadOnly Property Lines() As DocumentLineCollection
            Get
                Return _lines
            End Get
        End Property

        Public Property Language() As SyntaxLanguage
            Get
                Return _language
            End Get
            Set(ByVal value As SyntaxLanguage)
                If value Is Nothing Then value = SyntaxLanguage.PlainText
                _language = value
                ' The text is read again in the new language: tokens, outlining, semantic parse.
                Reparse()
                RaiseEvent LanguageChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Filename() As String
            Get
                Return _filename
            End Get
            Set(ByVal value As String)
                _filename = If(value, "")
            End Set
        End Property

        Public Property Modified() As Boolean
            Get
                Return _modified
            End Get
            Set(ByVal value As Boolean)
                If _modified <> value Then
                    _modified = value
                    RaiseEvent ModifiedChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Public Property [ReadOnly]() As Boolean
            Get
                Return _readOnly
            End Get
            Set(ByVal value As Boolean)
                _readOnly = value
            End Set
        End Property

        Public Property TabSize() As Integer
            Get
                Return _tabSize
            End Get
            Set(ByVal value As Integer)
                _tabSize = Math.Max(1, value)
            End Set
        End Property

        Public Property AutoConvertTabsToSpaces As Boolean
        Public Property AutoCaseCorrectEnabled As Boolean
        Public Property AutoCaseCorrectOnlyOnModification As Boolean
        Public Property Tag As Object
        Public Property LanguageData As Object

        Public ReadOnly Property Guid() As Guid
            Get
                Return _guid
            End Get
        End Property

        Public Property SemanticParseData() As Object
            Get
                Return _semanticParseData
            End Get
            Set(ByVal value As Object)
                _semanticParseData = value
                RaiseEvent SemanticParseDataChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property Outlining() As OutliningManager
            Get
                Return _outlining
            End Get
        End Property

        Public ReadOnly Property SpanIndicatorLayers() As SpanIndicatorLayerCollection
            Get
                Return _spanLayers
            End Get
        End Property

        Public ReadOnly Property LineIndicators() As LineIndicatorCollection
            Get
                Return _lineIndicators
            End Get
        End Property

        Public ReadOnly Property UndoRedo() As UndoRedoManager
            Get
                Return _undoRedo
            End Get
        End Property

        ''' <summary>The tokens of the whole text, lexed by the language on first use after a change.</summary>
        Public ReadOnly Property Tokens() As TokenCollection
            Get
                If _tokens Is Nothing OrElse _lexedVersion <> _language.Version Then Lex()
                Return _tokens
            End Get
        End Property

#End Region

#Region "Lexing and parsing"

        ''' <summary>Drops the tokens so the next use lexes again.</summary>
        Friend Sub Invalidate()
            _tokens = Nothing
        End Sub

        Private Class TokenCollector
            Implements ILexicalParseTarget
            Public ReadOnly Tokens As New List(Of TokenBase)
            Public Sub OnTokenParsed(ByVal token As IToken) Implements ILexicalParseTarget.OnTokenParsed
                Dim t As TokenBase = TryCast(token, TokenBase)
                If t IsNot Nothing Then Tokens.Add(t)
            End Sub
        End Class

        Private _lexedVersion As Integer

        Private Sub Lex()
            _lexedVersion = _language.Version
            Dim collector As New TokenCollector
            Try
                _language.PerformLexicalParse(Me, New TextRange(0, _text.Length), collector)
            Catch ex As Exception
                Trace.WriteLine("Lexical parse failed: " & ex.Message)
            End Try
            ' Keep the tokens ordered and gap free: text no token covers becomes default tokens.
            Dim list As New List(Of TokenBase)
            Dim pos As Integer = 0
            For Each t As TokenBase In collector.Tokens
                If t.StartOffset < pos OrElse t.Length <= 0 Then Continue For
                If t.StartOffset > pos Then list.AddRange(SyntaxLanguage.PlainTokens(_text, pos, t.StartOffset))
                list.Add(t)
                pos = t.EndOffset
            Next
            If pos < _text.Length Then list.AddRange(SyntaxLanguage.PlainTokens(_text, pos, _text.Length))
            ' A zero-length token marks the end of the document.
            list.Add(New DefaultToken(_text.Length, 0, "DocumentEndToken", 0, False, False))
            For Each t As TokenBase In list
                t.Attach(Me)
            Next
            _tokens = New TokenCollection(Me, list)
        End Sub

        ''' <summary>Runs outlining and the semantic parse of the language over the whole text.</summary>
        Public Sub Reparse()
            Invalidate()
            Dim range As New TextRange(0, _text.Length)
            If _outlining.Mode = OutliningMode.Automatic Then
                Try
                    _language.PerformAutomaticOutlining(Me, range)
                Catch ex As Exception
                    Trace.WriteLine("Outlining failed: " & ex.Message)
                End Try
                RaiseEvent AutomaticOutliningComplete(Me, New DocumentModificationEventArgs(Nothing))
            End If
            Try
                _language.PerformSemanticParse(Me, range, SemanticParseFlags.None)
            Catch ex As Exception
                Trace.WriteLine("Semantic parse failed: " & ex.Message)
            End Try
        End Sub

        Friend Sub OnOutliningNodeExpandedChanged(ByVal node As OutliningNode)
            RaiseEvent OutliningNodeExpandedChanged(Me, New OutliningNodeEventArgs(node))
        End Sub

        Public Function GetTokenStream(ByVal token As IToken) As TokenStream
            Dim index As Integer = 0
            If token IsNot Nothing Then
                index = Tokens.IndexOf(token)
                If index < 0 Then index = Tokens.IndexOf(token.StartOffset)
            End If
            Return New TokenStream(Tokens, index)
        End Function

        Public Function GetTokenStream(ByVal index As Integer) As TokenStream
            Return New TokenStream(Tokens, index)
        End Function

        Public Function GetTextStream(ByVal offset As Integer) As TextStream
            Return New TextStream(Me, offset)
        End Function

        Public Function GetTokenText(ByVal token As IToken) As String
            If token Is Nothing Then Return ""
            Dim s As Integer = Math.Max(0, Math.Min(token.StartOffset, _text.Length))
            Dim e As Integer = Math.Max(s, Math.Min(token.EndOffset, _text.Length))
            Return _text.Substring(s, e - s)
        End Function

        Public Function GetWordText(ByVal offset As Integer) As String
            Dim r As TextRange = GetWordTextRange(offset)
            Return GetSubstring(r)
        End Function

        Public Function GetWordTextRange(ByVal offset As Integer) As TextRange
            Return _language.WordBreakFinder.GetWordRange(_text, offset)
        End Function

#End Region

#Region "Text access"

        Public Function GetSubstring(ByVal range As TextRange) As String
            Return GetSubstring(range.FirstOffset, range.Length)
        End Function

        Public Function GetSubstring(ByVal offset As Integer, ByVal length As Integer) As String
            Dim s As Integer = Math.Max(0, Math.Min(offset, _text.Length))
            Dim e As Integer = Math.Max(s, Math.Min(offset + length, _text.Length))
            Return _text.Substring(s, e - s)
        End Function

        Public Function GetText(ByVal lineTerminator As LineTerminator) As String
            Return ConvertLineEnds(_text, lineTerminator)
        End Function

        Friend Shared Function ConvertLineEnds(ByVal text As String, ByVal lineTerminator As LineTerminator) As String
            Select Case lineTerminator
                Case LineTerminator.CarriageReturnNewline
                    Return text.Replace(vbLf, vbCrLf)
                Case LineTerminator.CarriageReturn
                    Return text.Replace(vbLf, vbCr)
                Case Else
                    Return text
            End Select
        End Function

        Friend Shared Function Normalize(ByVal text As String) As String
            If text Is Nothing Then Return ""
            Return text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
        End Function

        Public Function OffsetToPosition(ByVal offset As Integer) As DocumentPosition
            offset = Math.Max(0, Math.Min(offset, _text.Length))
            Dim i As Integer = _lineStarts.BinarySearch(offset)
            If i < 0 Then i = (Not i) - 1
            Return New DocumentPosition(i, offset - _lineStarts(i))
        End Function

        Public Function PositionToOffset(ByVal position As DocumentPosition) As Integer
            Dim line As Integer = Math.Max(0, Math.Min(position.Line, _lineStarts.Count - 1))
            Dim lineEnd As Integer = LineEndOffset(line)
            Return Math.Min(_lineStarts(line) + Math.Max(0, position.Character), lineEnd)
        End Function

        Friend ReadOnly Property LineCount() As Integer
            Get
                Return _lineStarts.Count
            End Get
        End Property

        Friend Function LineStartOffset(ByVal line As Integer) As Integer
            Return _lineStarts(line)
        End Function

        ''' <summary>The offset of the line feed that ends the line, or the text end for the last line.</summary>
        Friend Function LineEndOffset(ByVal line As Integer) As Integer
            If line + 1 < _lineStarts.Count Then Return _lineStarts(line + 1) - 1
            Return _text.Length
        End Function

        Private Sub RebuildLines()
            _lineStarts.Clear()
            _lineStarts.Add(0)
            For i As Integer = 0 To _text.Length - 1
                If _text.Chars(i) = ChrW(10) Then _lineStarts.Add(i + 1)
            Next
        End Sub

#End Region

#Region "Modification"

        Public Function InsertText(ByVal type As DocumentModificationType, ByVal offset As Integer, ByVal text As String) As Boolean
            Return ReplaceText(type, New TextRange(offset, offset), text, DocumentModificationOptions.Default)
        End Function

        Public Function InsertText(ByVal type As DocumentModificationType, ByVal offset As Integer, ByVal text As String, ByVal options As DocumentModificationOptions) As Boolean
            Return ReplaceText(type, New TextRange(offset, offset), text, options)
        End Function

        Public Function AppendText(ByVal text As String) As Boolean
            Return ReplaceText(DocumentModificationType.Insert, New TextRange(_text.Length, _text.Length), text, DocumentModificationOptions.Default)
        End Function

        Public Function AppendText(ByVal type As DocumentModificationType, ByVal text As String) As Boolean
            Return ReplaceText(type, New TextRange(_text.Length, _text.Length), text, DocumentModificationOptions.Default)
        End Function

        Public Function ReplaceText(ByVal type As DocumentModificationType, ByVal range As TextRange, ByVal text As String) As Boolean
            Return ReplaceText(type, range, text, DocumentModificationOptions.Default)
        End Function

        ''' <summary>An edit, not a programmatic text replacement (only Text and LoadFile are those).</summary>
        Public Function ReplaceText(ByVal type As DocumentModificationType, ByVal range As TextRange, ByVal text As String, ByVal options As DocumentModificationOptions) As Boolean
            Return ReplaceText(type, range, text, options, False)
        End Function

        ''' <summary>Replaces a range; raises TextChanging (which may cancel) and TextChanged.</summary>
        Friend Function ReplaceText(ByVal type As DocumentModificationType, ByVal range As TextRange, ByVal text As String, ByVal options As DocumentModificationOptions, ByVal programmatic As Boolean) As Boolean
            If (options And DocumentModificationOptions.CheckReadOnly) = DocumentModificationOptions.CheckReadOnly AndAlso _readOnly Then Return False
            text = Normalize(text)
            Dim s As Integer = Math.Max(0, Math.Min(range.FirstOffset, _text.Length))
            Dim e As Integer = Math.Max(s, Math.Min(range.LastOffset, _text.Length))
            Dim deleted As String = _text.Substring(s, e - s)
            If deleted.Length = 0 AndAlso text.Length = 0 Then Return True
            Dim m As New DocumentModification(type, s, deleted, text, programmatic)
            Dim args As New DocumentModificationEventArgs(m)
            RaiseEvent TextChanging(Me, args)
            If args.Cancel Then Return False
            ApplyModification(m)
            If (options And DocumentModificationOptions.Undoable) = DocumentModificationOptions.Undoable Then _undoRedo.Record(m)
            Modified = True
            RaiseEvent TextChanged(Me, args)
            If _updating = 0 Then Reparse()
            Return True
        End Function

        ''' <summary>Changes the text and moves every indicator after the change.</summary>
        Friend Sub ApplyModification(ByVal m As DocumentModification)
            Dim oldLine As Integer = OffsetToPosition(m.StartOffset).Line
            _text = _text.Substring(0, m.StartOffset) & m.InsertedText & _text.Substring(m.StartOffset + m.DeletedText.Length)
            RebuildLines()
            Invalidate()
            _spanLayers.Adjust(m)
            _lineIndicators.Adjust(oldLine, m.LinesInserted - m.LinesDeleted, LineCount)
        End Sub

        Friend Sub ApplyRaw(ByVal m As DocumentModification)
            Dim args As New DocumentModificationEventArgs(m)
            RaiseEvent TextChanging(Me, args)
            ApplyModification(m)
            Modified = True
            RaiseEvent TextChanged(Me, args)
            Reparse()
        End Sub

#End Region

        Private _lineColors As New Dictionary(Of Integer, Color)
        Private _markColors As New Dictionary(Of Integer, Color)
        Public Event LineColorChanged As EventHandler
        ''' <summary>Span indicators came or went: the editors showing the document paint again.</summary>
        Friend Event IndicatorsChanged As EventHandler

        Friend Sub OnIndicatorsChanged()
            RaiseEvent IndicatorsChanged(Me, EventArgs.Empty)
        End Sub

        Friend Function LineColor(ByVal line As Integer, ByVal mark As Boolean) As Color
            Dim c As Color = Color.Empty
            If (If(mark, _markColors, _lineColors)).TryGetValue(line, c) Then Return c
            Return Color.Empty
        End Function

        Friend Sub SetLineColor(ByVal line As Integer, ByVal mark As Boolean, ByVal value As Color)
            Dim d As Dictionary(Of Integer, Color) = If(mark, _markColors, _lineColors)
            If value.IsEmpty Then d.Remove(line) Else d(line) = value
            RaiseEvent LineColorChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Marks changed lines in the margin; stored only.</summary>
        Public Property LineModificationMarkingEnabled As Boolean

        ''' <summary>Makes the case of the language's words match their definitions.</summary>
        Public Sub CaseCorrectText(ByVal startLine As Integer, ByVal endLine As Integer)
            ' Both line arguments are ignored in this stub, which corrects the case of words
            ' across the whole text; in the library, only the lines from startLine to endLine are
            ' corrected.
            CaseCorrectText()
        End Sub

        Public Sub CaseCorrectText()
            Dim dyn As Addons.Dynamic.DynamicSyntaxLanguage = TryCast(_language, Addons.Dynamic.DynamicSyntaxLanguage)
            If dyn Is Nothing Then Return
            Dim words As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each st As Addons.Dynamic.DynamicLexicalState In dyn.LexicalStates
                For Each g As Addons.Dynamic.LexicalPatternGroup In st.LexicalPatternGroups
                    If g.Type <> Addons.Dynamic.LexicalPatternType.Simple OrElse g.CaseSensitivity <> CaseSensitivity.AutoCorrect Then Continue For
                    For Each p As Addons.Dynamic.LexicalPattern In g.Patterns
                        words(p.Pattern) = p.Pattern
                    Next
                Next
            Next
            If words.Count = 0 Then Return
            Dim changes As New List(Of KeyValuePair(Of TokenBase, String))
            For Each t As TokenBase In Tokens
                Dim text As String = GetTokenText(t)
                Dim correct As String = Nothing
                If words.TryGetValue(text, correct) AndAlso correct <> text Then changes.Add(New KeyValuePair(Of TokenBase, String)(t, correct))
            Next
            For i As Integer = changes.Count - 1 To 0 Step -1
                ReplaceText(DocumentModificationType.Replace, changes(i).Key.TextRange, changes(i).Value)
            Next
        End Sub

#Region "Files"

        Public Sub LoadFile(ByVal path As String)
            LoadFile(path, Encoding.Default)
        End Sub

        Public Sub LoadFile(ByVal path As String, ByVal encoding As Encoding)
            Dim content As String
            Using r As New StreamReader(path, If(encoding, Encoding.Default), True)
                content = r.ReadToEnd()
            End Using
            LoadText(content)
            _filename = path
        End Sub

        Public Sub LoadFile(ByVal stream As Stream, ByVal encoding As Encoding)
            Using r As New StreamReader(stream, If(encoding, Encoding.Default), True)
                LoadText(r.ReadToEnd())
            End Using
        End Sub

        Private Sub LoadText(ByVal content As String)
            ReplaceText(DocumentModificationType.Text, New TextRange(0, _text.Length), content, DocumentModificationOptions.None, True)
            _undoRedo.Clear()
            Modified = False
        End Sub

        Public Sub SaveFile(ByVal path As String, ByVal encoding As Encoding)
            SaveFile(path, encoding, LineTerminator.CarriageReturnNewline)
        End Sub

        Public Sub SaveFile(ByVal path As String, ByVal lineTerminator As LineTerminator)
            SaveFile(path, Encoding.Default, lineTerminator)
        End Sub

        Public Sub SaveFile(ByVal path As String, ByVal encoding As Encoding, ByVal lineTerminator As LineTerminator)
            ' Writing a copy (backup, temp script) leaves the document's own file name and its
            ' modified mark alone: the program's save paths clear the mark themselves.
            File.WriteAllText(path, GetText(lineTerminator), If(encoding, Encoding.Default))
        End Sub

        ''' <summary>Loads a language definition file and makes it this document's language.</summary>
        Public Sub LoadLanguageFromXml(ByVal path As String)
            LoadLanguageFromXml(path, 0)
        End Sub

        Public Sub LoadLanguageFromXml(ByVal path As String, ByVal encryptionKey As Integer)
            Language = Addons.Dynamic.DynamicSyntaxLanguage.LoadFromXml(path, encryptionKey)
            Reparse()
        End Sub

#End Region

#Region "HTML export"

        Public Function GetTextAsHtml(ByVal exportType As HtmlExportType) As String
            Return GetSubstringAsHtml(exportType, 0, _text.Length, LineTerminator.CarriageReturnNewline)
        End Function

        Public Function GetTextAsHtml(ByVal exportType As HtmlExportType, ByVal lineTerminator As LineTerminator) As String
            Return GetSubstringAsHtml(exportType, 0, _text.Length, lineTerminator)
        End Function

        ''' <summary>The text of the range as HTML, each token in a span with its style colors.</summary>
        Public Function GetSubstringAsHtml(ByVal exportType As HtmlExportType, ByVal offset As Integer, ByVal length As Integer, ByVal lineTerminator As LineTerminator) As String
            Dim sb As New StringBuilder
            Dim lt As String = ConvertLineEnds(vbLf, lineTerminator)
            If exportType = HtmlExportType.CompleteHtml Then sb.Append("<html><body>")
            sb.Append("<pre style=""font-family: Courier New; font-size: 10pt"">")
            Dim last As Integer = offset + length
            For Each t As TokenBase In Tokens
                If t.EndOffset <= offset Then Continue For
                If t.StartOffset >= last Then Exit For
                Dim s As Integer = Math.Max(t.StartOffset, offset)
                Dim e As Integer = Math.Min(t.EndOffset, last)
                Dim piece As String = System.Net.WebUtility.HtmlEncode(_text.Substring(s, e - s)).Replace(vbLf, lt)
                Dim st As HighlightingStyle = _language.GetTokenStyle(t)
                If st IsNot Nothing AndAlso (Not st.ForeColor.IsEmpty OrElse Not st.BackColor.IsEmpty OrElse st.Bold = ComponentModel.DefaultableBoolean.True) Then
                    sb.Append("<span style=""")
                    If Not st.ForeColor.IsEmpty Then sb.Append("color: " & ColorTranslator.ToHtml(st.ForeColor) & ";")
                    If Not st.BackColor.IsEmpty Then sb.Append("background-color: " & ColorTranslator.ToHtml(st.BackColor) & ";")
                    If st.Bold = ComponentModel.DefaultableBoolean.True Then sb.Append("font-weight: bold;")
                    sb.Append(""">").Append(piece).Append("</span>")
                Else
                    sb.Append(piece)
                End If
            Next
            sb.Append("</pre>")
            If exportType = HtmlExportType.CompleteHtml Then sb.Append("</body></html>")
            Return sb.ToString()
        End Function

#End Region

        Public ReadOnly Property FindReplace() As DocumentFindReplace
            Get
                Return New DocumentFindReplace(Me)
            End Get
        End Property

    End Class

    ''' <summary>One line of a document.</summary>
    Public Class DocumentLine
        Private _document As Document
        Private _index As Integer

        Friend Sub New(ByVal document As Document, ByVal index As Integer)
            _document = document
            _index = index
        End Sub

        Public ReadOnly Property Document() As Document
            Get
                Return _document
            End Get
        End Property

        Public ReadOnly Property Index() As Integer
            Get
                Return _index
            End Get
        End Property

        Public ReadOnly Property StartOffset() As Integer
            Get
                Return _document.LineStartOffset(_index)
            End Get
        End Property

        ''' <summary>The offset of the line end, before the line feed.</summary>
        Public ReadOnly Property EndOffset() As Integer
            Get
                Return _document.LineEndOffset(_index)
            End Get
        End Property

        Public ReadOnly Property Length() As Integer
            Get
                Return EndOffset - StartOffset
            End Get
        End Property

        Public ReadOnly Property Text() As String
            Get
                Return _document.GetSubstring(StartOffset, Length)
            End Get
        End Property

        Public ReadOnly Property TextRange() As TextRange
            Get
                Return New TextRange(StartOffset, EndOffset)
            End Get
        End Property

        Public ReadOnly Property IndentAmount() As Integer
            Get
                Dim n As Integer = 0
                For Each c As Char In Text
                    If c = " "c Then
                        n += 1
                    ElseIf c = vbTab Then
                        n += _document.TabSize
                    Else
                        Exit For
                    End If
                Next
                Return n
            End Get
        End Property

        ''' <summary>The back color of the whole line (Empty for none).</summary>
        Public Property BackColor() As Color
            Get
                Return _document.LineColor(_index, False)
            End Get
            Set(ByVal value As Color)
                _document.SetLineColor(_index, False, value)
            End Set
        End Property

        ''' <summary>The color of the line's mark in the margin (Empty for none).</summary>
        Public Property SelectionMarginMarkColor() As Color
            Get
                Return _document.LineColor(_index, True)
            End Get
            Set(ByVal value As Color)
                _document.SetLineColor(_index, True, value)
            End Set
        End Property

        Public Shared Narrowing Operator CType(ByVal line As DocumentLine) As Integer
            Return line.Index
        End Operator

        Public ReadOnly Property SpanIndicators() As LineSpanIndicators
            Get
                Return New LineSpanIndicators(Me)
            End Get
        End Property

        Public ReadOnly Property LineIndicators() As LineLineIndicators
            Get
                Return New LineLineIndicators(Me)
            End Get
        End Property

        Public Function GetAllIndicators() As Indicator()
            Dim list As New List(Of Indicator)
            For Each li As LineIndicator In _document.LineIndicators.OnLine(_index)
                list.Add(li)
            Next
            For Each si As SpanIndicator In SpanIndicators.ToList()
                list.Add(si)
            Next
            Return list.ToArray()
        End Function

        Public Function GetAllVisibleIndicators() As Indicator()
            ' Visibility is not checked in this stub, which gives every indicator on the line, the
            ' same as GetAllIndicators; in the library, only the indicators that are visible are
            ' returned.
            Return GetAllIndicators()
        End Function

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class DocumentLineCollection
        Implements IEnumerable

        Private _document As Document

        Friend Sub New(ByVal document As Document)
            _document = document
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _document.LineCount
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As DocumentLine
            Get
                If index < 0 OrElse index >= _document.LineCount Then Throw New ArgumentOutOfRangeException("index")
                Return New DocumentLine(_document, index)
            End Get
        End Property

        ''' <summary>The index of the line that holds the offset.</summary>
        Public Function IndexOf(ByVal offset As Integer) As Integer
            Return _document.OffsetToPosition(offset).Line
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As New List(Of DocumentLine)
            For i As Integer = 0 To _document.LineCount - 1
                list.Add(New DocumentLine(_document, i))
            Next
            Return list.GetEnumerator()
        End Function
    End Class

    ''' <summary>Undo and redo of the recorded modifications of a document.</summary>
    Public Class UndoRedoManager
        Private _document As Document
        Private _undo As New Stack(Of DocumentModification)
        Private _redo As New Stack(Of DocumentModification)
        Private _busy As Boolean

        Friend Sub New(ByVal document As Document)
            _document = document
        End Sub

        ''' <summary>Records a change; typed characters that follow each other on a line undo as one.</summary>
        Friend Sub Record(ByVal m As DocumentModification)
            If _busy Then Return
            _redo.Clear()
            If m.Type = DocumentModificationType.Typing AndAlso m.DeletedText.Length = 0 AndAlso _undo.Count > 0 AndAlso Not m.InsertedText.Contains(vbLf) Then
                Dim last As DocumentModification = _undo.Peek()
                If last.Type = DocumentModificationType.Typing AndAlso last.DeletedText.Length = 0 AndAlso Not last.InsertedText.Contains(vbLf) AndAlso last.StartOffset + last.InsertedText.Length = m.StartOffset Then
                    _undo.Pop()
                    _undo.Push(New DocumentModification(DocumentModificationType.Typing, last.StartOffset, "", last.InsertedText & m.InsertedText, True))
                    Return
                End If
            End If
            _undo.Push(m)
        End Sub

        Friend Sub Clear()
            _undo.Clear()
            _redo.Clear()
        End Sub

        Public ReadOnly Property CanUndo() As Boolean
            Get
                Return _undo.Count > 0
            End Get
        End Property

        Public ReadOnly Property CanRedo() As Boolean
            Get
                Return _redo.Count > 0
            End Get
        End Property

        Public Function Undo() As Boolean
            If _undo.Count = 0 Then Return False
            Dim m As DocumentModification = _undo.Pop()
            _busy = True
            Try
                _document.ApplyRaw(New DocumentModification(DocumentModificationType.Undo, m.StartOffset, m.InsertedText, m.DeletedText, True))
            Finally
                _busy = False
            End Try
            _redo.Push(m)
            LastOffset = m.StartOffset + m.DeletedText.Length
            Return True
        End Function

        Public Function Redo() As Boolean
            If _redo.Count = 0 Then Return False
            Dim m As DocumentModification = _redo.Pop()
            _busy = True
            Try
                _document.ApplyRaw(New DocumentModification(DocumentModificationType.Redo, m.StartOffset, m.DeletedText, m.InsertedText, True))
            Finally
                _busy = False
            End Try
            _undo.Push(m)
            LastOffset = m.StartOffset + m.InsertedText.Length
            Return True
        End Function

        ''' <summary>Where the caret belongs after the last undo or redo.</summary>
        Friend Property LastOffset As Integer
    End Class

End Namespace
