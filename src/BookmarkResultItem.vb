''' <summary>
''' Holds one bookmark row's fields while UserControlBookmark fills its grid. Line is the 1-based
''' line number as text.
''' </summary>
Public Class BookmarkResultItem
    ''' <summary>
    ''' Every field starts with a value instead of Nothing, so a row built without setting all its
    ''' fields reads empty strings, and Enabled reads False.
    ''' </summary>
    Private _name As String = ""
    Private _line As String = ""
    Private _script As String = ""
    Private _enabled As Boolean = False
    ''' <summary>
    ''' Each property stores and returns its value unchanged, with no checks on format or range.
    ''' </summary>
    Public Property Name() As String
        Get
            Return Me._name
        End Get
        Set(ByVal value As String)
            Me._name = value
        End Set
    End Property
    Public Property Line() As String
        Get
            Return Me._line
        End Get
        Set(ByVal value As String)
            Me._line = value
        End Set
    End Property
    Public Property Script() As String
        Get
            Return Me._script
        End Get
        Set(ByVal value As String)
            Me._script = value
        End Set
    End Property
    Public Property Enabled() As Boolean
        Get
            Return Me._enabled
        End Get
        Set(ByVal value As Boolean)
            Me._enabled = value
        End Set
    End Property
End Class
