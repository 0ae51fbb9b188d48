' Stand-in for the ActiproSoftware editor library: languages, styles, word breaks, triggers, outlining.
Imports System.Text.RegularExpressions
Imports ActiproSoftware.ComponentModel

Namespace ActiproSoftware.SyntaxEditor

    ''' <summary>The base of every language: lexing, outlining, formatting and IntelliPrompt hooks.</summary>
    Public MustInherit Class SyntaxLanguage
        Private _key As String = "PlainText"
        Private _styles As New HighlightingStyleCollection
        Private _triggers As New TriggerCollection
        Private _wordBreakFinder As IWordBreakFinder

        Private Shared _plainText As SyntaxLanguage

        Protected Sub New()
            _styles.Add(New HighlightingStyle("DefaultStyle", "Default", Color.Empty, Color.Empty))
        End Sub

        Protected Sub New(ByVal key As String)
            Me.New()
            _key = key
        End Sub

        Friend Shared ReadOnly Property PlainText() As SyntaxLanguage
            Get
                If _plainText Is Nothing Then _plainText = New PlainTextSyntaxLanguage()
                Return _plainText
            End Get
        End Property

        Public Property Key() As String
            Get
                Return _key
            End Get
            Set(ByVal value As String)
                _key = value
            End Set
        End Property

        ''' <summary>While True, changes to the definition are batched; setting False makes documents lex again.</summary>
        Public Property IsUpdating() As Boolean
            Get
                Return _isUpdating
            End Get
            Set(ByVal value As Boolean)
                _isUpdating = value
                If Not value Then _version += 1
            End Set
        End Property
        Private _isUpdating As Boolean
        Private _version As Integer

        ''' <summary>Counts finished updates, so documents know when to lex again.</summary>
        Friend ReadOnly Property Version() As Integer
            Get
                Return _version
            End Get
        End Property
        Public Property ExampleText As String
        Public Property Tag As Object

        Public ReadOnly Property HighlightingStyles() As HighlightingStyleCollection
            Get
                Return _styles
            End Get
        End Property

        Public ReadOnly Property Triggers() As TriggerCollection
            Get
                Return _triggers
            End Get
        End Property

        Public Overridable ReadOnly Property WordBreakFinder() As IWordBreakFinder
            Get
                If _wordBreakFinder Is Nothing Then _wordBreakFinder = New DefaultWordBreakFinder()
                Return _wordBreakFinder
            End Get
        End Property

        Public Overridable ReadOnly Property IntelliPromptCodeSnippetsSupported() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property IntelliPromptMemberListSupported() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property IntelliPromptParameterInfoSupported() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property IntelliPromptQuickInfoSupported() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property FormattingSupported() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>Lexes the range and hands every token to the target; returns the range lexed.</summary>
        Public Overridable Function PerformLexicalParse(ByVal document As Document, ByVal parseTextRange As TextRange, ByVal parseTarget As ILexicalParseTarget) As TextRange
            For Each t As TokenBase In PlainTokens(document.Text, 0, document.Length)
                parseTarget.OnTokenParsed(t)
            Next
            Return New TextRange(0, document.Length)
        End Function

        Public Overridable Sub PerformSemanticParse(ByVal document As Document, ByVal parseTextRange As TextRange, ByVal flags As SemanticParseFlags)
        End Sub

        Public Overridable Function PerformAutomaticOutlining(ByVal document As Document, ByVal parseTextRange As TextRange) As TextRange
            Return parseTextRange
        End Function

        Public Overridable Sub SetOutliningNodeCollapsedText(ByVal node As OutliningNode)
            node.CollapsedText = "..."
        End Sub

        Public Overridable Sub FormatTextRange(ByVal document As Document, ByVal textRange As TextRange)
        End Sub

        ''' <summary>Formats the whole document.</summary>
        Public Sub FormatDocument(ByVal document As Document)
            FormatTextRange(document, New TextRange(0, document.Length))
        End Sub

        ''' <summary>The mark that starts a line comment.</summary>
        Public Property LineCommentDelimiter As String = "#"

        ''' <summary>The lexical states of a dynamic language (empty for others).</summary>
        Public ReadOnly Property LexicalStates() As Addons.Dynamic.DynamicLexicalStateCollection
            Get
                Return _lexicalStates
            End Get
        End Property
        Private _lexicalStates As New Addons.Dynamic.DynamicLexicalStateCollection

        Public Overridable Function ShowIntelliPromptInsertSnippetPopup(ByVal syntaxEditor As SyntaxEditor, ByVal labelText As String, ByVal type As CodeSnippetTypes) As Boolean
            If Not IntelliPromptCodeSnippetsSupported Then Return False
            Return syntaxEditor.IntelliPrompt.CodeSnippets.ShowInsertSnippetPopup(labelText, type)
        End Function

        Public Overridable Function ShowIntelliPromptMemberList(ByVal syntaxEditor As SyntaxEditor) As Boolean
            Return False
        End Function

        Public Overridable Function ShowIntelliPromptParameterInfo(ByVal syntaxEditor As SyntaxEditor) As Boolean
            Return False
        End Function

        Public Overridable Function ShowIntelliPromptQuickInfo(ByVal syntaxEditor As SyntaxEditor) As Boolean
            Return False
        End Function

        ''' <summary>The style a token is drawn with.</summary>
        Public Overridable Function GetTokenStyle(ByVal token As IToken) As HighlightingStyle
            Dim tb As TokenBase = TryCast(token, TokenBase)
            If tb IsNot Nothing AndAlso tb.HighlightingStyle IsNot Nothing Then Return tb.HighlightingStyle
            Return _styles("DefaultStyle")
        End Function

        ''' <summary>Splits plain text into whitespace, line feed, word and single-character tokens.</summary>
        Friend Shared Function PlainTokens(ByVal text As String, ByVal startOffset As Integer, ByVal endOffset As Integer) As List(Of TokenBase)
            Dim list As New List(Of TokenBase)
            Dim i As Integer = startOffset
            While i < endOffset
                Dim c As Char = text.Chars(i)
                Dim j As Integer = i + 1
                If c = ChrW(10) Then
                    list.Add(New DefaultToken(i, 1, "LineTerminatorToken", 0, True, True))
                ElseIf c = " "c OrElse c = vbTab Then
                    While j < endOffset AndAlso (text.Chars(j) = " "c OrElse text.Chars(j) = vbTab)
                        j += 1
                    End While
                    list.Add(New DefaultToken(i, j - i, "WhitespaceToken", 0, True, False))
                ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c Then
                    While j < endOffset AndAlso (Char.IsLetterOrDigit(text.Chars(j)) OrElse text.Chars(j) = "_"c)
                        j += 1
                    End While
                    list.Add(New DefaultToken(i, j - i, "DefaultToken", 0, False, False))
                Else
                    list.Add(New DefaultToken(i, 1, "DefaultToken", 0, False, False))
                End If
                i = j
            End While
            Return list
        End Function

        Public Overrides Function ToString() As String
            Return _key
        End Function
    End Class

    Friend Class PlainTextSyntaxLanguage
        Inherits SyntaxLanguage
        Public Sub New()
            MyBase.New("PlainText")
        End Sub
    End Class

    ''' <summary>A language that can be merged with others; the dynamic languages build on it.</summary>
    Public MustInherit Class MergableSyntaxLanguage
        Inherits SyntaxLanguage

        Protected Sub New()
            MyBase.New()
        End Sub

        Protected Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub
    End Class

#Region "Styles"

    Public Class HighlightingStyle
        Private _key As String
        Private _name As String

        Public Sub New(ByVal key As String, ByVal name As String, ByVal foreColor As Color, ByVal backColor As Color)
            _key = key
            _name = name
            Me.ForeColor = foreColor
            Me.BackColor = backColor
        End Sub

        Public Sub New(ByVal key As String, ByVal name As String, ByVal foreColor As Color, ByVal backColor As Color, ByVal bold As DefaultableBoolean, ByVal italic As DefaultableBoolean, ByVal underlineStyle As HighlightingStyleLineStyle)
            Me.New(key, name, foreColor, backColor)
            Me.Bold = bold
            Me.Italic = italic
            Me.UnderlineStyle = underlineStyle
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property

        Public Property Name() As String
            Get
                Return If(_name, _key)
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Property ForeColor As Color
        Public Property BackColor As Color
        Public Property Bold As DefaultableBoolean
        Public Property Italic As DefaultableBoolean
        Public Property UnderlineStyle As HighlightingStyleLineStyle
        Public Property UnderlineColor As Color
        Public Property BorderColor As Color
        Public Property Cursor As Cursor
        Public Property FontFamilyName As String
        Public Property FontSize As Single

        Friend ReadOnly Property IsUnderlined() As Boolean
            Get
                Return UnderlineStyle <> HighlightingStyleLineStyle.None AndAlso UnderlineStyle <> HighlightingStyleLineStyle.Default
            End Get
        End Property
    End Class

    Public Class HighlightingStyleCollection
        Implements IEnumerable

        Private _list As New List(Of HighlightingStyle)

        Public Function Add(ByVal style As HighlightingStyle) As Integer
            Dim i As Integer = IndexOf(style.Key)
            If i >= 0 Then
                _list(i) = style
                Return i
            End If
            _list.Add(style)
            Return _list.Count - 1
        End Function

        Public Function IndexOf(ByVal key As String) As Integer
            For i As Integer = 0 To _list.Count - 1
                If String.Equals(_list(i).Key, key, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Function Contains(ByVal key As String) As Boolean
            Return IndexOf(key) >= 0
        End Function

        Default Public ReadOnly Property Item(ByVal key As String) As HighlightingStyle
            Get
                Dim i As Integer = IndexOf(key)
                If i < 0 Then Return Nothing
                Return _list(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As HighlightingStyle
            Get
                Return _list(index)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Sub Clear()
            _list.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>Collects what indicators ask for when a range of text is drawn.</summary>
    Public Class HighlightingStyleResolver
        Public Property ForeColor As Color
        Public Property BackColor As Color
        Public Property BorderColor As Color
        Public Property BorderStyle As HighlightingStyleLineStyle
        Public Property BorderCornerStyle As HighlightingStyleBorderCornerStyle
        Public Property UnderlineColor As Color
        Public Property UnderlineStyle As HighlightingStyleLineStyle
        Public Property Bold As Boolean
        Public Property Italic As Boolean

        Public Sub SetForeColor(ByVal color As Color)
            ForeColor = color
        End Sub

        Public Sub SetBackColor(ByVal color As Color)
            BackColor = color
        End Sub

        Public Sub ApplyBorder(ByVal color As Color, ByVal lineStyle As HighlightingStyleLineStyle, ByVal cornerStyle As HighlightingStyleBorderCornerStyle)
            BorderColor = color
            BorderStyle = lineStyle
            BorderCornerStyle = cornerStyle
        End Sub

        Public Sub ApplyUnderline(ByVal color As Color, ByVal lineStyle As HighlightingStyleLineStyle)
            UnderlineColor = color
            UnderlineStyle = lineStyle
        End Sub
    End Class

#End Region

#Region "Word breaks"

    Public Interface IWordBreakFinder
        Function GetWordRange(ByVal text As String, ByVal offset As Integer) As TextRange
        Function IsWordCharacter(ByVal c As Char) As Boolean
    End Interface

    ''' <summary>Words are letters, digits, underscores and the additional characters.</summary>
    Public Class DefaultWordBreakFinder
        Implements IWordBreakFinder

        Private _additional As New List(Of Char)

        Public ReadOnly Property WordContainsAdditionalCharacters() As List(Of Char)
            Get
                Return _additional
            End Get
        End Property

        Public Function IsWordCharacter(ByVal c As Char) As Boolean Implements IWordBreakFinder.IsWordCharacter
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse _additional.Contains(c)
        End Function

        ''' <summary>The word that holds the offset, or the one that ends at it.</summary>
        Public Function GetWordRange(ByVal text As String, ByVal offset As Integer) As TextRange Implements IWordBreakFinder.GetWordRange
            offset = Math.Max(0, Math.Min(offset, text.Length))
            Dim s As Integer = offset, e As Integer = offset
            While s > 0 AndAlso IsWordCharacter(text.Chars(s - 1))
                s -= 1
            End While
            While e < text.Length AndAlso IsWordCharacter(text.Chars(e))
                e += 1
            End While
            Return New TextRange(s, e)
        End Function
    End Class

#End Region

#Region "Triggers"

    Public MustInherit Class Trigger
        Private _key As String
        Private _states As New List(Of Object)

        Protected Sub New(ByVal key As String)
            _key = key
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property

        ''' <summary>The lexical states in which the trigger fires; empty means everywhere.</summary>
        Public ReadOnly Property ValidLexicalStates() As List(Of Object)
            Get
                Return _states
            End Get
        End Property

        Friend Function IsValidIn(ByVal state As ILexicalState) As Boolean
            If _states.Count = 0 Then Return True
            For Each s As Object In _states
                If s Is state Then Return True
                Dim ls As ILexicalState = TryCast(s, ILexicalState)
                If ls IsNot Nothing AndAlso state IsNot Nothing AndAlso ls.Key = state.Key Then Return True
            Next
            Return False
        End Function
    End Class

    ''' <summary>Fires when the character is typed.</summary>
    Public Class KeyPressTrigger
        Inherits Trigger

        Private _char As Char
        Private _ignoreCase As Boolean

        Public Sub New(ByVal key As String, ByVal ignoreCase As Boolean, ByVal character As Char)
            MyBase.New(key)
            _ignoreCase = ignoreCase
            _char = character
        End Sub

        Public ReadOnly Property Character() As Char
            Get
                Return _char
            End Get
        End Property

        Friend Function Matches(ByVal c As Char) As Boolean
            If _ignoreCase Then Return Char.ToLowerInvariant(c) = Char.ToLowerInvariant(_char)
            Return c = _char
        End Function
    End Class

    Public Class TriggerCollection
        Implements IEnumerable

        Private _list As New List(Of Trigger)

        Public Function Add(ByVal trigger As Trigger) As Integer
            _list.Add(trigger)
            Return _list.Count - 1
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Trigger
            Get
                Return _list(index)
            End Get
        End Property

        Public Sub Clear()
            _list.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

#End Region

#Region "Outlining"

    Public Class OutliningManager
        Private _document As Document
        Private _mode As OutliningMode = OutliningMode.None
        Private _root As OutliningNode

        Friend Sub New(ByVal document As Document)
            _document = document
            _root = New OutliningNode(document, Nothing, 0, 0, Nothing)
        End Sub

        Public Property Mode() As OutliningMode
            Get
                Return _mode
            End Get
            Set(ByVal value As OutliningMode)
                If _mode <> value Then
                    _mode = value
                    _root = New OutliningNode(_document, Nothing, 0, _document.Length, Nothing)
                    If value = OutliningMode.Automatic Then _document.Reparse()
                End If
            End Set
        End Property

        Public ReadOnly Property RootNode() As OutliningNode
            Get
                Return _root
            End Get
        End Property

        ''' <summary>Expands every node that holds the offset.</summary>
        Public Sub EnsureVisible(ByVal offset As Integer)
            Dim n As OutliningNode = _root.FindNodeRecursive(offset)
            While n IsNot Nothing AndAlso n IsNot _root
                n.Expanded = True
                n = n.ParentNode
            End While
        End Sub

        Public Sub EnsureVisible(ByVal range As TextRange)
            EnsureVisible(range.FirstOffset)
            EnsureVisible(range.LastOffset)
        End Sub

        ''' <summary>Replaces the tree; nodes with the same range and key keep their collapsed state.</summary>
        Friend Sub SetRoot(ByVal root As OutliningNode)
            Dim collapsed As New HashSet(Of String)
            For Each n As OutliningNode In _root.Descendants()
                If Not n.Expanded Then collapsed.Add(n.StartOffset & ":" & n.EndOffset & ":" & Convert.ToString(n.ParseData))
            Next
            For Each n As OutliningNode In root.Descendants()
                If collapsed.Contains(n.StartOffset & ":" & n.EndOffset & ":" & Convert.ToString(n.ParseData)) Then n.SetExpanded(False)
            Next
            _root = root
        End Sub
    End Class

    ''' <summary>A range of the document that can be collapsed; holds its child nodes.</summary>
    Public Class OutliningNode
        Implements IEnumerable

        Private _document As Document
        Private _parent As OutliningNode
        Private _children As New List(Of OutliningNode)
        Private _start As Integer
        Private _end As Integer
        Private _expanded As Boolean = True
        Private _parseData As Object
        Private _collapsedText As String = "..."

        Friend Sub New(ByVal document As Document, ByVal parent As OutliningNode, ByVal startOffset As Integer, ByVal endOffset As Integer, ByVal parseData As Object)
            _document = document
            _parent = parent
            _start = startOffset
            _end = endOffset
            _parseData = parseData
        End Sub

        Public ReadOnly Property Document() As Document
            Get
                Return _document
            End Get
        End Property

        Public ReadOnly Property ParentNode() As OutliningNode
            Get
                Return _parent
            End Get
        End Property

        Public ReadOnly Property StartOffset() As Integer
            Get
                Return _start
            End Get
        End Property

        Public Property EndOffset() As Integer
            Get
                Return _end
            End Get
            Friend Set(ByVal value As Integer)
                _end = value
            End Set
        End Property

        Public ReadOnly Property TextRange() As TextRange
            Get
                Return New TextRange(_start, _end)
            End Get
        End Property

        Public ReadOnly Property Text() As String
            Get
                Return _document.GetSubstring(TextRange)
            End Get
        End Property

        Public ReadOnly Property StartLine() As Integer
            Get
                Return _document.OffsetToPosition(_start).Line
            End Get
        End Property

        Public ReadOnly Property EndLine() As Integer
            Get
                Return _document.OffsetToPosition(_end).Line
            End Get
        End Property

        ''' <summary>The outlining key the node was started with.</summary>
        Public Property ParseData() As Object
            Get
                Return _parseData
            End Get
            Set(ByVal value As Object)
                _parseData = value
            End Set
        End Property

        Public Property CollapsedText() As String
            Get
                Return _collapsedText
            End Get
            Set(ByVal value As String)
                _collapsedText = value
            End Set
        End Property

        Public Property Expanded() As Boolean
            Get
                Return _expanded
            End Get
            Set(ByVal value As Boolean)
                If _expanded <> value Then
                    _expanded = value
                    _document.OnOutliningNodeExpandedChanged(Me)
                End If
            End Set
        End Property

        Friend Sub SetExpanded(ByVal value As Boolean)
            _expanded = value
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _children.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As OutliningNode
            Get
                Return _children(index)
            End Get
        End Property

        Public ReadOnly Property Level() As Integer
            Get
                Dim n As Integer = 0
                Dim p As OutliningNode = _parent
                While p IsNot Nothing
                    n += 1
                    p = p.ParentNode
                End While
                Return n
            End Get
        End Property

        Friend Sub AddChild(ByVal node As OutliningNode)
            _children.Add(node)
        End Sub

        Public Sub ToggleExpansion()
            Expanded = Not _expanded
        End Sub

        Public Sub CollapseDescendants()
            For Each n As OutliningNode In Descendants()
                n.Expanded = False
            Next
        End Sub

        ''' <summary>Collapses the descendants started with the outlining key.</summary>
        Public Sub CollapseDescendants(ByVal key As String)
            For Each n As OutliningNode In Descendants()
                If String.Equals(Convert.ToString(n.ParseData), key) Then n.Expanded = False
            Next
        End Sub

        Public Sub ExpandDescendants()
            For Each n As OutliningNode In Descendants()
                n.Expanded = True
            Next
        End Sub

        ''' <summary>The deepest node that holds the offset (this node when no child does).</summary>
        Public Function FindNodeRecursive(ByVal offset As Integer) As OutliningNode
            For Each c As OutliningNode In _children
                If offset >= c.StartOffset AndAlso offset <= c.EndOffset Then Return c.FindNodeRecursive(offset)
            Next
            Return Me
        End Function

        Friend Function Descendants() As List(Of OutliningNode)
            Dim list As New List(Of OutliningNode)
            For Each c As OutliningNode In _children
                list.Add(c)
                list.AddRange(c.Descendants())
            Next
            Return list
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _children.GetEnumerator()
        End Function
    End Class

#End Region

End Namespace
