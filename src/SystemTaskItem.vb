' Holds data types for a node tree and its editors: a plain record for a task item, a comparer
' that orders tree nodes by their text, and two property classes shaped for a PropertyGrid. In the
' property classes, attributes set the category, description, read-only state and multiline editor
' the grid uses, and setters trim or normalize text before storing it. Fields declared Public with
' a leading underscore can be written directly, bypassing those setters.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Collections
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms

''' <summary>
''' Every field is a public string that starts empty and is never validated; GUID and FolderGUID are
''' kept as text, not parsed.
''' </summary>
Public Class SystemTaskItem
    Public Fullpath As String = ""
    Public GUID As String = ""
    Public Display As String = ""
    Public Description As String = ""
    Public Script As String = ""
    Public Parameter As String = ""
    Public FolderGUID As String = ""
    Public Confirm As String = ""
    Public Log As String = ""
End Class

Public Class SystemNodeSorter
    Implements IComparer

    ''' <summary>
    ''' Orders nodes by Text using String.Compare with its defaults, which is culture-aware and
    ''' case-sensitive. If either argument is Nothing or not a node, the cast or the Text access
    ''' throws, and the pair is treated as equal (0) so the sort continues.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer
        Try
            Dim nodeX As DevComponents.AdvTree.Node = CType(x, DevComponents.AdvTree.Node)
            Dim nodeY As DevComponents.AdvTree.Node = CType(y, DevComponents.AdvTree.Node)
            result = String.Compare(nodeX.Text, nodeY.Text)
        Catch ex As Exception
            result = 0
        End Try
        Return result
    End Function
End Class

<DefaultProperty("Title"), Description("Node Properties")> _
Public Class SystemNodeProperties
    Private _name As String = ""
    ''' <summary>
    ''' _key, _currentscript, _Type, _DisplayName and _object are public fields; a PropertyGrid
    ''' lists properties, not fields, and writing _key directly skips the trimming done in the Key
    ''' setter.
    ''' </summary>
    Public _key As String = ""
    Private _description As String = ""
    Private _script As String = ""
    Private _property As String = ""
    Public _currentscript As String = ""
    Private _image As Image
    Public _Type As String = ""
    Public _DisplayName As String = ""
    Public _object As Object = Nothing

    ''' <summary>
    ''' Only the type is set; every other value keeps its empty default until it is assigned.
    ''' </summary>
    Public Sub New(ByVal sType As String)
        _Type = sType
    End Sub

    Public Sub New(ByVal sType As String, ByVal sDisplayName As String, ByVal oObject As Object, ByVal skey As String)
        _Type = sType
        _DisplayName = sDisplayName
        _object = oObject
        _key = skey
    End Sub

    <Category("Node Setup"), Browsable(True), Description("Name"), DesignOnly(False), DefaultValue(""), Bindable(False), [ReadOnly](False)> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            ' A blank name is refused with ArgumentException; a PropertyGrid reports the error to
            ' the user and keeps the previous value.
            If value <> "" Then
                _name = value.Trim()
            Else
                Throw New ArgumentException("Value can not be blank")
            End If
        End Set
    End Property

    ''' <summary>
    ''' ReadOnly(True) only stops editing in the grid; code can still assign Key, and the setter
    ''' trims it. Assigning Nothing throws because Trim is called on it.
    ''' </summary>
    <DefaultValue(""), Browsable(True), Category("Node Setup"), Bindable(False), [ReadOnly](True), Description("Unique identifier for the Folder"), DesignOnly(False)> _
    Public Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' Trimmed on save, so blank lines typed around the text in the multiline editor are dropped.
    ''' </summary>
    <Bindable(False), Description("Description of folder."), [ReadOnly](False), Browsable(True), Category("Node Setup"), Editor(GetType(MultilineStringEditor), GetType(UITypeEditor)), DesignOnly(False), DefaultValue("")> _
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' Stored without trimming, unlike Description, so a script's leading indentation and trailing
    ''' newlines are kept.
    ''' </summary>
    <DesignOnly(False), Category("Node Setup"), Browsable(True), Description("This script will run when this folder is expanded or refreshed."), Editor(GetType(MultilineStringEditor), GetType(UITypeEditor)), DefaultValue(""), Bindable(False), [ReadOnly](False)> _
    Public Property Script() As String
        Get
            Return _script
        End Get
        Set(ByVal value As String)
            _script = value
        End Set
    End Property

    <Description("Property"), Category("Node Setup"), DesignOnly(False), Bindable(False), [ReadOnly](False), Browsable(True), DefaultValue("")> _
    Public Property [Property]() As String
        Get
            Return _property
        End Get
        Set(ByVal value As String)
            ' Non-empty text is wrapped in square brackets, adding only the missing side: Size
            ' becomes [Size], [Size becomes [Size], and [Size] is unchanged. Blank or spaces-only
            ' input is stored as an empty string.
            Dim text As String = value.Trim()
            If text <> "" Then
                If Not text.StartsWith("[") Then
                    text = "[" & text
                End If
                If Not text.EndsWith("]") Then
                    text &= "]"
                End If
            End If
            _property = text
        End Set
    End Property

    ''' <summary>
    ''' Keeps a reference to the given Image; the setter neither copies nor disposes it.
    ''' </summary>
    <Browsable(True), Description("Image"), Category("Node Setup"), Bindable(False), DesignOnly(False), [ReadOnly](False), DefaultValue("")> _
    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(ByVal value As Image)
            _image = value
        End Set
    End Property
