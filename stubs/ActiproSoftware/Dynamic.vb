' Stand-in for the ActiproSoftware editor library: the dynamic (definition driven) languages and their lexer.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports ActiproSoftware.ComponentModel

Namespace ActiproSoftware.SyntaxEditor

    Public Enum CaseSensitivity
        Insensitive = 0
        Sensitive = 1
        AutoCorrect = 2
    End Enum

End Namespace

Namespace ActiproSoftware.SyntaxEditor.Addons.Dynamic

    Public Enum LexicalPatternType
        Simple = 0
        Explicit = 0
        Regex = 1
    End Enum

    Public Class LexicalPattern
        Private _pattern As String

        Public Sub New(ByVal pattern As String)
            _pattern = If(pattern, "")
        End Sub

        Public Property Pattern() As String
            Get
                Return _pattern
            End Get
            Set(ByVal value As String)
                _pattern = If(value, "")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Patterns that give one kind of token: explicit words or regular expressions, with an
    ''' optional look-behind and look-ahead. Regex whitespace is not significant; {Name} macros
    ''' expand to character classes.
    ''' </summary>
    Public Class LexicalPatternGroup
        Private _type As LexicalPatternType
        Private _tokenKey As String
        Private _key As String
        Private _style As HighlightingStyle
        Private _patterns As New List(Of LexicalPattern)
        Private _lookAhead As String
        Private _lookBehind As String
        Private _tokenID As Integer
        Private _hasTokenID As Boolean
        Private _case As CaseSensitivity = CaseSensitivity.Insensitive
        Private _regex As Regex

        Public Sub New(ByVal type As LexicalPatternType, ByVal tokenKey As String, ByVal style As HighlightingStyle)
            _type = type
            _tokenKey = tokenKey
            _key = tokenKey
            _style = style
        End Sub

        Public Sub New(ByVal type As LexicalPatternType, ByVal tokenKey As String, ByVal style As HighlightingStyle, ByVal pattern As String)
            Me.New(type, tokenKey, style)
            If pattern IsNot Nothing Then _patterns.Add(New LexicalPattern(pattern))
        End Sub

        Public Sub New(ByVal type As LexicalPatternType, ByVal tokenKey As String, ByVal style As HighlightingStyle, ByVal pattern As String, ByVal lookAheadPattern As String)
            Me.New(type, tokenKey, style, pattern)
            _lookAhead = lookAheadPattern
        End Sub

        Public ReadOnly Property Type() As LexicalPatternType
            Get
                Return _type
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

        Public Property TokenKey() As String
            Get
                Return _tokenKey
            End Get
            Set(ByVal value As String)
                _tokenKey = value
            End Set
        End Property

        Public Property TokenID() As Integer
            Get
                Return _tokenID
            End Get
            Set(ByVal value As Integer)
                _tokenID = value
                _hasTokenID = True
            End Set
        End Property

        Friend ReadOnly Property HasTokenID() As Boolean
            Get
                Return _hasTokenID
            End Get
        End Property

        Public Property HighlightingStyle() As HighlightingStyle
            Get
                Return _style
            End Get
            Set(ByVal value As HighlightingStyle)
                _style = value
            End Set
        End Property

        Public Property IsWhitespace As Boolean
        Public Property StartBracket As LexicalPatternGroup
        Public Property EndBracket As LexicalPatternGroup

        Public Property LookAheadPattern() As String
            Get
                Return _lookAhead
            End Get
            Set(ByVal value As String)
                _lookAhead = value
                _regex = Nothing
            End Set
        End Property

        Public Property LookBehindPattern() As String
            Get
                Return _lookBehind
            End Get
            Set(ByVal value As String)
                _lookBehind = value
                _regex = Nothing
            End Set
        End Property

        Public Property CaseSensitivity() As CaseSensitivity
            Get
                Return _case
            End Get
            Set(ByVal value As CaseSensitivity)
                _case = value
                _regex = Nothing
            End Set
        End Property

        Public ReadOnly Property Patterns() As List(Of LexicalPattern)
            Get
                Return _patterns
            End Get
        End Property

        Public Function Add(ByVal pattern As LexicalPattern) As Integer
            _patterns.Add(pattern)
            _regex = Nothing
            Return _patterns.Count - 1
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return _patterns.Count
            End Get
        End Property

        Public Sub Clear()
            _patterns.Clear()
            _regex = Nothing
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As LexicalPattern
            Get
                Return _patterns(index)
            End Get
        End Property

        ''' <summary>The length of the match at the offset, or -1.</summary>
        Friend Function MatchAt(ByVal text As String, ByVal offset As Integer, ByVal macros As Dictionary(Of String, String)) As Integer
            If _regex Is Nothing Then _regex = Build(macros)
            If _regex Is Nothing Then Return -1
            Dim m As Match = _regex.Match(text, offset)
            If m.Success AndAlso m.Index = offset AndAlso m.Length > 0 Then Return m.Length
            Return -1
        End Function

        Private Function Build(ByVal macros As Dictionary(Of String, String)) As Regex
            Dim alternatives As New List(Of String)
            If _type = LexicalPatternType.Simple Then
                Dim words As New List(Of String)
                For Each p As LexicalPattern In _patterns
                    If p.Pattern.Length > 0 AndAlso Not words.Contains(p.Pattern) Then words.Add(p.Pattern)
                Next
                ' Longer words first, so "foreach" is tried before "for".
                words.Sort(Function(a, b) b.Length.CompareTo(a.Length))
                For Each w As String In words
                    alternatives.Add(Regex.Escape(w))
                Next
            Else
                For Each p As LexicalPattern In _patterns
                    If p.Pattern.Length > 0 Then alternatives.Add(ConvertPattern(p.Pattern, macros))
                Next
            End If
            If alternatives.Count = 0 Then Return Nothing
            Dim sb As New StringBuilder("\G")
            If Not String.IsNullOrEmpty(_lookBehind) Then sb.Append("(?<=").Append(ConvertPattern(_lookBehind, macros)).Append(")")
            sb.Append("(?:").Append(String.Join("|", alternatives.Select(Function(a) "(?:" & a & ")").ToArray())).Append(")")
            If Not String.IsNullOrEmpty(_lookAhead) Then sb.Append("(?=").Append(ConvertPattern(_lookAhead, macros)).Append(")")
            Dim options As RegexOptions = RegexOptions.CultureInvariant Or RegexOptions.Multiline
            If _case <> CaseSensitivity.Sensitive Then options = options Or RegexOptions.IgnoreCase
            Try
                Return New Regex(sb.ToString(), options)
            Catch ex As ArgumentException
                Trace.WriteLine("Bad pattern in " & _tokenKey & ": " & ex.Message)
                Return Nothing
            End Try
        End Function

        ''' <summary>Expands macros and drops unescaped whitespace outside character classes.</summary>
        Friend Shared Function ConvertPattern(ByVal pattern As String, ByVal macros As Dictionary(Of String, String)) As String
            Dim sb As New StringBuilder
            Dim inClass As Boolean = False
            Dim i As Integer = 0
            While i < pattern.Length
                Dim c As Char = pattern.Chars(i)
                If c = "\"c AndAlso i + 1 < pattern.Length Then
                    sb.Append(c).Append(pattern.Chars(i + 1))
                    i += 2
                    Continue While
                End If
                If Not inClass AndAlso c = "{"c Then
                    Dim close As Integer = pattern.IndexOf("}"c, i)
                    If close > i Then
                        Dim name As String = pattern.Substring(i + 1, close - i - 1)
                        If macros.ContainsKey(name) Then
                            sb.Append(macros(name))
                            i = close + 1
                            Continue While
                        End If
                    End If
                End If
                If c = "["c AndAlso Not inClass Then
                    inClass = True
                ElseIf c = "]"c AndAlso inClass Then
                    inClass = False
                ElseIf Not inClass AndAlso (c = " "c OrElse c = vbTab OrElse c = vbCr OrElse c = vbLf) Then
                    i += 1
                    Continue While
                ElseIf Not inClass AndAlso c = "#"c Then
                    sb.Append("\#")
                    i += 1
                    Continue While
                End If
                sb.Append(c)
                i += 1
            End While
            Return sb.ToString()
        End Function
    End Class

    Public Class LexicalPatternGroupCollection
        Implements IEnumerable

        Private _list As New List(Of LexicalPatternGroup)

        Public Function Add(ByVal group As LexicalPatternGroup) As Integer
            _list.Add(group)
            Return _list.Count - 1
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As LexicalPatternGroup
            Get
                Return _list(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As LexicalPatternGroup
            Get
                Return _list.FirstOrDefault(Function(g) g.Key = key)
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

    ''' <summary>The start and end patterns that enter and leave a lexical state.</summary>
    Public Class DynamicLexicalScope
        Public Property StartLexicalPatternGroup As LexicalPatternGroup
        Public Property EndLexicalPatternGroup As LexicalPatternGroup
        Public Property IsAncestorEndScopeCheckEnabled As Boolean = True
    End Class

    ''' <summary>A state of the lexer: its own pattern groups and the child states it can enter.</summary>
    Public Class DynamicLexicalState
        Implements ILexicalState

        Private _key As String
        Private _groups As New LexicalPatternGroupCollection
        Private _scopes As New List(Of DynamicLexicalScope)
        Private _children As New List(Of DynamicLexicalState)

        Public Sub New(ByVal key As String)
            _key = key
        End Sub

        Public Sub New(ByVal id As Integer, ByVal key As String)
            ' The id argument is dropped, so this stub state carries no numeric ID, while
            ' SyntaxEditor's DynamicLexicalState keeps the ID given to this constructor.
            Me.New(key)
        End Sub

        Public ReadOnly Property Key() As String Implements ILexicalState.Key
            Get
                Return _key
            End Get
        End Property

        Public Property DefaultTokenKey As String
        Public Property DefaultTokenID As Integer
        Public Property DefaultHighlightingStyle As HighlightingStyle

        Public ReadOnly Property LexicalPatternGroups() As LexicalPatternGroupCollection
            Get
                Return _groups
            End Get
        End Property

        Public ReadOnly Property LexicalScopes() As List(Of DynamicLexicalScope)
            Get
                Return _scopes
            End Get
        End Property

        Public ReadOnly Property ChildLexicalStates() As List(Of DynamicLexicalState)
            Get
                Return _children
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _key
        End Function
    End Class

    Public Class DynamicLexicalStateCollection
        Implements IEnumerable

        Private _list As New List(Of DynamicLexicalState)

        Public Function Add(ByVal state As DynamicLexicalState) As Integer
            If Not _list.Contains(state) Then _list.Add(state)
            Return _list.IndexOf(state)
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As DynamicLexicalState
            Get
                Return _list(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As DynamicLexicalState
            Get
                Return _list.FirstOrDefault(Function(s) s.Key = key)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>A token made by the dynamic lexer.</summary>
    Public Class DynamicToken
        Inherits TokenBase

        Private _key As String
        Private _id As Integer
        Private _state As DynamicLexicalState
        Private _group As LexicalPatternGroup
        Private _style As HighlightingStyle
        Private _whitespace As Boolean

        Public Sub New(ByVal startOffset As Integer, ByVal length As Integer, ByVal key As String, ByVal id As Integer, ByVal state As DynamicLexicalState, ByVal group As LexicalPatternGroup, ByVal style As HighlightingStyle, ByVal isWhitespace As Boolean)
            MyBase.New(startOffset, length)
            _key = key
            _id = id
            _state = state
            _group = group
            _style = style
            _whitespace = isWhitespace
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

        Public Overrides ReadOnly Property LexicalState() As ILexicalState
            Get
                Return _state
            End Get
        End Property

        Public ReadOnly Property LexicalPatternGroup() As LexicalPatternGroup
            Get
                Return _group
            End Get
        End Property

        Public Overrides ReadOnly Property HighlightingStyle() As HighlightingStyle
            Get
                Return _style
            End Get
        End Property

        Public Overrides ReadOnly Property IsWhitespace() As Boolean
            Get
                Return _whitespace
            End Get
        End Property

        Public Overrides ReadOnly Property IsLineTerminator() As Boolean
            Get
                Return Length = 1 AndAlso Document IsNot Nothing AndAlso StartOffset < Document.Length AndAlso Document.Chars(StartOffset) = ChrW(10) AndAlso _whitespace
            End Get
        End Property

        Public Overrides ReadOnly Property IsComment() As Boolean
            Get
                Return _key IsNot Nothing AndAlso _key.IndexOf("Comment", StringComparison.OrdinalIgnoreCase) >= 0
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A language defined by lexical states and pattern groups, built in code or loaded from a
    ''' definition file.
    ''' </summary>
    Public Class DynamicSyntaxLanguage
        Inherits MergableSyntaxLanguage

        Private _defaultState As DynamicLexicalState
        Private _macros As New Dictionary(Of String, String)
        Private _secure As Boolean

        Public Sub New()
            MyBase.New("Dynamic")
            AddStandardMacros()
        End Sub

        Public Sub New(ByVal key As String, ByVal secure As Boolean)
            MyBase.New(key)
            _secure = secure
            AddStandardMacros()
        End Sub

        Private Sub AddStandardMacros()
            _macros("WordMacro") = "[a-zA-Z_0-9]"
            _macros("NonWordMacro") = "[^a-zA-Z_0-9]"
            _macros("AlphaMacro") = "[a-zA-Z]"
            _macros("DigitMacro") = "[0-9]"
            _macros("HexDigitMacro") = "[0-9a-fA-F]"
            _macros("WhitespaceMacro") = "[ \t]"
            _macros("LineTerminatorMacro") = "\n"
            _macros("NonLineTerminatorMacro") = "[^\n]"
            _macros("LineTerminatorWhitespaceMacro") = "[ \t\n]"
            _macros("AllMacro") = "[\s\S]"
        End Sub

        Public ReadOnly Property Secure() As Boolean
            Get
                Return _secure
            End Get
        End Property

        Public ReadOnly Property Macros() As Dictionary(Of String, String)
            Get
                Return _macros
            End Get
        End Property

        Public Property DefaultLexicalState() As DynamicLexicalState
            Get
                If _defaultState Is Nothing Then
                    _defaultState = LexicalStates("DefaultState")
                    If _defaultState Is Nothing AndAlso LexicalStates.Count > 0 Then _defaultState = LexicalStates(0)
                End If
                Return _defaultState
            End Get
            Set(ByVal value As DynamicLexicalState)
                _defaultState = value
            End Set
        End Property

        Private Class Frame
            Public State As DynamicLexicalState
            Public Scope As DynamicLexicalScope
            Public Sub New(ByVal state As DynamicLexicalState, ByVal scope As DynamicLexicalScope)
                Me.State = state
                Me.Scope = scope
            End Sub
        End Class

        ''' <summary>Lexes the whole document from the default state.</summary>
        Public Overrides Function PerformLexicalParse(ByVal document As Document, ByVal parseTextRange As TextRange, ByVal parseTarget As ILexicalParseTarget) As TextRange
            ' The parseTextRange argument is ignored: every call lexes the whole document from the
            ' start in the default state and reports the full range as changed, whereas
            ' SyntaxEditor lexes incrementally from the edited range.
            Dim root As DynamicLexicalState = DefaultLexicalState
            If root Is Nothing Then Return MyBase.PerformLexicalParse(document, parseTextRange, parseTarget)
            Dim text As String = document.Text
            Dim stack As New List(Of Frame)
            stack.Add(New Frame(root, Nothing))
            Dim pos As Integer = 0
            Dim defaultStart As Integer = -1
            Dim defaultState As DynamicLexicalState = Nothing

            While pos < text.Length
                Dim frame As Frame = stack(stack.Count - 1)
                Dim len As Integer = -1
                Dim group As LexicalPatternGroup = Nothing
                Dim tokenState As DynamicLexicalState = frame.State
                Dim action As Integer = 0 ' 1 = pop to level, 2 = push

                Dim popTo As Integer = -1
                ' The end of the current scope, then the ends of enclosing scopes.
                For level As Integer = stack.Count - 1 To 1 Step -1
                    Dim f As Frame = stack(level)
                    If f.Scope IsNot Nothing AndAlso f.Scope.EndLexicalPatternGroup IsNot Nothing Then
                        len = f.Scope.EndLexicalPatternGroup.MatchAt(text, pos, _macros)
                        If len > 0 Then
                            group = f.Scope.EndLexicalPatternGroup
                            tokenState = f.State
                            popTo = level
                            action = 1
                            Exit For
                        End If
                    End If
                    If level = stack.Count - 1 AndAlso f.Scope IsNot Nothing AndAlso Not f.Scope.IsAncestorEndScopeCheckEnabled Then Exit For
                Next

                ' The scopes that enter child states.
                Dim pushState As DynamicLexicalState = Nothing
                Dim pushScope As DynamicLexicalScope = Nothing
                If action = 0 Then
                    For Each child As DynamicLexicalState In frame.State.ChildLexicalStates
                        For Each scope As DynamicLexicalScope In child.LexicalScopes
                            If scope.StartLexicalPatternGroup Is Nothing Then Continue For
                            len = scope.StartLexicalPatternGroup.MatchAt(text, pos, _macros)
                            If len > 0 Then
                                group = scope.StartLexicalPatternGroup
                                tokenState = child
                                pushState = child
                                pushScope = scope
                                action = 2
                                Exit For
                            End If
                        Next
                        If action = 2 Then Exit For
                    Next
                End If

                ' The pattern groups of the current state: the longest match wins, the earlier
                ' group on a tie.
                If action = 0 Then
                    For Each g As LexicalPatternGroup In frame.State.LexicalPatternGroups
                        Dim l As Integer = g.MatchAt(text, pos, _macros)
                        If l > len Then
                            len = l
                            group = g
                            action = 3
                        End If
                    Next
                End If

                If action = 0 Then
                    ' No pattern matches here: the character joins the state's default token.
                    If defaultStart < 0 OrElse defaultState IsNot frame.State Then
                        FlushDefault(parseTarget, defaultStart, pos, defaultState)
                        defaultStart = pos
                        defaultState = frame.State
                    End If
                    pos += 1
                    Continue While
                End If

                FlushDefault(parseTarget, defaultStart, pos, defaultState)
                defaultStart = -1
                Dim id As Integer = If(group.HasTokenID, group.TokenID, tokenState.DefaultTokenID)
                Dim style As HighlightingStyle = If(group.HighlightingStyle, tokenState.DefaultHighlightingStyle)
                parseTarget.OnTokenParsed(New DynamicToken(pos, len, group.TokenKey, id, tokenState, group, style, group.IsWhitespace))
                pos += len
                If action = 1 Then
                    stack.RemoveRange(popTo, stack.Count - popTo)
                ElseIf action = 2 Then
                    stack.Add(New Frame(pushState, pushScope))
                End If
            End While
            FlushDefault(parseTarget, defaultStart, pos, defaultState)
            Return New TextRange(0, text.Length)
        End Function

        Private Sub FlushDefault(ByVal target As ILexicalParseTarget, ByVal start As Integer, ByVal pos As Integer, ByVal state As DynamicLexicalState)
            If start < 0 OrElse pos <= start OrElse state Is Nothing Then Return
            Dim key As String = If(String.IsNullOrEmpty(state.DefaultTokenKey), "DefaultToken", state.DefaultTokenKey)
            target.OnTokenParsed(New DynamicToken(start, pos - start, key, state.DefaultTokenID, state, Nothing, state.DefaultHighlightingStyle, False))
        End Sub

        Public Overrides Function GetTokenStyle(ByVal token As IToken) As HighlightingStyle
            Dim dt As DynamicToken = TryCast(token, DynamicToken)
            If dt IsNot Nothing AndAlso dt.HighlightingStyle IsNot Nothing Then
                ' Styles are looked up by key, so changes made after the language was built show.
                Dim st As HighlightingStyle = HighlightingStyles(dt.HighlightingStyle.Key)
                Return If(st, dt.HighlightingStyle)
            End If
            Return MyBase.GetTokenStyle(token)
        End Function

