' Stand-in for the ActiproSoftware editor library: find and replace over a document.
Imports System.Text.RegularExpressions

Namespace ActiproSoftware.SyntaxEditor

    Public Class FindReplaceOptions
        Public Property FindText As String = ""
        Public Property ReplaceText As String = ""
        Public Property MatchCase As Boolean
        Public Property MatchWholeWord As Boolean
        Public Property SearchUp As Boolean
        Public Property SearchInSelection As Boolean
        Public Property SearchHiddenText As Boolean = True
        Public Property ChangeSelection As Boolean = True
        Public Property SearchType As FindReplaceSearchType = FindReplaceSearchType.Normal
    End Class

    Public Class FindReplaceResult
        Private _start As Integer
        Private _end As Integer
        Private _match As Match

        Public Sub New(ByVal startOffset As Integer, ByVal endOffset As Integer)
            _start = startOffset
            _end = endOffset
        End Sub

        Friend Sub New(ByVal m As Match)
            Me.New(m.Index, m.Index + m.Length)
            _match = m
        End Sub

        Public ReadOnly Property StartOffset() As Integer
            Get
                Return _start
            End Get
        End Property

        Public ReadOnly Property EndOffset() As Integer
            Get
                Return _end
            End Get
        End Property

        Public ReadOnly Property Length() As Integer
            Get
                Return _end - _start
            End Get
        End Property

        Public ReadOnly Property TextRange() As TextRange
            Get
                Return New TextRange(_start, _end)
            End Get
        End Property

        Friend ReadOnly Property Match() As Match
            Get
                Return _match
            End Get
        End Property
    End Class

    Public Class FindReplaceResultSet
        Implements IEnumerable

        Private _list As New List(Of FindReplaceResult)

        Friend Sub Add(ByVal result As FindReplaceResult)
            _list.Add(result)
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As FindReplaceResult
            Get
                Return _list(index)
            End Get
        End Property

        ''' <summary>True when the search wrapped past the document end (or start, searching up).</summary>
        Public Property PastDocumentEnd As Boolean
        ''' <summary>True when the wrapped search reached the offset it started from.</summary>
        Public Property PastSearchStartOffset As Boolean
        Public Property ReplaceOccurred As Boolean

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>Find and replace over a whole document.</summary>
    Public Class DocumentFindReplace
        Private _document As Document

        Friend Sub New(ByVal document As Document)
            _document = document
        End Sub

        Public Function FindAll(ByVal options As FindReplaceOptions) As FindReplaceResultSet
            Return FindReplaceEngine.FindAll(_document, options, New TextRange(0, _document.Length))
        End Function

        Public Function ReplaceAll(ByVal options As FindReplaceOptions) As FindReplaceResultSet
            Return FindReplaceEngine.ReplaceAll(_document, options, New TextRange(0, _document.Length))
        End Function
    End Class

    Public Enum FindReplaceStatusChangeType
        Ready = 0
        Find = 1
        FindAll = 2
        Replace = 3
        ReplaceAll = 4
        MarkAll = 5
        PastDocumentEnd = 6
    End Enum

    Public Class FindReplaceStatusChangeEventArgs
        Inherits EventArgs

        Public Sub New(ByVal changeType As FindReplaceStatusChangeType, ByVal options As FindReplaceOptions)
            Me.ChangeType = changeType
            Me.Options = options
        End Sub

        Public ReadOnly Property ChangeType As FindReplaceStatusChangeType
        Public ReadOnly Property Options As FindReplaceOptions
    End Class

    Public Delegate Sub FindReplaceStatusChangeEventHandler(ByVal sender As Object, ByVal e As FindReplaceStatusChangeEventArgs)

    ''' <summary>The search itself, shared by the document and the view.</summary>
    Friend NotInheritable Class FindReplaceEngine
        Private Sub New()
        End Sub

        Friend Shared Function BuildRegex(ByVal options As FindReplaceOptions) As Regex
            Dim pattern As String
            Select Case options.SearchType
                Case FindReplaceSearchType.RegularExpression
                    pattern = options.FindText
                Case FindReplaceSearchType.Wildcard
                    pattern = Regex.Escape(options.FindText).Replace("\*", ".*").Replace("\?", ".").Replace("\#", "[0-9]")
                Case Else
                    pattern = Regex.Escape(Document.Normalize(options.FindText)).Replace("\n", "\n")
            End Select
            If options.MatchWholeWord Then pattern = "\b(?:" & pattern & ")\b"
            Dim ro As RegexOptions = RegexOptions.Multiline
            If Not options.MatchCase Then ro = ro Or RegexOptions.IgnoreCase
            Return New Regex(pattern, ro)
        End Function

        Friend Shared Function FindAll(ByVal document As Document, ByVal options As FindReplaceOptions, ByVal range As TextRange) As FindReplaceResultSet
            Dim rs As New FindReplaceResultSet()
            If String.IsNullOrEmpty(options.FindText) Then Return rs
            Dim text As String = document.Text
            For Each m As Match In BuildRegex(options).Matches(text, range.FirstOffset)
                If m.Index + m.Length > range.LastOffset Then Exit For
                If m.Length > 0 Then rs.Add(New FindReplaceResult(m))
            Next
            Return rs
        End Function

        ''' <summary>The next match from the offset, wrapping around once; Nothing when none.</summary>
        Friend Shared Function FindNext(ByVal document As Document, ByVal options As FindReplaceOptions, ByVal start As Integer, ByVal current As TextRange) As FindReplaceResult
            If String.IsNullOrEmpty(options.FindText) Then Return Nothing
            Dim all As List(Of Match) = BuildRegex(options).Matches(document.Text).Cast(Of Match)().Where(Function(m) m.Length > 0).ToList()
            If all.Count = 0 Then Return Nothing
            If options.SearchUp Then
                Dim before As Match = all.LastOrDefault(Function(m) m.Index < start)
                Return New FindReplaceResult(If(before, all(all.Count - 1)))
            End If
            Dim after As Match = all.FirstOrDefault(Function(m) m.Index >= start AndAlso Not (m.Index = current.FirstOffset AndAlso m.Index + m.Length = current.LastOffset AndAlso current.Length > 0))
            Return New FindReplaceResult(If(after, all(0)))
        End Function

        Friend Shared Function ReplacementFor(ByVal document As Document, ByVal options As FindReplaceOptions, ByVal result As FindReplaceResult) As String
            If options.SearchType = FindReplaceSearchType.RegularExpression AndAlso result.Match IsNot Nothing Then Return result.Match.Result(If(options.ReplaceText, ""))
            Return If(options.ReplaceText, "")
        End Function

        ''' <summary>Replaces every match in the range, last first, as one undoable change each.</summary>
        Friend Shared Function ReplaceAll(ByVal document As Document, ByVal options As FindReplaceOptions, ByVal range As TextRange) As FindReplaceResultSet
            Dim rs As FindReplaceResultSet = FindAll(document, options, range)
            For i As Integer = rs.Count - 1 To 0 Step -1
                Dim r As FindReplaceResult = rs(i)
                document.ReplaceText(DocumentModificationType.Replace, r.TextRange, ReplacementFor(document, options, r))
            Next
            rs.ReplaceOccurred = rs.Count > 0
            Return rs
        End Function
    End Class

End Namespace
