' Holds the editable settings for tree nodes and for the explorer add-in as plain property bags
' meant for display in a property grid. Each class pairs private backing fields with public
' properties whose ComponentModel attributes set the grid category, description text, read-only
' flag and editor. The public fields carry extra per-node state that the grid does not list,
' because it shows properties, not fields. Most setters trim the incoming text, so assigning
' Nothing through them raises NullReferenceException. The constructors assign their arguments
' directly, without trimming.
Imports System.Web
Imports System.Web.Caching

''' <summary>
''' Settings for a server node: naming and image under "Node Setup", connection details under
''' "Server Setup", plus public fields for script, object and connection state.
''' </summary>
<System.ComponentModel.Description("Node Properties")> _
<System.ComponentModel.DefaultProperty("Title")> _
Public Class SQLServerNodeProperties

#Region "Private Variables"

    Private _name As String = ""
    Private _PSPath As String = ""
    Private _key As String = ""
    Private _description As String = ""
    Private _property As String = ""
    Private _serverinstance As String = ""
    Private _authenticationtype As String = ""
    Private _username As String = ""
    ''' <summary>
    ''' No initializer, so Image returns Nothing until a caller assigns one.
    ''' </summary>
    Private _image As Drawing.Image
    ''' <summary>
    ''' These public fields are read and written directly by callers and never appear in the
    ''' property grid.
    ''' </summary>
    Public _currentscript As String = ""
    Public _object As Object = Nothing
    Public _objecttype As String = ""
    Public _connected As Boolean = False
    Public _root As String = ""
    Public _password As String = ""
    Public _script As String = ""
    Public _type As String = ""

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Only the node type is set here; every other string keeps its "" initializer and the image
    ''' stays Nothing.
    ''' </summary>
    Public Sub New(ByVal sType As String)
        MyBase.New()

        _type = sType

    End Sub

    ''' <summary>
    ''' Arguments are stored as given, so a display name of " db " keeps its spaces, whereas
    ''' assigning it through Name would store "db".
    ''' </summary>
    Public Sub New(ByVal sType As String, ByVal sDisplayName As String, ByVal oObject As Object, ByVal skey As String)
        MyBase.New()

        _type = sType
        _key = skey
        _name = sDisplayName
        _object = oObject

    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' DefaultValue("") lets the grid show the value in normal weight and enable Reset only while
    ''' it is "".
    ''' </summary>
    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Node Setup"), _
    System.ComponentModel.Description("Name")> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            ' Trim is called on the value itself, so Nothing raises NullReferenceException rather
            ' than clearing the name.
            _name = Value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Shares the "Node Setup" category and the "Name" description text with Name, so the grid
    ''' shows both with the same help line.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Node Setup"), _
    System.ComponentModel.Description("Name")> _
    Public Property PSPath() As String
        Get
            Return _PSPath
        End Get
        Set(ByVal Value As String)
            _PSPath = Value.Trim
        End Set
    End Property

    ''' <summary>
    ''' ReadOnly(True) only stops editing in the property grid; code can still assign through this
    ''' setter.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(True), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Node Setup"), _
    System.ComponentModel.Description("Unique identifier for the Folder")> _
    Public Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal Value As String)
            _key = Value.Trim
        End Set
    End Property

    ''' <summary>
    ''' The Editor attribute opens a multi-line text box in the grid, so the description may contain
    ''' line breaks; Trim removes only leading and trailing whitespace.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Node Setup"), _
    System.ComponentModel.Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Description("Description of folder.")> _
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            _description = Value.Trim
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the same Image reference it is given, so disposing that image elsewhere
    ''' also affects this node.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Node Setup"), _
    System.ComponentModel.Description("Image")> _
    Public Property Image() As Drawing.Image
        Get
            Return _image
        End Get
        Set(ByVal value As Drawing.Image)
            _image = value
        End Set
    End Property

    ''' <summary>
    ''' Shown read-only in the grid, so the instance name is expected to be set from code.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(True), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Server Setup"), _
    System.ComponentModel.Description("SQL Server\Instance")> _
    Public Property ServerInstance() As String
        Get
            Return _serverinstance
        End Get
        Set(ByVal Value As String)
            _serverinstance = Value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Same read-only rule as ServerInstance; any string is accepted and trimmed, with no check
    ''' against known authentication kinds.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(True), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Server Setup"), _
    System.ComponentModel.Description("SQL Server Authentication")> _
    Public Property Authentication() As String
        Get
            Return _authenticationtype
        End Get
        Set(ByVal Value As String)
            _authenticationtype = Value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Read-only in the grid like the other server fields; the matching password is kept only in
    ''' the public _password field and is never shown.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(True), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Server Setup"), _
    System.ComponentModel.Description("Username")> _
    Public Property Username() As String
        Get
            Return _username
        End Get
        Set(ByVal Value As String)
            _username = Value.Trim
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Settings for a folder node, with a name that may not be set to blank.
''' </summary>
<System.ComponentModel.Description("Node Properties")> _
<System.ComponentModel.DefaultProperty("Title")> _
Public Class SQLFolderNodeProperties