#Region "Definition files"

        ''' <summary>
        ''' Reads a language definition file. The root element may name the class to create in
        ''' SyntaxLanguageTypeName ("Namespace.Class, Assembly"); it must derive from this class.
        ''' </summary>
        Public Shared Function LoadFromXml(ByVal path As String, ByVal encryptionKey As Integer) As DynamicSyntaxLanguage
            ' The encryptionKey argument is ignored and the file is read as plain XML;
            ' SyntaxEditor's LoadFromXml uses that key to read encrypted language definition
            ' files.
            Dim xml As New XmlDocument()
            xml.Load(path)
            Return LoadFromXml(xml)
        End Function

        Public Shared Function LoadFromXml(ByVal stream As IO.Stream, ByVal encryptionKey As Integer) As DynamicSyntaxLanguage
            ' The encryptionKey is ignored here as well, so the stream must hold plain XML rather
            ' than an encrypted definition, unlike in SyntaxEditor.
            Dim xml As New XmlDocument()
            xml.Load(stream)
            Return LoadFromXml(xml)
        End Function

        Private Shared Function LoadFromXml(ByVal xml As XmlDocument) As DynamicSyntaxLanguage
            Dim root As XmlElement = xml.DocumentElement
            Dim key As String = root.GetAttribute("Key")
            Dim secure As Boolean = String.Equals(root.GetAttribute("Secure"), "True", StringComparison.OrdinalIgnoreCase)
            Dim lang As DynamicSyntaxLanguage = Nothing
            Dim typeName As String = root.GetAttribute("SyntaxLanguageTypeName")
            If Not String.IsNullOrEmpty(typeName) Then
                Dim t As Type = FindType(typeName)
                If t Is Nothing Then Throw New TypeLoadException("Language class not found: " & typeName)
                If t.GetConstructor(New Type() {GetType(String), GetType(Boolean)}) IsNot Nothing Then
                    lang = CType(Activator.CreateInstance(t, New Object() {key, secure}), DynamicSyntaxLanguage)
                Else
                    lang = CType(Activator.CreateInstance(t), DynamicSyntaxLanguage)
                    lang.Key = key
                End If
            Else
                lang = New DynamicOutliningSyntaxLanguage(key, secure)
            End If

            For Each m As XmlElement In root.SelectNodes("Macros/Macro")
                lang._macros(m.GetAttribute("Key")) = m.GetAttribute("Value")
            Next
            For Each s As XmlElement In root.SelectNodes("Styles/Style")
                lang.HighlightingStyles.Add(ReadStyle(s))
            Next

            ' States first, so child states can refer to states defined later.
            For Each s As XmlElement In root.SelectNodes("States/State")
                Dim st As New DynamicLexicalState(s.GetAttribute("Key"))
                st.DefaultTokenKey = Attr(s, "TokenKey", Nothing)
                st.DefaultTokenID = CInt(Attr(s, "TokenID", "0"))
                st.DefaultHighlightingStyle = lang.HighlightingStyles(Attr(s, "Style", "DefaultStyle"))
                lang.LexicalStates.Add(st)
            Next
            For Each s As XmlElement In root.SelectNodes("States/State")
                Dim st As DynamicLexicalState = lang.LexicalStates(s.GetAttribute("Key"))
                For Each sc As XmlElement In s.SelectNodes("Scopes/Scope")
                    Dim scope As New DynamicLexicalScope()
                    For Each g As XmlElement In sc.ChildNodes.OfType(Of XmlElement)()
                        Dim grp As LexicalPatternGroup = ReadGroup(g, lang)
                        If g.GetAttribute("Type") = "EndScope" Then
                            scope.EndLexicalPatternGroup = grp
                        Else
                            scope.StartLexicalPatternGroup = grp
                        End If
                    Next
                    If scope.StartLexicalPatternGroup IsNot Nothing AndAlso scope.EndLexicalPatternGroup IsNot Nothing Then
                        scope.StartLexicalPatternGroup.EndBracket = scope.EndLexicalPatternGroup
                        scope.EndLexicalPatternGroup.StartBracket = scope.StartLexicalPatternGroup
                    End If
                    st.LexicalScopes.Add(scope)
                Next
                For Each g As XmlElement In s.SelectNodes("PatternGroups/*")
                    st.LexicalPatternGroups.Add(ReadGroup(g, lang))
                Next
                For Each c As XmlElement In s.SelectNodes("ChildStates/ChildState")
                    Dim child As DynamicLexicalState = lang.LexicalStates(c.GetAttribute("Key"))
                    If child IsNot Nothing Then st.ChildLexicalStates.Add(child)
                Next
            Next
            If root.HasAttribute("LineCommentDelimiter") Then lang.LineCommentDelimiter = root.GetAttribute("LineCommentDelimiter")
            If root.HasAttribute("DefaultState") Then lang.DefaultLexicalState = lang.LexicalStates(root.GetAttribute("DefaultState"))

            For Each t As XmlElement In root.SelectNodes("Triggers/KeyPressTrigger")
                Dim trig As New KeyPressTrigger(t.GetAttribute("Key"), False, t.GetAttribute("Character").Chars(0))
                For Each v As XmlElement In t.SelectNodes("KeyPressTriggerValidStates/KeyPressTriggerValidState")
                    Dim st As DynamicLexicalState = lang.LexicalStates(v.GetAttribute("State"))
                    If st IsNot Nothing Then trig.ValidLexicalStates.Add(st)
                Next
                lang.Triggers.Add(trig)
            Next
            Dim example As XmlNode = root.SelectSingleNode("ExampleText")
            If example IsNot Nothing Then lang.ExampleText = example.InnerText
            Return lang
        End Function

        Private Shared Function FindType(ByVal typeName As String) As Type
            Dim t As Type = Type.GetType(typeName, False, True)
            If t IsNot Nothing Then Return t
            Dim name As String = typeName.Split(","c)(0).Trim()
            For Each a As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
                t = a.GetType(name, False, True)
                If t IsNot Nothing Then Return t
            Next
            Return Nothing
        End Function

        Private Shared Function Attr(ByVal e As XmlElement, ByVal name As String, ByVal fallback As String) As String
            If e.HasAttribute(name) Then Return e.GetAttribute(name)
            Return fallback
        End Function

        Private Shared Function ReadBool(ByVal e As XmlElement, ByVal name As String) As DefaultableBoolean
            If Not e.HasAttribute(name) Then Return DefaultableBoolean.Default
            If String.Equals(e.GetAttribute(name), "True", StringComparison.OrdinalIgnoreCase) Then Return DefaultableBoolean.True
            Return DefaultableBoolean.False
        End Function

        Private Shared Function ReadColor(ByVal e As XmlElement, ByVal name As String) As Color
            If Not e.HasAttribute(name) OrElse e.GetAttribute(name) = "" OrElse e.GetAttribute(name) = "Default" Then Return Color.Empty
            Return ColorTranslator.FromHtml(e.GetAttribute(name))
        End Function

        Private Shared Function ReadStyle(ByVal s As XmlElement) As HighlightingStyle
            Dim underline As HighlightingStyleLineStyle = HighlightingStyleLineStyle.None
            If s.HasAttribute("UnderlineStyle") Then underline = CType([Enum].Parse(GetType(HighlightingStyleLineStyle), s.GetAttribute("UnderlineStyle"), True), HighlightingStyleLineStyle)
            Return New HighlightingStyle(s.GetAttribute("Key"), Attr(s, "Name", s.GetAttribute("Key")), ReadColor(s, "ForeColor"), ReadColor(s, "BackColor"), ReadBool(s, "Bold"), ReadBool(s, "Italic"), underline)
        End Function

        Private Shared Function ReadGroup(ByVal g As XmlElement, ByVal lang As DynamicSyntaxLanguage) As LexicalPatternGroup
            Dim type As LexicalPatternType = If(g.Name = "RegexPatternGroup", LexicalPatternType.Regex, LexicalPatternType.Simple)
            Dim grp As New LexicalPatternGroup(type, g.GetAttribute("TokenKey"), lang.HighlightingStyles(Attr(g, "Style", "DefaultStyle")), Attr(g, "PatternValue", Nothing), Attr(g, "LookAhead", Nothing))
            If g.HasAttribute("Key") Then grp.Key = g.GetAttribute("Key")
            If g.HasAttribute("TokenID") Then grp.TokenID = CInt(g.GetAttribute("TokenID"))
            If g.HasAttribute("LookBehind") Then grp.LookBehindPattern = g.GetAttribute("LookBehind")
            If g.HasAttribute("CaseSensitivity") Then grp.CaseSensitivity = CType([Enum].Parse(GetType(CaseSensitivity), g.GetAttribute("CaseSensitivity"), True), CaseSensitivity)
            grp.IsWhitespace = String.Equals(g.GetAttribute("IsWhitespace"), "True", StringComparison.OrdinalIgnoreCase)
            For Each p As XmlElement In g.SelectNodes("ExplicitPatterns")
                For Each w As String In p.InnerText.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                    grp.Add(New LexicalPattern(w))
                Next
            Next
            For Each p As XmlElement In g.SelectNodes("RegexPatterns/RegexPattern")
                grp.Add(New LexicalPattern(p.GetAttribute("Value")))
            Next
            Return grp
        End Function

