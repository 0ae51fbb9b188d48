''' <summary>
''' treeTooltip is a borderless pop-up form that draws a drop shadow and hides itself whenever it or
''' its label loses focus. When a link in the label is clicked, it clears its cached info, sets the
''' shared linkclicked flag in Tooltipglobals, and pumps pending window messages. It then raises
''' onLinkClick with the link's href. TreeEntry is a plain serializable record holding the name,
''' content, type and timestamps of one tree item.
''' </summary>
Public Class treeTooltip
    Friend Event onLinkClick(ByVal id As String, ByVal content As String)
    ''' <summary>
    ''' Window class style bit that makes Windows draw a shadow beneath the window; CreateParams
    ''' merges it into the base class style.
    ''' </summary>
    Public CS_DROPSHADOW As Integer = &H20000
    Dim info() As String = Nothing

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            ' Windows reads these parameters when the handle is created, so the shadow takes
            ' effect then rather than on later changes.
            cp.ClassStyle = cp.ClassStyle + CS_DROPSHADOW
            Return cp
        End Get
    End Property

    Private Sub MarkupLabel1_DownloadImage(ByVal sender As Object, ByVal e As ActiproSoftware.MarkupLabel.MarkupLabelDownloadImageEventArgs) Handles MarkupLabel1.DownloadImage
        Try
            Select Case e.Element.Src.ToLower()
                Case "f1"
            End Select
        Catch ex As Exception
            ' Failures while resolving an image source are logged with message, source and stack
            ' trace instead of propagating out of the label's event.
            CLog.WriteLog("Error :" & ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.StackTrace)
        End Try
    End Sub
    Private Sub fToolip_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

    End Sub
    Private Sub MarkupLabel1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MarkupLabel1.Leave
        ' Moving focus off the label dismisses the tooltip the same way the form's own Leave and
        ' LostFocus handlers do.
        Me.Hide()
    End Sub

    Private Sub MarkupLabel1_LinkClick(ByVal sender As Object, ByVal e As ActiproSoftware.MarkupLabel.MarkupLabelLinkClickEventArgs) Handles MarkupLabel1.LinkClick
        info = Nothing
        ' Sets the module-wide flag before raising the event, so code reacting to the resulting
        ' hide or focus change can tell a link click caused it; nothing here resets it.
        linkclicked = True
        ' Processes queued window messages, such as the focus changes the click triggered, before
        ' subscribers run.
        Application.DoEvents()
        ' The clicked element's href becomes the id argument.
        RaiseEvent onLinkClick(e.Element.HRef, 0)
    End Sub

    Private Sub treeTooltip_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Me.Hide()
    End Sub

    Private Sub treeTooltip_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        Me.Hide()
    End Sub
End Class

Module Tooltipglobals
    ''' <summary>
    ''' Shared by the whole application because it lives in a module; the tooltip sets it to True on
    ''' any link click.
    ''' </summary>
    Public linkclicked As Boolean = False
End Module

''' <summary>
''' All string fields start as "" and both timestamps start at the local time of construction, so a
''' new entry needs only the fields the caller cares about.
''' </summary>
<Serializable()> _
<DoNotObfuscate()> _
Public Class TreeEntry
    <DoNotObfuscate()> _
    Enum EntryType
        ''' <summary>
        ''' -1 keeps the tree-level kind apart from the item kinds, which start at 0.
        ''' </summary>
        TreeView = -1
        Folder = 0
        OneLiner = 1
        Script = 2
        EmbeddedScript = 3
    End Enum
    Private _name As String = ""
    Private _description As String = ""
    Private _content As String = ""
    ''' <summary>
    ''' No initializer, so a new entry's type is 0, which is Folder.
    ''' </summary>
    Private _type As EntryType
    Private _version As String = ""
    Private _created As DateTime = Now
    Private _modified As DateTime = Now
    ''' <summary>
    ''' No identifier is generated here; callers must assign one through GUID.
    ''' </summary>
    Private _guid As Guid
    Private _shortcut As String = ""
    Private _origin As String = ""
    Private _tags As String = ""
    Private _lang As String = ""
    <DoNotObfuscate()> _
    Public Property Shortcut() As String
        Get
            Return _shortcut
        End Get
        Set(ByVal value As String)
            _shortcut = value
        End Set
    End Property

    <DoNotObfuscate()> _
Public Property Language() As String
        Get
            Return _lang
        End Get
        Set(ByVal value As String)
            _lang = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property Tags() As String
        Get
            Return _tags
        End Get
        Set(ByVal value As String)
            _tags = value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property Origin() As String
        Get
            Return _origin
        End Get
        Set(ByVal value As String)
            _origin = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property GUID() As Guid
        Get
            Return _guid
        End Get
        Set(ByVal Value As Guid)
            _guid = Value
        End Set
    End Property
    <DoNotObfuscate()> _
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            _description = Value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property Content() As String
        Get
            Return _content
        End Get
        Set(ByVal Value As String)
            _content = Value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property Type() As EntryType
        Get
            Return _type
        End Get
        Set(ByVal Value As EntryType)
            _type = Value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property Version() As String
        Get
            Return _version
        End Get
        Set(ByVal Value As String)
            _version = Value
        End Set
    End Property


    <DoNotObfuscate()> _
    Public Property Created() As DateTime
        Get
            Return _created
        End Get
        Set(ByVal Value As DateTime)
            _created = Value
        End Set
    End Property


    <DoNotObfuscate()> _
    Public Property Modified() As DateTime
        Get
            ' Nothing in this class updates Modified when other properties change; callers set it
            ' themselves.
            Return _modified
        End Get
        Set(ByVal Value As DateTime)
            _modified = Value
        End Set
    End Property

End Class
