''' <summary>
''' Holds five values for one intellisense entry: the constructor sets all of them at once, each can
''' be read and replaced on its own through a property, and the class adds no validation or logic
''' linking them.
''' </summary>
<DoNotObfuscate()> _
Class IntellisenseItem
    ''' <summary>
    ''' The constructor's Unprocessed and ImageKey arguments are stored in _original and
    ''' _imageindex.
    ''' </summary>
    Private _original As String
    Private _processed As String
    ''' <summary>
    ''' Despite its name, this field holds a string key, read and written only through ImageKey.
    ''' </summary>
    Private _imageindex As String
    Private _raw As String
    Private _isSpaceFile As Boolean
    ''' <summary>
    ''' Stores the values without any checks. Every value can be replaced later through the
    ''' properties.
    ''' </summary>
    Public Sub New(ByVal Unprocessed As String, ByVal Processed As String, _
                   ByVal ImageKey As String, ByVal raw As String, ByVal isSpace As Boolean)
        _original = Unprocessed
        _processed = Processed
        _imageindex = ImageKey
        _raw = raw
        _isSpaceFile = isSpace
    End Sub

    Property isSpaceFile() As Boolean
        Get
            Return _isSpaceFile
        End Get
        Set(ByVal value As Boolean)
            _isSpaceFile = value
        End Set
    End Property

    Property Raw() As String
        Get
            Return _raw
        End Get
        Set(ByVal value As String)
            _raw = value
        End Set
    End Property

    ''' <summary>
    ''' Unprocessed reads and writes _original. Changing it leaves Processed and Raw untouched,
    ''' because the class never keeps the text fields in step.
    ''' </summary>
    Property Unprocessed() As String
        Get
            Return _original
        End Get
        Set(ByVal value As String)
            _original = value
        End Set
    End Property

    Property Processed() As String
        Get
            Return _processed
        End Get
        Set(ByVal value As String)
            _processed = value
        End Set
    End Property

    ''' <summary>
    ''' No conversion happens here, so the key is returned exactly as it was stored.
    ''' </summary>
    Property ImageKey() As String
        Get
            Return _imageindex
        End Get
        Set(ByVal value As String)
            _imageindex = value
        End Set
    End Property

End Class
