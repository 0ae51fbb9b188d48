' Holds the settings for one remote-session setup: a name, target computers, credentials, an
' authentication code, port, throttle limit, redirection, SSL and display flags, a selection
' index, a connection URI and an application name. Every property is a plain get/set over its own
' backing field, so nothing is validated or kept in step between properties. A new instance starts
' with empty strings, false flags, authentication 0, selection index -1 and the "<CurrentUser>"
' username placeholder.
Imports System
Imports Xenocode.Client.Attributes.AttributeList.AttributeInfo
Imports Xenocode.Client.Attributes.AttributeList

''' <summary>
''' Serializable tells the runtime serializers to write out every private backing field below, so
''' renaming or retyping a field changes the serialized form of saved entries.
''' </summary>
<Serializable()> _
<DoNotObfuscate()> _
Public Class ClassRemoteEntry


    ''' <summary>
    ''' The default is an empty string rather than Nothing, so reading SetupName on a fresh entry
    ''' gives "" and not a null reference.
    ''' </summary>
    Private _SetupName As String = ""
    <DoNotObfuscate()> _
    Public Property SetupName() As String
        Get
            Return _SetupName
        End Get
        Set(ByVal value As String)
            _SetupName = value
        End Set
    End Property

    ''' <summary>
    ''' Computers is one string, not a list; the class never splits it, so whatever separator format
    ''' it uses is left to the callers.
    ''' </summary>
    Private _Computers As String = ""
    <DoNotObfuscate()> _
    Public Property Computers() As String
        Get
            Return _Computers
        End Get
        Set(ByVal value As String)
            _Computers = value
        End Set
    End Property

    ''' <summary>
    ''' The default is the literal placeholder text "&lt;CurrentUser&gt;", so an untouched entry can
    ''' be told apart from one whose username was cleared to "".
    ''' </summary>
    Private _Username As String = "<CurrentUser>"
    <DoNotObfuscate()> _
    Public Property Username() As String
        Get
            Return _Username
        End Get
        Set(ByVal value As String)
            _Username = value
        End Set
    End Property

    ''' <summary>
    ''' The password is an ordinary string field, so it is written out along with every other field
    ''' when the entry is serialized.
    ''' </summary>
    Private _Password As String = ""
    <DoNotObfuscate()> _
    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property

    Private _Authentication As Integer = 0
    <DoNotObfuscate()> _
    Public Property Authentication() As Integer
        Get
            Return _Authentication
        End Get
        Set(ByVal value As Integer)
            _Authentication = value
        End Set
    End Property

    ''' <summary>
    ''' Port and ThrottleLimit are strings that default to "", so "" marks an unset value and
    ''' non-numeric text is accepted without any check.
    ''' </summary>
    Private _Port As String = ""
    <DoNotObfuscate()> _
    Public Property Port() As String
        Get
            Return _Port
        End Get
        Set(ByVal value As String)
            _Port = value
        End Set
    End Property

    Private _ThrottleLimit As String = ""
    <DoNotObfuscate()> _
    Public Property ThrottleLimit() As String
        Get
            Return _ThrottleLimit
        End Get
        Set(ByVal value As String)
            _ThrottleLimit = value
        End Set
    End Property

    Private _AllowRedirection As Boolean = False
    <DoNotObfuscate()> _
    Public Property AllowRedirection() As Boolean
        Get
            Return _AllowRedirection
        End Get
        Set(ByVal value As Boolean)
            _AllowRedirection = value
        End Set
    End Property

    Private _UseSSL As Boolean = False
    <DoNotObfuscate()> _
    Public Property UseSSL() As Boolean
        Get
            Return _UseSSL
        End Get
        Set(ByVal value As Boolean)
            _UseSSL = value
        End Set
    End Property

    Private _Hidecomputername As Boolean = False
    <DoNotObfuscate()> _
    Public Property Hidecomputername() As Boolean
        Get
            Return _Hidecomputername
        End Get
        Set(ByVal value As Boolean)
            _Hidecomputername = value
        End Set
    End Property

    ''' <summary>
    ''' -1 is below any zero-based index, so a fresh entry reports that no item is selected.
    ''' </summary>
    Private _SelectIndex As Integer = -1
    <DoNotObfuscate()> _
    Public Property SelectIndex() As Integer
        Get
            Return _SelectIndex
        End Get
        Set(ByVal value As Integer)
            _SelectIndex = value
        End Set
    End Property

    ''' <summary>
    ''' ConnectionURI is stored independently; setting it does not update Computers, Port or UseSSL,
    ''' and setting those does not update it.
    ''' </summary>
    Private _ConnectionURI As String = ""
    <DoNotObfuscate()> _
    Public Property ConnectionURI() As String
        Get
            Return _ConnectionURI
        End Get
        Set(ByVal value As String)
            _ConnectionURI = value
        End Set
    End Property

    Private _ApplicationName As String = ""
    <DoNotObfuscate()> _
    Public Property ApplicationName() As String
        Get
            Return _ApplicationName
        End Get
        Set(ByVal value As String)
            _ApplicationName = value
        End Set
    End Property

End Class