#End Region

    End Class

    ''' <summary>A dynamic language whose outlining nodes come from GetTokenOutliningAction.</summary>
    Public Class DynamicOutliningSyntaxLanguage
        Inherits DynamicSyntaxLanguage

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal key As String, ByVal secure As Boolean)
            MyBase.New(key, secure)
        End Sub

        ''' <summary>By default a scope start token opens a node and its end token closes it.</summary>
        Public Overridable Sub GetTokenOutliningAction(ByVal tokenStream As TokenStream, ByRef outliningKey As String, ByRef tokenAction As OutliningNodeAction)
            Dim token As DynamicToken = TryCast(tokenStream.Peek(), DynamicToken)
            If token Is Nothing OrElse token.LexicalPatternGroup Is Nothing Then Return
            If token.LexicalPatternGroup.EndBracket IsNot Nothing Then
                outliningKey = token.LexicalPatternGroup.Key
                tokenAction = OutliningNodeAction.Start
            ElseIf token.LexicalPatternGroup.StartBracket IsNot Nothing Then
                outliningKey = token.LexicalPatternGroup.StartBracket.Key
                tokenAction = OutliningNodeAction.End
            End If
        End Sub

        ''' <summary>Formats by the blocks that GetTokenOutliningAction reports (see FormatTextRange).</summary>
        Public Overrides ReadOnly Property FormattingSupported As Boolean = True

        ''' <summary>
        ''' Indents the lines of the range by one tab for each block (GetTokenOutliningAction) they
        ''' lie in; a line that starts with a block's end stands at the level of its start. Empty
        ''' lines and lines that begin inside a token (a string or comment over lines) keep their
        ''' text, and so does all text when the language finds no block in the document.
        ''' </summary>
        Public Overrides Sub FormatTextRange(ByVal document As Document, ByVal textRange As TextRange)
            Dim levels(document.Lines.Count - 1) As Integer
            Dim depth As Integer = 0
            Dim blocks As Integer = 0
            Dim line As Integer = -1
            Dim leading As Boolean = False
            Dim stream As TokenStream = document.GetTokenStream(0)
            For index As Integer = 0 To document.Tokens.Count - 1
                stream.Position = index
                Dim token As TokenBase = stream.Peek()
                Dim l As Integer = document.OffsetToPosition(token.StartOffset).Line
                If l <> line Then
                    For i As Integer = line + 1 To Math.Min(l, levels.Length - 1)
                        levels(i) = depth
                    Next
                    line = l
                    leading = True
                End If
                Dim key As String = Nothing
                Dim action As OutliningNodeAction = OutliningNodeAction.None
                GetTokenOutliningAction(stream, key, action)
                If action = OutliningNodeAction.Start Then
                    depth += 1
                    blocks += 1
                    leading = False
                ElseIf action = OutliningNodeAction.End Then
                    depth = Math.Max(0, depth - 1)
                    If leading AndAlso l < levels.Length Then levels(l) = depth
                ElseIf Not token.IsWhitespace Then
                    leading = False
                End If
            Next
            If blocks = 0 Then Return
            Dim first As Integer = document.OffsetToPosition(textRange.StartOffset).Line
            Dim last As Integer = document.OffsetToPosition(textRange.EndOffset).Line
            Dim sb As New System.Text.StringBuilder()
            For i As Integer = first To last
                Dim dl As DocumentLine = document.Lines(i)
                Dim text As String = dl.Text
                Dim t As TokenBase = document.Tokens.GetTokenAtOffset(dl.StartOffset)
                If text.Trim().Length > 0 AndAlso Not (t IsNot Nothing AndAlso t.StartOffset < dl.StartOffset) Then text = New String(ControlChars.Tab, levels(i)) & text.TrimStart()
                If i > first Then sb.Append(vbLf)
                sb.Append(text)
            Next
            Dim range As New TextRange(document.Lines(first).StartOffset, document.Lines(last).EndOffset)
            If document.GetSubstring(range) <> sb.ToString() Then document.ReplaceText(DocumentModificationType.Format, range, sb.ToString())
        End Sub

        ''' <summary>Builds the outlining tree by asking GetTokenOutliningAction about every token.</summary>
        Public Overrides Function PerformAutomaticOutlining(ByVal document As Document, ByVal parseTextRange As TextRange) As TextRange
            Dim root As New OutliningNode(document, Nothing, 0, document.Length, Nothing)
            Dim open As New List(Of OutliningNode)
            Dim stream As TokenStream = document.GetTokenStream(0)
            Dim count As Integer = document.Tokens.Count
            Dim closed As New List(Of OutliningNode)
            For index As Integer = 0 To count - 1
                stream.Position = index
                Dim token As TokenBase = stream.Peek()
                Dim key As String = Nothing
                Dim action As OutliningNodeAction = OutliningNodeAction.None
                GetTokenOutliningAction(stream, key, action)
                If action = OutliningNodeAction.Start Then
                    open.Add(New OutliningNode(document, If(open.Count > 0, open(open.Count - 1), root), token.StartOffset, document.Length, key))
                ElseIf action = OutliningNodeAction.End Then
                    For i As Integer = open.Count - 1 To 0 Step -1
                        If String.Equals(Convert.ToString(open(i).ParseData), key) Then
                            Dim n As OutliningNode = open(i)
                            n.EndOffset = token.EndOffset
                            open.RemoveRange(i, open.Count - i)
                            closed.Add(n)
                            Exit For
                        End If
                    Next
                End If
            Next
            ' Attach closed nodes to the nearest closed ancestor, in start order.
            closed.Sort(Function(a, b) If(a.StartOffset <> b.StartOffset, a.StartOffset.CompareTo(b.StartOffset), b.EndOffset.CompareTo(a.EndOffset)))
            Dim nodes As New List(Of OutliningNode)
            Dim path As New List(Of OutliningNode)
            path.Add(root)
            For Each n As OutliningNode In closed
                ' A node inside one line has nothing to fold.
                If document.OffsetToPosition(n.StartOffset).Line = document.OffsetToPosition(Math.Max(n.StartOffset, n.EndOffset - 1)).Line Then Continue For
                While path.Count > 1 AndAlso n.StartOffset >= path(path.Count - 1).EndOffset
                    path.RemoveAt(path.Count - 1)
                End While
                Dim parent As OutliningNode = path(path.Count - 1)
                Dim copy As New OutliningNode(document, parent, n.StartOffset, n.EndOffset, n.ParseData)
                parent.AddChild(copy)
                path.Add(copy)
                nodes.Add(copy)
            Next
            For Each n As OutliningNode In nodes
                Try
                    SetOutliningNodeCollapsedText(n)
                Catch ex As Exception
                    n.CollapsedText = "..."
                End Try
            Next
            document.Outlining.SetRoot(root)
            Return parseTextRange
        End Function
    End Class

End Namespace
