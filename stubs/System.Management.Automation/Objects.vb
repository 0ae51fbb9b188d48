' Stand-in for the PowerShell engine (System.Management.Automation): the object model. Objects that
' come back from pwsh are rebuilt here from their serialized properties.

Namespace System.Management.Automation

    <Flags()> Public Enum PSMemberTypes
        AliasProperty = 1
        CodeProperty = 2
        [Property] = 4
        NoteProperty = 8
        ScriptProperty = 16
        PropertySet = 32
        Method = 64
        CodeMethod = 128
        ScriptMethod = 256
        ParameterizedProperty = 512
        MemberSet = 1024
        [Event] = 2048
        Dynamic = 4096
        Properties = 31
        Methods = 448
        All = 8191
    End Enum

    ''' <summary>A member of a PSObject: its name, kind and (already fetched) value.</summary>
    Public MustInherit Class PSMemberInfo
        Private _name As String
        Protected Sub New(ByVal name As String)
            _name = name
        End Sub
        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property
        Public MustOverride ReadOnly Property MemberType() As PSMemberTypes
        Public MustOverride Property Value() As Object
        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class

    ''' <summary>A property of a PSObject.</summary>
    Public MustInherit Class PSPropertyInfo
        Inherits PSMemberInfo
        Protected Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub
    End Class

    ''' <summary>A property carried back from pwsh, or added by the program.</summary>
    Public Class PSNoteProperty
        Inherits PSPropertyInfo
        Private _value As Object
        Private _kind As PSMemberTypes
        Private _typeName As String
        ''' <summary>
        ''' Takes a null or empty name without complaint; the public PSNoteProperty throws
        ''' ArgumentException for one.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal value As Object)
            Me.New(name, value, PSMemberTypes.NoteProperty, Nothing)
        End Sub
        Friend Sub New(ByVal name As String, ByVal value As Object, ByVal kind As PSMemberTypes, ByVal typeName As String)
            MyBase.New(name)
            _value = value
            _kind = kind
            _typeName = typeName
        End Sub
        ''' <summary>
        ''' Gives the kind set at construction, so adapted .NET properties report Property here; the
        ''' public PSNoteProperty always reports NoteProperty.
        ''' </summary>
        Public Overrides ReadOnly Property MemberType() As PSMemberTypes
            Get
                Return _kind
            End Get
        End Property
        Public Overrides Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal v As Object)
                _value = v
            End Set
        End Property
    End Class

    ''' <summary>The members of one kind of a PSObject, looked up by name without regard to case.</summary>
    Public Class PSMemberInfoCollection(Of T As PSMemberInfo)
        Implements IEnumerable(Of T)
        Private _list As New List(Of T)

        Default Public ReadOnly Property Item(ByVal name As String) As T
            Get
                For Each m As T In _list
                    If String.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase) Then Return m
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Appends even when a member of the same name is already present, and the indexer then
        ''' finds the first one; the public collection throws an ExtendedTypeSystemException for
        ''' such a duplicate.
        ''' </summary>
        Public Sub Add(ByVal member As T)
            _list.Add(member)
        End Sub

        Friend ReadOnly Property Count() As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return _list.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>Lets a property grid show a PSObject's properties (by name and value).</summary>
    Friend Class PSObjectTypeDescriptionProvider
        Inherits ComponentModel.TypeDescriptionProvider

        Public Overrides Function GetTypeDescriptor(ByVal objectType As Type, ByVal instance As Object) As ComponentModel.ICustomTypeDescriptor
            Return New Descriptor(TryCast(instance, PSObject))
        End Function

        Private Class Descriptor
            Inherits ComponentModel.CustomTypeDescriptor
            Private ReadOnly _obj As PSObject
            Public Sub New(ByVal obj As PSObject)
                _obj = obj
            End Sub
            Public Overrides Function GetProperties() As ComponentModel.PropertyDescriptorCollection
                Return GetProperties(Nothing)
            End Function
            Public Overrides Function GetProperties(ByVal attributes As Attribute()) As ComponentModel.PropertyDescriptorCollection
                If _obj Is Nothing Then Return ComponentModel.PropertyDescriptorCollection.Empty
                Return New ComponentModel.PropertyDescriptorCollection(_obj.Properties.Select(Function(p) CType(New Prop(p), ComponentModel.PropertyDescriptor)).ToArray())
            End Function
            Public Overrides Function GetPropertyOwner(ByVal pd As ComponentModel.PropertyDescriptor) As Object
                Return _obj
            End Function
        End Class

        Private Class Prop
            Inherits ComponentModel.PropertyDescriptor
            Private ReadOnly _p As PSPropertyInfo
            Public Sub New(ByVal p As PSPropertyInfo)
                MyBase.New(p.Name, Nothing)
                _p = p
            End Sub
            Public Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(PSObject)
                End Get
            End Property
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return True
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As Type
                Get
                    Return If(_p.Value Is Nothing, GetType(Object), _p.Value.GetType())
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return _p.Value
            End Function
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub
            ''' <summary>
            ''' Drops the value, as IsReadOnly above says; the public PSObject type descriptor
            ''' writes to properties that have a setter.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
    End Class

    ''' <summary>
    ''' Wraps an object with its properties. Objects that came from pwsh carry the properties,
    ''' type names and ToString text pwsh gave them.
    ''' </summary>
    <ComponentModel.TypeDescriptionProvider(GetType(PSObjectTypeDescriptionProvider))>
    Public Class PSObject
        Private _base As Object
        Private _members As New PSMemberInfoCollection(Of PSMemberInfo)
        Private _properties As New PSMemberInfoCollection(Of PSPropertyInfo)
        Private _typeNames As New Collection(Of String)
        Friend _toString As String

        Public Sub New()
            _base = New PSCustomObject()
            _typeNames.Add("System.Management.Automation.PSCustomObject")
            _typeNames.Add("System.Object")
        End Sub

        Public Sub New(ByVal obj As Object)
            Me.New(obj, True)
        End Sub

        ''' <summary>Wraps obj; with adapt, its public properties become the PSObject's properties.</summary>
        Friend Sub New(ByVal obj As Object, ByVal adapt As Boolean)
            _base = obj
            If Not adapt Then Return
            If obj Is Nothing Then Throw New ArgumentNullException("obj")
            Dim t As Type = obj.GetType()
            Do While t IsNot Nothing
                _typeNames.Add(t.FullName)
                t = t.BaseType
            Loop
            If Not TypeOf obj Is PSCustomObject Then
                For Each p As Reflection.PropertyInfo In obj.GetType().GetProperties()
                    If p.GetIndexParameters().Length = 0 Then
                        Dim v As Object = Nothing
                        Try
                            ' Reads each value once, when the wrapper is built, so later changes
                            ' to obj do not show and a getter that throws leaves Nothing; the
                            ' public PSObject reads a .NET property from the object each time its
                            ' Value is asked for.
                            v = p.GetValue(obj, Nothing)
                        Catch ex As Exception
                        End Try
                        AddProperty(New PSNoteProperty(p.Name, v, PSMemberTypes.Property, p.PropertyType.FullName))
                    End If
                Next
            End If
        End Sub

        Public Shared Function AsPSObject(ByVal obj As Object) As PSObject
            If obj Is Nothing Then Throw New ArgumentNullException("obj")
            If TypeOf obj Is PSObject Then Return CType(obj, PSObject)
            Return New PSObject(obj)
        End Function

        Friend Sub AddProperty(ByVal p As PSPropertyInfo)
            _properties.Add(p)
            _members.Add(p)
        End Sub

        ''' <summary>The object under all PSObject wrappers.</summary>
        Public ReadOnly Property BaseObject() As Object
            Get
                Dim o As Object = _base
                Do While TypeOf o Is PSObject
                    o = CType(o, PSObject)._base
                Loop
                Return o
            End Get
        End Property

        Public ReadOnly Property ImmediateBaseObject() As Object
            Get
                Return _base
            End Get
        End Property

        Friend Sub SetBase(ByVal obj As Object)
            _base = obj
        End Sub

        Public ReadOnly Property Members() As PSMemberInfoCollection(Of PSMemberInfo)
            Get
                Return _members
            End Get
        End Property

        Public ReadOnly Property Properties() As PSMemberInfoCollection(Of PSPropertyInfo)
            Get
                Return _properties
            End Get
        End Property

        Friend ReadOnly Property TypeNames() As Collection(Of String)
            Get
                Return _typeNames
            End Get
        End Property

        Public Overrides Function ToString() As String
            If _toString IsNot Nothing Then Return _toString
            ' A PSCustomObject without text from pwsh gives an empty string here; the public
            ' PSObject lists its properties as @{Name=value; ...}.
            If _base Is Nothing OrElse TypeOf _base Is PSCustomObject Then Return ""
            Return _base.ToString()
        End Function
    End Class

    ''' <summary>The base object of a PSObject that has only properties.</summary>
    Public Class PSCustomObject
        Friend Sub New()
        End Sub
        Public Overrides Function ToString() As String
            Return ""
        End Function
    End Class

    ''' <summary>Truth rules of the PowerShell language.</summary>
    Public NotInheritable Class LanguagePrimitives
        Private Sub New()
        End Sub

        Public Shared Function IsTrue(ByVal obj As Object) As Boolean
            If TypeOf obj Is PSObject Then obj = CType(obj, PSObject).BaseObject
            If obj Is Nothing OrElse TypeOf obj Is DBNull Then Return False
            If TypeOf obj Is Boolean Then Return CBool(obj)
            If TypeOf obj Is String Then Return CStr(obj).Length > 0
            If TypeOf obj Is SwitchParameter Then Return CType(obj, SwitchParameter).IsPresent
            If IsNumericValue(obj) Then Return Convert.ToDouble(obj) <> 0
            If TypeOf obj Is IList Then
                Dim l As IList = CType(obj, IList)
                If l.Count = 0 Then Return False
                If l.Count = 1 Then Return IsTrue(l(0))
                Return True
            End If
            Return True
        End Function

        Private Shared Function IsNumericValue(ByVal obj As Object) As Boolean
            Select Case Type.GetTypeCode(obj.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal, TypeCode.Char
                    Return True
            End Select
            Return False
        End Function
    End Class

    Public Structure SwitchParameter
        Private _present As Boolean
        Public Sub New(ByVal isPresent As Boolean)
            _present = isPresent
        End Sub
        Public ReadOnly Property IsPresent() As Boolean
            Get
                Return _present
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return _present.ToString()
        End Function
    End Structure

    ''' <summary>A user name and password.</summary>
    Public NotInheritable Class PSCredential
        Private _user As String
        Private _password As Security.SecureString
        ''' <summary>
        ''' Takes a null user name or password; the public PSCredential throws for a null or empty
        ''' user name and for a null password.
        ''' </summary>
        Public Sub New(ByVal userName As String, ByVal password As Security.SecureString)
            _user = userName
            _password = password
        End Sub
        Public ReadOnly Property UserName() As String
            Get
                Return _user
            End Get
        End Property
        Public ReadOnly Property Password() As Security.SecureString
            Get
                Return _password
            End Get
        End Property
    End Class

    <Flags()> Public Enum PSCredentialTypes
        Generic = 1
        Domain = 2
        [Default] = 3
    End Enum

    <Flags()> Public Enum PSCredentialUIOptions
        None = 0
        ValidateUserNameSyntax = 1
        AlwaysPrompt = 2
        ReadOnlyUserName = 3
        [Default] = 1
    End Enum

    Public Enum ProgressRecordType
        Processing = 0
        Completed = 1
    End Enum

    ''' <summary>One Write-Progress record.</summary>
    Public Class ProgressRecord
        ''' <summary>
        ''' Keeps any values; the public ProgressRecord throws for a negative activityId and for a
        ''' null or empty activity or statusDescription.
        ''' </summary>
        Public Sub New(ByVal activityId As Integer, ByVal activity As String, ByVal statusDescription As String)
            Me.ActivityId = activityId
            Me.Activity = activity
            Me.StatusDescription = statusDescription
        End Sub
        Public Property ActivityId() As Integer
        Public Property ParentActivityId() As Integer = -1
        Public Property Activity() As String
        Public Property StatusDescription() As String
        Public Property CurrentOperation() As String
        Public Property PercentComplete() As Integer = -1
        Public Property SecondsRemaining() As Integer = -1
        Public Property RecordType() As ProgressRecordType
        Public Overrides Function ToString() As String
            Return String.Format("parent = {0} id = {1} act = {2} stat = {3} cur = {4} pct = {5} sec = {6} type = {7}", ParentActivityId, ActivityId, Activity, StatusDescription, CurrentOperation, PercentComplete, SecondsRemaining, RecordType)
        End Function
    End Class

    ''' <summary>A variable with its name and value.</summary>
    Public Class PSVariable
        Friend Sub New()
        End Sub
        ''' <summary>
        ''' Neither named constructor checks the name; the public PSVariable throws
        ''' ArgumentException for a null or empty name.
        ''' </summary>
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
        Public Sub New(ByVal name As String, ByVal value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
        Public Property Name() As String
        Public Overridable Property Value() As Object
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>Script text that pwsh compiles when it runs it.</summary>
    Public Class ScriptBlock
        Private _text As String
        Private Sub New(ByVal text As String)
            _text = text
        End Sub
        ''' <summary>A script block pwsh sent back, already parsed there.</summary>
        Friend Shared Function FromText(ByVal text As String) As ScriptBlock
            Return New ScriptBlock(text)
        End Function
        ''' <summary>Checks the text with pwsh's parser; a syntax error is thrown as a ParseException.</summary>
        Public Shared Function Create(ByVal script As String) As ScriptBlock
            PSParser.ThrowOnParseError(script)
            Return New ScriptBlock(script)
        End Function
        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class
End Namespace
