Namespace Components.Editor.EditorBaseControl
''' <summary>
''' Holds one Find in Files hit, kept in the result row's Tag. Line is 1-based; the offsets are
''' character offsets of the match in the searched text.
''' </summary>
Public Class FindResultItem
    ''' <summary>
    ''' SavedFile hits were read from disk, OpenFile hits from the text of an open editor.
    ''' </summary>
    Public Enum ResultType
        OpenFile
        SavedFile
    End Enum

    Private _fileName As String = ""
    Private _line As Integer
    Private _startOffset As Integer
    Private _endOffset As Integer
    Private _type As ResultType

    Public Property FileName() As String
        Get
            Return Me._fileName
        End Get
        Set(ByVal value As String)
            Me._fileName = value
        End Set
    End Property
    Public Property Line() As Integer
        Get
            Return Me._line
        End Get
        Set(ByVal value As Integer)
            Me._line = value
        End Set
    End Property
    Public Property StartOffset() As Integer
        Get
            Return Me._startOffset
        End Get
        Set(ByVal value As Integer)
            Me._startOffset = value
        End Set
    End Property
    Public Property EndOffset() As Integer
        Get
            Return Me._endOffset
        End Get
        Set(ByVal value As Integer)
            Me._endOffset = value
        End Set
    End Property
    Public Property Type() As ResultType
        Get
            Return Me._type
        End Get
        Set(ByVal value As ResultType)
            Me._type = value
        End Set
    End Property
End Class
End Namespace