End Class

<Description("System Explorer Properties"), DefaultProperty("Title")> _
Public Class SystemExplorerProperties
    Private _name As String = ""
    Private _guid As String = ""
    Private _description As String = ""
    Private _startupscript As String = ""
    Private _version As String = ""
    Private _created As String = ""
    Private _modified As String = ""
    Private _author As String = ""

    <Category("Properties"), Browsable(True), Description("Name of the System Explorer Addin."), DesignOnly(False), DefaultValue(""), Bindable(False), [ReadOnly](False)> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            If value <> "" Then
                _name = value.Trim()
            Else
                Throw New ArgumentException("Value can not be blank")
            End If
        End Set
    End Property

    <DesignOnly(False), DefaultValue(""), Bindable(False), [ReadOnly](False), Browsable(True), Category("Properties"), Description("Unique identifier for the System Explorer Addin.")> _
    Public Property GUID() As String
        Get
            Return _guid
        End Get
        Set(ByVal value As String)
            ' The value is trimmed but not checked as a real GUID, so any text is accepted.
            _guid = value.Trim()
        End Set
    End Property

    <Description("Description for this System Explorer Addin."), Bindable(False), Category("Properties"), Browsable(True), [ReadOnly](False), Editor(GetType(MultilineStringEditor), GetType(UITypeEditor)), DesignOnly(False), DefaultValue("")> _
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            ' Description, StartupScript, Version and Created are stored exactly as given, while
            ' Name, GUID, Modified and Author are trimmed.
            _description = value
        End Set
    End Property

    <Category("Properties"), [ReadOnly](False), Browsable(True), Editor(GetType(MultilineStringEditor), GetType(UITypeEditor)), DesignOnly(False), DefaultValue(""), Bindable(False), Description("Startup script that runs when you start loading the System Explorer Addin.")> _
    Public Property StartupScript() As String
        Get
            Return _startupscript
        End Get
        Set(ByVal value As String)
            _startupscript = value
        End Set
    End Property

    <DefaultValue(""), Category("Properties"), Description("Version of System Explorer Addin."), DesignOnly(False), Bindable(False), [ReadOnly](False), Browsable(True)> _
    Public Property Version() As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property

    ''' <summary>
    ''' Created and Modified are free text, not dates, and no format is checked.
    ''' </summary>
    <[ReadOnly](False), Description("Date the System Explorer Addin was created."), DesignOnly(False), Category("Properties"), DefaultValue(""), Bindable(False), Browsable(True)> _
    Public Property Created() As String
        Get
            Return _created
        End Get
        Set(ByVal value As String)
            _created = value
        End Set
    End Property

    <[ReadOnly](False), Bindable(False), Browsable(True), Category("Properties"), Description("Date the System Explorer Addin was last modified."), DesignOnly(False), DefaultValue("")> _
    Public Property Modified() As String
        Get
            Return _modified
        End Get
        Set(ByVal value As String)
            _modified = value.Trim()
        End Set
    End Property

    <Bindable(False), DesignOnly(False), Description("Author of the System Explorer Addin."), Browsable(True), [ReadOnly](False), Category("Properties"), DefaultValue("")> _
    Public Property Author() As String
        Get
            Return _author
        End Get
        Set(ByVal value As String)
            _author = value.Trim()
        End Set
    End Property
End Class
