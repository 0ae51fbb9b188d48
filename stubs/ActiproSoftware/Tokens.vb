' Stand-in for the ActiproSoftware editor library: tokens, token collections and streams.

Namespace ActiproSoftware.SyntaxEditor

    Public Interface IToken
        ReadOnly Property Key() As String
        ReadOnly Property ID() As Integer
        ReadOnly Property StartOffset() As Integer
        ReadOnly Property EndOffset() As Integer
        ReadOnly Property Length() As Integer
        ReadOnly Property LexicalState() As ILexicalState
        ReadOnly Property IsWhitespace() As Boolean
        ReadOnly Property IsComment() As Boolean
    End Interface

    Public Interface ILexicalState
        ReadOnly Property Key() As String
    End Interface

    ''' <summary>Receives the tokens a lexical parse produces.</summary>
    Public Interface ILexicalParseTarget
        Sub OnTokenParsed(ByVal token As IToken)
    End Interface

    ''' <summary>A token of a document: a key, an ID and a range of offsets.</summary>
    Public MustInherit Class TokenBase
        Implements IToken

        Private _start As Integer
        Private _length As Integer
        Private _document As Document
        Private _startPos As DocumentPosition
        Private _endPos As DocumentPosition

        Protected Sub New()
        End Sub

        Protected Sub New(ByVal startOffset As Integer, ByVal length As Integer)
            _start = startOffset
            _length = length
        End Sub

        Public MustOverride ReadOnly Property Key() As String Implements IToken.Key
        Public MustOverride ReadOnly Property ID() As Integer Implements IToken.ID

        Public Overridable ReadOnly Property LexicalState() As ILexicalState Implements IToken.LexicalState
            Get
                ' Always Nothing here, and DefaultToken does not override it, so any code that
                ' reads a token's lexical state (for example its Key) gets Nothing; tokens from
                ' the Actipro library report the lexical state they were parsed in.
                Return Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property IsWhitespace() As Boolean Implements IToken.IsWhitespace
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property IsComment() As Boolean Implements IToken.IsComment
            Get
                ' Fixed at False and not overridden by DefaultToken, so no token made in this stub
                ' counts as a comment; in the Actipro library, tokens lexed as comments report
                ' True.
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property IsLineTerminator() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property HighlightingStyle() As HighlightingStyle
            Get
                Return Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property LexicalStateID() As Integer
            Get
                ' Fixed at 0 whatever state the token came from, unlike the Actipro library, where
                ' it gives the ID of the token's lexical state.
                Return 0
            End Get
        End Property

        Public ReadOnly Property StartOffset() As Integer Implements IToken.StartOffset
            Get
                Return _start
            End Get
        End Property

        Public ReadOnly Property EndOffset() As Integer Implements IToken.EndOffset
            Get
                Return _start + _length
            End Get
        End Property

        Public ReadOnly Property Length() As Integer Implements IToken.Length
            Get
                Return _length
            End Get
        End Property

        Public ReadOnly Property TextRange() As TextRange
            Get
                Return New TextRange(_start, _start + _length)
            End Get
        End Property

        Public ReadOnly Property Document() As Document
            Get
                Return _document
            End Get
        End Property

        ''' <summary>The language that made the token.</summary>
        Public ReadOnly Property Language() As SyntaxLanguage
            Get
                If _document Is Nothing Then Return Nothing
                Return _document.Language
            End Get
        End Property

        Public ReadOnly Property StartPosition() As DocumentPosition
            Get
                Return _startPos
            End Get
        End Property

        Public ReadOnly Property EndPosition() As DocumentPosition
            Get
                Return _endPos
            End Get
        End Property

        Public ReadOnly Property StartLine() As Integer
            Get
                Return _startPos.Line
            End Get
        End Property

        Public ReadOnly Property StartColumn() As Integer
            Get
                Return _startPos.Character
            End Get
        End Property

        Public ReadOnly Property EndLine() As Integer
            Get
                Return _endPos.Line
            End Get
        End Property

        Public ReadOnly Property EndColumn() As Integer
            Get
                Return _endPos.Character
            End Get
        End Property

        Public ReadOnly Property IsDocumentEnd() As Boolean
            Get
                Return _document IsNot Nothing AndAlso EndOffset >= _document.Length
            End Get
        End Property

        Friend Sub Attach(ByVal document As Document)
            _document = document
            If document IsNot Nothing Then
                _startPos = document.OffsetToPosition(_start)
                _endPos = document.OffsetToPosition(EndOffset)
            End If
        End Sub

        Public Overrides Function ToString() As String
            Return Key & "[" & _start & "-" & EndOffset & "]"
        End Function
    End Class

    ''' <summary>A token that carries its key and ID as given.</summary>
    Public Class DefaultToken
        Inherits TokenBase

        Private _key As String
        Private _id As Integer
        Private _whitespace As Boolean
        Private _lineTerminator As Boolean

        Public Sub New(ByVal startOffset As Integer, ByVal length As Integer, ByVal key As String, ByVal id As Integer, ByVal isWhitespace As Boolean, ByVal isLineTerminator As Boolean)
            MyBase.New(startOffset, length)
            _key = key
            _id = id
            _whitespace = isWhitespace
            _lineTerminator = isLineTerminator
        End Sub

        Public Overrides ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property

        Public Overrides ReadOnly Property ID() As Integer
            Get
                Return _id
            End Get
        End Property

        Public Overrides ReadOnly Property IsWhitespace() As Boolean
            Get
                Return _whitespace
            End Get
        End Property

        Public Overrides ReadOnly Property IsLineTerminator() As Boolean
            Get
                Return _lineTerminator
            End Get
        End Property
    End Class

    ''' <summary>The tokens of a document, in offset order, covering every character.</summary>
    Public Class TokenCollection
        Implements IEnumerable

        Private _list As New List(Of TokenBase)
        Private _document As Document

        Friend Sub New(ByVal document As Document, ByVal tokens As List(Of TokenBase))
            _document = document
            _list = tokens
        End Sub

        Public ReadOnly Property Document() As Document
            Get
                Return _document
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As TokenBase
            Get
                Return _list(index)
            End Get
        End Property

        ''' <summary>Index of the token that contains the offset (the last token for the end).</summary>
        Public Function IndexOf(ByVal offset As Integer) As Integer
            If _list.Count = 0 Then Return -1
            If offset >= _list(_list.Count - 1).EndOffset Then Return _list.Count - 1
            If offset <= 0 Then Return 0
            Dim lo As Integer = 0, hi As Integer = _list.Count - 1
            While lo <= hi
                Dim mid As Integer = (lo + hi) \ 2
                Dim t As TokenBase = _list(mid)
                If offset < t.StartOffset Then
                    hi = mid - 1
                ElseIf offset >= t.EndOffset Then
                    lo = mid + 1
                Else
                    Return mid
                End If
            End While
            Return Math.Max(0, Math.Min(lo, _list.Count - 1))
        End Function

        Public Function IndexOf(ByVal token As IToken) As Integer
            Return _list.IndexOf(TryCast(token, TokenBase))
        End Function

        Public Function GetTokenAtOffset(ByVal offset As Integer) As TokenBase
            Dim i As Integer = IndexOf(offset)
            If i < 0 Then Return Nothing
            Return _list(i)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function

        Friend ReadOnly Property List() As List(Of TokenBase)
            Get
                Return _list
            End Get
        End Property
    End Class

    ''' <summary>A cursor over the tokens of a document.</summary>
    Public Class TokenStream
        Private _tokens As TokenCollection
        Private _position As Integer

        Friend Sub New(ByVal tokens As TokenCollection, ByVal index As Integer)
            _tokens = tokens
            _position = Math.Max(0, index)
        End Sub

        Public ReadOnly Property Document() As Document
            Get
                Return _tokens.Document
            End Get
        End Property

        ''' <summary>The index of the token the next Read returns.</summary>
        Public Property Position() As Integer
            Get
                Return _position
            End Get
            Set(ByVal value As Integer)
                _position = Math.Max(0, Math.Min(value, _tokens.Count))
            End Set
        End Property

        Public ReadOnly Property Length() As Integer
            Get
                Return _tokens.Count
            End Get
        End Property

        ''' <summary>True once the stream has read the last token.</summary>
        Public ReadOnly Property IsDocumentEnd() As Boolean
            Get
                Return _position >= _tokens.Count
            End Get
        End Property

        Public ReadOnly Property IsDocumentStart() As Boolean
            Get
                Return _position <= 0
            End Get
        End Property

        ''' <summary>Returns the next token and moves past it; at the end returns the last token.</summary>
        Public Function Read() As TokenBase
            If _tokens.Count = 0 Then Return Nothing
            If _position >= _tokens.Count Then Return _tokens(_tokens.Count - 1)
            Dim t As TokenBase = _tokens(_position)
            _position += 1
            Return t
        End Function

        ''' <summary>Returns the token before the position and moves back onto it.</summary>
        Public Function ReadReverse() As TokenBase
            If _tokens.Count = 0 Then Return Nothing
            If _position <= 0 Then
                _position = 0
                Return _tokens(0)
            End If
            _position -= 1
            Return _tokens(_position)
        End Function

        Public Function Peek() As TokenBase
            If _tokens.Count = 0 Then Return Nothing
            If _position >= _tokens.Count Then Return _tokens(_tokens.Count - 1)
            Return _tokens(_position)
        End Function

        Public Function PeekReverse() As TokenBase
            If _tokens.Count = 0 Then Return Nothing
            If _position <= 0 Then Return _tokens(0)
            Return _tokens(_position - 1)
        End Function

        ''' <summary>
        ''' Moves to the next (or previous) token with the key. When found, the position is on it
        ''' (Peek returns it) and True is returned; otherwise the position is unchanged.
        ''' </summary>
        Public Function Find(ByVal key As String, ByVal forward As Boolean) As Boolean
            If forward Then
                For i As Integer = _position To _tokens.Count - 1
                    If _tokens(i).Key = key Then
                        _position = i
                        Return True
                    End If
                Next
            Else
                For i As Integer = Math.Min(_position, _tokens.Count) - 1 To 0 Step -1
                    If _tokens(i).Key = key Then
                        _position = i
                        Return True
                    End If
                Next
            End If
            Return False
        End Function

        Public Function Find(ByVal key As String) As Boolean
            Return Find(key, True)
        End Function
    End Class

    ''' <summary>A cursor over a document that knows the token at its offset.</summary>
    Public Class TextStream
        Private _document As Document
        Private _offset As Integer

        Friend Sub New(ByVal document As Document, ByVal offset As Integer)
            _document = document
            Me.Offset = offset
        End Sub

        Public Property Offset() As Integer
            Get
                Return _offset
            End Get
            Set(ByVal value As Integer)
                _offset = Math.Max(0, Math.Min(value, _document.Length))
            End Set
        End Property

        Public ReadOnly Property Token() As TokenBase
            Get
                Return _document.Tokens.GetTokenAtOffset(_offset)
            End Get
        End Property

        ''' <summary>Moves to the start of the first token at or after the offset that is not whitespace.</summary>
        Public Sub GoToNextNonWhitespaceToken()
            Dim i As Integer = _document.Tokens.IndexOf(_offset)
            If i < 0 Then Return
            If _document.Tokens(i).StartOffset < _offset Then i += 1
            While i < _document.Tokens.Count
                Dim t As TokenBase = _document.Tokens(i)
                If Not (t.IsWhitespace OrElse t.IsLineTerminator) OrElse (t.Length > 0 AndAlso _document.GetTokenText(t).Trim().Length > 0) Then
                    Offset = t.StartOffset
                    Return
                End If
                i += 1
            End While
            Offset = _document.Length
        End Sub

        Public Sub GoToNextDocumentLineStart()
            Dim line As Integer = _document.OffsetToPosition(_offset).Line
            If line + 1 < _document.Lines.Count Then
                Offset = _document.Lines(line + 1).StartOffset
            Else
                Offset = _document.Length
            End If
        End Sub
    End Class

End Namespace
