' Stand-in for the ActiproSoftware editor library: IntelliPrompt popups (member list, parameter info, quick info).
Imports System.ComponentModel
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace ActiproSoftware.SyntaxEditor

    ''' <summary>The IntelliPrompt parts of an editor; also holds the markup helpers.</summary>
    Public Class IntelliPrompt
        Private _editor As SyntaxEditor
        Private _memberList As IntelliPromptMemberList
        Private _parameterInfo As IntelliPromptParameterInfo
        Private _quickInfo As IntelliPromptQuickInfo
        Private _codeSnippets As IntelliPromptCodeSnippets
        Private _smartTag As New IntelliPromptSmartTag

        Friend Sub New(ByVal editor As SyntaxEditor)
            _editor = editor
            _memberList = New IntelliPromptMemberList(editor)
            _parameterInfo = New IntelliPromptParameterInfo(editor)
            _quickInfo = New IntelliPromptQuickInfo(editor)
            _codeSnippets = New IntelliPromptCodeSnippets(editor)
        End Sub

        Public ReadOnly Property MemberList() As IntelliPromptMemberList
            Get
                Return _memberList
            End Get
        End Property

        Public ReadOnly Property ParameterInfo() As IntelliPromptParameterInfo
            Get
                Return _parameterInfo
            End Get
        End Property

        Public ReadOnly Property QuickInfo() As IntelliPromptQuickInfo
            Get
                Return _quickInfo
            End Get
        End Property

        Public ReadOnly Property CodeSnippets() As IntelliPromptCodeSnippets
            Get
                Return _codeSnippets
            End Get
        End Property

        Public ReadOnly Property SmartTag() As IntelliPromptSmartTag
            Get
                Return _smartTag
            End Get
        End Property

        ''' <summary>
        ''' In this stub DropShadowEnabled is only stored and no shadow is ever drawn. The library
        ''' draws a drop shadow under its IntelliPrompt popups when this is set.
        ''' </summary>
        Public Property DropShadowEnabled As Boolean

        ''' <summary>Escapes the characters that have a meaning in tip markup.</summary>
        Public Shared Function EscapeMarkupText(ByVal text As String) As String
            If text Is Nothing Then Return ""
            Return text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        End Function

        ''' <summary>Plain text of tip markup: tags dropped, line breaks kept, entities decoded.</summary>
        Friend Shared Function MarkupToPlainText(ByVal markup As String) As String
            If markup Is Nothing Then Return ""
            Dim s As String = Regex.Replace(markup, "<br\s*/?>", vbLf, RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "<[^>]*>", "")
            Return s.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", """").Replace("&amp;", "&")
        End Function

        ''' <summary>The link targets (href values) in tip markup.</summary>
        Friend Shared Function MarkupLinks(ByVal markup As String) As List(Of String)
            Dim list As New List(Of String)
            If markup Is Nothing Then Return list
            For Each m As Match In Regex.Matches(markup, "href\s*=\s*""([^""]*)""", RegexOptions.IgnoreCase)
                list.Add(m.Groups(1).Value)
            Next
            Return list
        End Function
    End Class

    ''' <summary>A borderless window that shows next to the caret without taking the focus.</summary>
    Friend Class PopupForm
        Inherits Form

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
            TopMost = True
            BackColor = SystemColors.Info
        End Sub

        Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

#Region "Member list"

    Public Class IntelliPromptMemberListItem
        Public Sub New(ByVal text As String, ByVal imageIndex As Integer)
            Me.Text = text
            Me.ImageIndex = imageIndex
        End Sub

        Public Sub New(ByVal text As String, ByVal imageIndex As Integer, ByVal description As String)
            Me.New(text, imageIndex)
            Me.Description = description
        End Sub

        Public Sub New(ByVal text As String, ByVal imageIndex As Integer, ByVal description As String, ByVal autoCompletePreText As String, ByVal autoCompletePostText As String)
            Me.New(text, imageIndex, description)
            Me.AutoCompletePreText = autoCompletePreText
            Me.AutoCompletePostText = autoCompletePostText
        End Sub

        Public Property Text As String
        Public Property ImageIndex As Integer
        Public Property Description As String
        ''' <summary>Inserted before the caret on completion; the text itself when empty.</summary>
        Public Property AutoCompletePreText As String
        ''' <summary>Inserted after the caret on completion.</summary>
        Public Property AutoCompletePostText As String
        Public Property Tag As Object

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>A popup list of completions; choosing one replaces the range it was shown for.</summary>
    Public Class IntelliPromptMemberList
        Implements IEnumerable

        Private _editor As SyntaxEditor
        Private _items As New List(Of IntelliPromptMemberListItem)
        Private _allowed As New List(Of Char)
        Private _popup As PopupForm
        Private _list As ListBox
        Private _start As Integer
        Private _length As Integer

        Friend Sub New(ByVal editor As SyntaxEditor)
            _editor = editor
        End Sub

        Public Property ImageList As ImageList
        Public Property CaseSensitiveMatch As Boolean
        Public Property MatchBasedOnItemPreText As Boolean
        Public Property Sorted As Boolean = True
        Public Property Tag As Object

        Public ReadOnly Property AllowedCharacters() As List(Of Char)
            Get
                Return _allowed
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As IntelliPromptMemberListItem
            Get
                Return _items(index)
            End Get
        End Property

        Public Function Add(ByVal item As IntelliPromptMemberListItem) As Integer
            _items.Add(item)
            Return _items.Count - 1
        End Function

        Public Sub AddRange(ByVal items() As IntelliPromptMemberListItem)
            _items.AddRange(items)
        End Sub

        Public Sub Clear()
            _items.Clear()
        End Sub

        Public ReadOnly Property Visible() As Boolean
            Get
                Return _popup IsNot Nothing AndAlso _popup.Visible
            End Get
        End Property

        Public Property SelectedItem() As IntelliPromptMemberListItem
            Get
                If _list Is Nothing OrElse _list.SelectedIndex < 0 Then Return Nothing
                Return CType(_list.SelectedItem, IntelliPromptMemberListItem)
            End Get
            Set(ByVal value As IntelliPromptMemberListItem)
                If _list Is Nothing Then Return
                If value Is Nothing Then
                    _list.SelectedIndex = -1
                Else
                    _list.SelectedItem = value
                End If
            End Set
        End Property

        Public ReadOnly Property TextRange() As TextRange
            Get
                Return New TextRange(_start, _editor.Caret.Offset)
            End Get
        End Property

        ''' <summary>Adds the public members of a type.</summary>
        Public Sub AddReflectionForTypeMembers(ByVal type As Type, ByVal flags As IntelliPromptTypeMemberFlags)
            If type Is Nothing Then Return
            Dim bf As BindingFlags = BindingFlags.Public
            If (flags And IntelliPromptTypeMemberFlags.Static) = IntelliPromptTypeMemberFlags.Static Then bf = bf Or BindingFlags.Static
            If (flags And IntelliPromptTypeMemberFlags.Instance) = IntelliPromptTypeMemberFlags.Instance Then bf = bf Or BindingFlags.Instance
            If (bf And (BindingFlags.Static Or BindingFlags.Instance)) = 0 Then bf = bf Or BindingFlags.Static Or BindingFlags.Instance
            Dim seen As New HashSet(Of String)
            For Each m As MemberInfo In type.GetMembers(bf)
                Dim mb As MethodBase = TryCast(m, MethodBase)
                If mb IsNot Nothing AndAlso mb.IsSpecialName Then Continue For
                If m.MemberType = MemberTypes.Constructor OrElse m.MemberType = MemberTypes.NestedType Then Continue For
                If seen.Add(m.Name) Then
                    Dim img As Integer = If(m.MemberType = MemberTypes.Method, 0, If(m.MemberType = MemberTypes.Property, 1, If(m.MemberType = MemberTypes.Event, 2, 3)))
                    Add(New IntelliPromptMemberListItem(m.Name, img, m.ToString()))
                End If
            Next
        End Sub

        ''' <summary>Adds the namespaces and public types of the assemblies under the namespaces given.</summary>
        Public Sub AddReflectionForAssemblyNamespacesAndTypes(ByVal assemblies() As Assembly, ByVal flags() As IntelliPromptNamespaceAndTypeFlags, ByVal namespaces As IEnumerable, ByVal filter As Object, ByVal includeExtensions As Boolean)
            ' This stub ignores the flags, filter and includeExtensions arguments and adds every
            ' exported type and child namespace under the namespaces given. The library uses these
            ' arguments to choose which namespaces, types and extension methods are added.
            Dim seen As New HashSet(Of String)
            For Each a As Assembly In assemblies
                If a Is Nothing Then Continue For
                Dim types() As Type
                Try
                    types = a.GetExportedTypes()
                Catch ex As Exception
                    Continue For
                End Try
                For Each t As Type In types
                    Dim ns As String = If(t.Namespace, "")
                    For Each parent As String In If(namespaces, New String() {""}).Cast(Of String)()
                        Dim p As String = If(parent, "")
                        If ns = p Then
                            If seen.Add("T:" & t.Name) Then Add(New IntelliPromptMemberListItem(t.Name, If(t.IsEnum, 4, If(t.IsValueType, 5, If(t.IsInterface, 6, 7))), t.FullName))
                        ElseIf p = "" OrElse ns.StartsWith(p & ".") Then
                            Dim rest As String = If(p = "", ns, ns.Substring(p.Length + 1))
                            Dim first As String = rest.Split("."c)(0)
                            If first <> "" AndAlso seen.Add("N:" & first) Then Add(New IntelliPromptMemberListItem(first, 8, "namespace " & If(p = "", first, p & "." & first)))
                        End If
                    Next
                Next
            Next
        End Sub

        Public Sub Show()
            Show(_editor.Caret.Offset, 0)
        End Sub

        Public Sub Show(ByVal offset As Integer)
            Show(offset, _editor.Caret.Offset - offset)
        End Sub

        ''' <summary>Shows the list for the range that starts at offset; it is replaced on completion.</summary>
        Public Sub Show(ByVal offset As Integer, ByVal length As Integer)
            If _items.Count = 0 Then Return
            _start = Math.Max(0, offset)
            _length = Math.Max(0, length)
            If _popup Is Nothing Then
                _popup = New PopupForm()
                _list = New ListBox()
                _list.Dock = DockStyle.Fill
                _list.IntegralHeight = False
                _list.DrawMode = DrawMode.OwnerDrawFixed
                _list.ItemHeight = 18
                AddHandler _list.DrawItem, AddressOf DrawListItem
                AddHandler _list.DoubleClick, Sub() Complete()
                _popup.Controls.Add(_list)
                _popup.Size = New Size(300, 200)
            End If
            Dim items As IEnumerable(Of IntelliPromptMemberListItem) = _items
            If Sorted Then items = _items.OrderBy(Function(i) i.Text, StringComparer.OrdinalIgnoreCase)
            _list.Items.Clear()
            _list.Items.AddRange(items.ToArray())
            Dim pt As Point = _editor.GetCaretScreenPoint(_start)
            _popup.Location = New Point(pt.X, pt.Y + _editor.LineHeight)
            _popup.Show()
            SelectMatch()
            _editor.Focus()
        End Sub

        Private Sub DrawListItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index < 0 Then Return
            Dim item As IntelliPromptMemberListItem = CType(_list.Items(e.Index), IntelliPromptMemberListItem)
            Dim x As Integer = e.Bounds.X + 2
            If ImageList IsNot Nothing AndAlso item.ImageIndex >= 0 AndAlso item.ImageIndex < ImageList.Images.Count Then
                e.Graphics.DrawImage(ImageList.Images(item.ImageIndex), x, e.Bounds.Y + 1, 16, 16)
            End If
            x += 20
            Dim fore As Color = If((e.State And DrawItemState.Selected) = DrawItemState.Selected, SystemColors.HighlightText, SystemColors.WindowText)
            TextRenderer.DrawText(e.Graphics, item.Text, e.Font, New Point(x, e.Bounds.Y + 2), fore)
        End Sub

        ''' <summary>Selects the first item that starts with the text typed since the list opened; none when no item does.</summary>
        Friend Sub SelectMatch()
            If _list Is Nothing Then Return
            Dim typed As String = _editor.Document.GetSubstring(_start, Math.Max(0, _editor.Caret.Offset - _start))
            Dim cmp As StringComparison = If(CaseSensitiveMatch, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            For i As Integer = 0 To _list.Items.Count - 1
                Dim item As IntelliPromptMemberListItem = CType(_list.Items(i), IntelliPromptMemberListItem)
                Dim match As String = If(MatchBasedOnItemPreText AndAlso Not String.IsNullOrEmpty(item.AutoCompletePreText), item.AutoCompletePreText, item.Text)
                If match.StartsWith(typed, cmp) Then
                    _list.SelectedIndex = i
                    Return
                End If
            Next
            _list.SelectedIndex = -1
        End Sub

        Friend Sub MoveSelection(ByVal delta As Integer)
            If _list Is Nothing OrElse _list.Items.Count = 0 Then Return
            _list.SelectedIndex = Math.Max(0, Math.Min(_list.Items.Count - 1, _list.SelectedIndex + delta))
        End Sub

        ''' <summary>Whether a typed character keeps the list open.</summary>
        Friend Function IsAllowed(ByVal c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse _allowed.Contains(c)
        End Function

        ''' <summary>Inserts the selected item in place of the typed range and closes the list.</summary>
        Public Sub Complete()
            Dim item As IntelliPromptMemberListItem = SelectedItem
            If Not Visible Then Return
            ' With no item selected the list closes as cancelled: nothing is inserted.
            If Not Close(item Is Nothing) Then Return
            If item Is Nothing Then Return
            Dim pre As String = If(String.IsNullOrEmpty(item.AutoCompletePreText), item.Text, item.AutoCompletePreText)
            Dim post As String = If(item.AutoCompletePostText, "")
            Dim caret As Integer = _editor.Caret.Offset
            Dim endOffset As Integer = Math.Max(caret, _start + _length)
            _editor.Document.ReplaceText(DocumentModificationType.InsertCodeCompletionMemberInsertion, New TextRange(_start, endOffset), pre & post)
            _editor.Caret.Offset = _start + pre.Length
        End Sub

        Public Sub Abort()
            If Visible Then Close(True)
        End Sub

        Private Function Close(ByVal cancelled As Boolean) As Boolean
            Dim e As New CancelEventArgs(cancelled)
            _editor.OnIntelliPromptMemberListClosing(e)
            If e.Cancel AndAlso Not cancelled Then Return False
            _popup.Hide()
            _editor.OnIntelliPromptMemberListClosed(New CancelEventArgs(cancelled))
            Return True
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

#End Region

#Region "Tips"

    ''' <summary>A tip window showing markup as text; a click on it follows its first link.</summary>
    Public MustInherit Class IntelliPromptTipBase
        Protected _editor As SyntaxEditor
        Private _popup As PopupForm
        Private _label As Label
        Private _markup As String

        Friend Sub New(ByVal editor As SyntaxEditor)
            _editor = editor
        End Sub

        ''' <summary>
        ''' In this stub the value is only stored, and nothing hides the tip when the parent form
        ''' deactivates. The library hides the tip in that case when this is true.
        ''' </summary>
        Public Property HideOnParentFormDeactivate As Boolean

        Public ReadOnly Property Visible() As Boolean
            Get
                Return _popup IsNot Nothing AndAlso _popup.Visible
            End Get
        End Property

        Public ReadOnly Property Bounds() As Rectangle
            Get
                If _popup Is Nothing Then Return Rectangle.Empty
                Return _popup.Bounds
            End Get
        End Property

        Protected Sub ShowMarkup(ByVal markup As String, ByVal offset As Integer)
            _markup = markup
            If _popup Is Nothing Then
                _popup = New PopupForm()
                _label = New Label()
                _label.AutoSize = True
                _label.Padding = New Padding(3)
                _label.BackColor = SystemColors.Info
                _label.ForeColor = SystemColors.InfoText
                AddHandler _label.Click, AddressOf LabelClick
                _popup.Controls.Add(_label)
            End If
            ' The library draws the formatting tags in tip markup, but this stub strips them. As a
            ' result, bold, italic or coloured parts of a signature or quick info show as plain
            ' label text.
            _label.Text = IntelliPrompt.MarkupToPlainText(markup)
            _popup.ClientSize = _label.PreferredSize
            Dim pt As Point = _editor.GetCaretScreenPoint(offset)
            _popup.Location = New Point(pt.X, pt.Y + _editor.LineHeight)
            _popup.Show()
        End Sub

        Public Sub MeasureAndResize(ByVal location As Point)
            If _popup Is Nothing Then Return
            _label.Text = IntelliPrompt.MarkupToPlainText(CurrentMarkup())
            _popup.ClientSize = _label.PreferredSize
            _popup.Location = location
        End Sub

        Protected Overridable Function CurrentMarkup() As String
            Return _markup
        End Function

        Private Sub LabelClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim links As List(Of String) = IntelliPrompt.MarkupLinks(CurrentMarkup())
            If links.Count > 0 Then _editor.OnIntelliPromptTipLinkClick(New IntelliPromptTipLinkClickEventArgs(links(0), MouseButtons.Left))
        End Sub

        Public Overridable Sub Hide()
            If _popup IsNot Nothing Then _popup.Hide()
        End Sub
    End Class

    ''' <summary>The list of signatures shown while arguments are typed.</summary>
    Public Class IntelliPromptParameterInfo
        Inherits IntelliPromptTipBase

        Private _info As New List(Of String)
        Private _selectedIndex As Integer
        Private _parameterIndex As Integer

        Friend Sub New(ByVal editor As SyntaxEditor)
            MyBase.New(editor)
        End Sub

        Public ReadOnly Property Info() As List(Of String)
            Get
                Return _info
            End Get
        End Property

        Public Property Context As Object
        Public Property ArrowKeySelectionEnabled As Boolean = True
        Public Property ValidTextRange As TextRange
        Public Property OpenDelimiterCharacter As Char = "("c
        Public Property CloseDelimiterCharacter As Char = ")"c
        Public Property ParameterDelimiterCharacter As Char = ","c

        Private _showOffset As Integer

        ''' <summary>
        ''' Sets ParameterIndex to the number of parameter delimiters between the tip's start and
        ''' the caret, outside nested brackets and strings; hides the tip when the caret has left
        ''' the valid range or passed the closing delimiter.
        ''' </summary>
        Public Sub UpdateParameterIndex()
            Dim doc As Document = _editor.Document
            Dim caret As Integer = _editor.Caret.Offset
            Dim start As Integer = If(ValidTextRange.Length > 0, ValidTextRange.FirstOffset, _showOffset)
            If ValidTextRange.Length > 0 AndAlso (caret < ValidTextRange.FirstOffset OrElse caret > ValidTextRange.LastOffset) Then
                Hide()
                Return
            End If
            Dim text As String = doc.GetSubstring(start, Math.Max(0, caret - start))
            Dim open As Integer = text.IndexOf(OpenDelimiterCharacter)
            Dim depth As Integer = 0, index As Integer = 0
            Dim quote As Char = ChrW(0)
            For i As Integer = open + 1 To text.Length - 1
                Dim c As Char = text.Chars(i)
                If quote <> ChrW(0) Then
                    If c = quote Then quote = ChrW(0)
                ElseIf c = ChrW(34) OrElse c = "'"c Then
                    quote = c
                ElseIf c = "("c OrElse c = "["c OrElse c = "{"c Then
                    depth += 1
                ElseIf c = CloseDelimiterCharacter AndAlso depth = 0 Then
                    Hide()
                    Return
                ElseIf c = ")"c OrElse c = "]"c OrElse c = "}"c Then
                    depth = Math.Max(0, depth - 1)
                ElseIf c = ParameterDelimiterCharacter AndAlso depth = 0 Then
                    index += 1
                End If
            Next
            ParameterIndex = index
        End Sub

        Public Property SelectedIndex() As Integer
            Get
                Return _selectedIndex
            End Get
            Set(ByVal value As Integer)
                If _info.Count = 0 Then value = 0 Else value = Math.Max(0, Math.Min(value, _info.Count - 1))
                If value <> _selectedIndex Then
                    _selectedIndex = value
                    If Visible Then MeasureAndResize(Bounds.Location)
                    _editor.OnIntelliPromptParameterInfoSelectedIndexChanged(EventArgs.Empty)
                End If
            End Set
        End Property

        Public Property ParameterIndex() As Integer
            Get
                Return _parameterIndex
            End Get
            Set(ByVal value As Integer)
                If value <> _parameterIndex Then
                    _parameterIndex = value
                    _editor.OnIntelliPromptParameterInfoParameterIndexChanged(EventArgs.Empty)
                End If
            End Set
        End Property

        Protected Overrides Function CurrentMarkup() As String
            If _info.Count = 0 Then Return ""
            Dim text As String = _info(Math.Min(_selectedIndex, _info.Count - 1))
            If _info.Count > 1 Then text = (_selectedIndex + 1) & " of " & _info.Count & "  " & text
            Return text
        End Function

        Public Sub Show(ByVal offset As Integer)
            _showOffset = offset
            If _info.Count = 0 Then Return
            If _selectedIndex >= _info.Count Then _selectedIndex = 0
            ShowMarkup(CurrentMarkup(), offset)
        End Sub
    End Class

    ''' <summary>A tip shown for the word under the mouse or caret.</summary>
    Public Class IntelliPromptQuickInfo
        Inherits IntelliPromptTipBase

        Friend Sub New(ByVal editor As SyntaxEditor)
            MyBase.New(editor)
        End Sub

        Public Property Text As String

        Public Sub Show(ByVal offset As Integer)
            ShowMarkup(Text, offset)
        End Sub

        Public Sub Show(ByVal offset As Integer, ByVal markupText As String)
            Text = markupText
            ShowMarkup(markupText, offset)
        End Sub
    End Class

    Public Class IntelliPromptSmartTag
        Private _count As Integer

        Public ReadOnly Property Count() As Integer
            Get
                Return _count
            End Get
        End Property

        Public Sub Clear()
            _count = 0
        End Sub
    End Class

#End Region

End Namespace