#Region "Private Variables"

    Private _name As String = ""
    Private _description As String = ""
    Private _image As Drawing.Image
    ''' <summary>
    ''' Public fields set by the second constructor or by callers, and not listed in the grid.
    ''' </summary>
    Public _key As String = ""
    Public _type As String = ""
    Public _script As String = ""

#End Region

#Region "CTor"

    ''' <summary>
    ''' Leaves the key "", so callers that need a key use the two-argument form.
    ''' </summary>
    Public Sub New(ByVal sType As String)
        MyBase.New()

        _type = sType

    End Sub

    ''' <summary>
    ''' The key is stored untrimmed, as passed.
    ''' </summary>
    Public Sub New(ByVal sType As String, ByVal skey As String)
        MyBase.New()

        _type = sType
        _key = skey
    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Unlike the server node's Name, this setter rejects blank input instead of storing it.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Node Setup"), _
    System.ComponentModel.Description("Name")> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing as equal to "", so both raise ArgumentException.
            ' The check runs before Trim, so "   " passes and is stored as "".
            If Not Value = "" Then
                _name = Value.Trim
            Else
                ' A property grid catches this exception and shows its message instead of
                ' committing the edit.
                Throw New System.ArgumentException("Value can not be blank")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Multi-line editor in the grid; the text is trimmed when stored.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Node Setup"), _
    System.ComponentModel.Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Description("Description of folder.")> _
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            _description = Value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Stores the given reference without copying it.
    ''' </summary>
    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Node Setup"), _
    System.ComponentModel.Description("Image")> _
    Public Property Image() As Drawing.Image
        Get
            Return _image
        End Get
        Set(ByVal value As Drawing.Image)
            _image = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Metadata for the explorer add-in itself, all grouped under the single "Properties" category.
''' </summary>
<System.ComponentModel.Description("System Explorer Properties")> _
<System.ComponentModel.DefaultProperty("Title")> _
Public Class SQLExplorerProperties

#Region "Private Variables"

    Private _name As String = ""
    Private _guid As String = ""
    Private _description As String = ""
    Private _startupscript As String = ""
    Private _version As String = ""
    Private _created As String = ""
    Private _modified As String = ""
    Private _author As String = ""

#End Region

#Region "Constructors"

    ''' <summary>
    ''' All eight fields start as "", so every property reads "" until it is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub

#End Region

#Region "Public Properties"

    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Properties"), _
    System.ComponentModel.Description("Name of the System Explorer Addin.")> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            ' A blank or Nothing value is ignored silently, and the previous name stays. For
            ' example, setting "Tools" and then "" leaves "Tools".
            If Not value = "" Then
                _name = value.Trim
            End If
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Properties"), _
    System.ComponentModel.Description("Unique identifier for the System Explorer Addin.")> _
    Public Property GUID() As String
        Get
            Return _guid
        End Get
        Set(ByVal value As String)
            ' Only trimmed; no GUID format is checked, so any text is accepted.
            _guid = value.Trim
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Properties"), _
    System.ComponentModel.Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Description("Description for this System Explorer Addin.")> _
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            ' Stored untrimmed, so leading spaces and line breaks survive, and Nothing is kept as
            ' Nothing.
            _description = value
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Properties"), _
    System.ComponentModel.Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Description("Startup script that runs when you start loading the System Explorer Addin.")> _
    Public Property StartupScript() As String
        Get
            Return _startupscript
        End Get
        Set(ByVal value As String)
            ' Kept verbatim, without Trim, so the script's indentation and surrounding blank lines
            ' are preserved.
            _startupscript = value
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Properties"), _
    System.ComponentModel.Description("Version of System Explorer Addin.")> _
    Public Property Version() As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            ' Stored as free text with no trimming or version parsing.
            _version = value
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Properties"), _
    System.ComponentModel.Description("Date the System Explorer Addin was created.")> _
    Public Property Created() As String
        Get
            ' A plain string with no date parsing; whatever text is set is returned unchanged.
            Return _created
        End Get
        Set(ByVal value As String)
            _created = value
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Properties"), _
    System.ComponentModel.Description("Date the System Explorer Addin was last modified.")> _
    Public Property Modified() As String
        Get
            Return _modified
        End Get
        Set(ByVal value As String)
            ' Unlike Created, this value is trimmed, so Nothing raises NullReferenceException
            ' here.
            _modified = value.Trim
        End Set
    End Property

    <System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Properties"), _
    System.ComponentModel.Description("Author of the System Explorer Addin.")> _
    Public Property Author() As String
        Get
            Return _author
        End Get
        Set(ByVal value As String)
            ' Trimmed like Modified; an empty string is accepted and stored.
            _author = value.Trim
        End Set
    End Property

#End Region

End Class
