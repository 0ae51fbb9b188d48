' Presents PowerShell objects through the System.ComponentModel type-description interfaces so
' they can be browsed as nested, read-only properties, and supplies a Windows Forms message filter
' for Shift-modified mouse input. PSObjectContainer wraps a PSObject, caches its property names
' and builds its display text. MyTypeDescriptor answers property queries for one container by
' creating a MyPropertyDescriptor for each property, for leading enumerable elements and
' optionally for PSBase. Each MyPropertyDescriptor returns simple values unchanged, turns lists
' into MoreInfo, and wraps everything else in a fresh container and descriptor, so expansion
' proceeds one level per request. PSConverter supplies the collapsed text of a MyTypeDescriptor,
' while h and the MoreInfo constructor of MyPropertyDescriptor expose rows of a MoreInfo list.
Imports System.Management.Automation
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows.Forms.Design
Imports Microsoft.VisualBasic

''' <summary>
''' Converter attached to MyTypeDescriptor; it inherits expansion behaviour, so nested rows come
''' from MyTypeDescriptor.GetProperties.
''' </summary>
Friend Class PSConverter
    Inherits ExpandableObjectConverter
    Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destType As Type) As Object

        ' Only string conversion of a MyTypeDescriptor is customized; the text comes from
        ' PSObjectContainer.ToString, or "" on failure. All other conversions go to
        ' ExpandableObjectConverter.
        If destType Is GetType(String) AndAlso TypeOf value Is MyTypeDescriptor Then
            Dim d As MyTypeDescriptor = CType(value, MyTypeDescriptor)
            Return d.ToString
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function
End Class

''' <summary>
''' Its standard members delegate to TypeDescriptor with noCustomTypeDesc set to True, which reads
''' the class's own metadata instead of calling back into this implementation and recursing; only
''' property listing is custom.
''' </summary>
<TypeConverter(GetType(PSConverter))> _
Friend Class MyTypeDescriptor
    Implements System.ComponentModel.ICustomTypeDescriptor

    Private _obj As PSObjectContainer = Nothing
    Private _displayname As String = ""
    ''' <summary>
    ''' Passed on to the descriptors built for the container's own properties; enumerable element
    ''' rows always get True.
    ''' </summary>
    Private _norecurse As Boolean = False

    Friend Sub New(ByVal obj As PSObjectContainer)
        _obj = obj
    End Sub

    ''' <summary>
    ''' Used by MyPropertyDescriptor.GetValue; displayname labels enumerable element rows such as "
    ''' Items[000]".
    ''' </summary>
    Friend Sub New(ByVal obj As PSObjectContainer, ByVal displayname As String, ByVal norecurse As Boolean)
        _obj = obj
        _displayname = displayname
        _norecurse = norecurse
    End Sub

    Public Function GetAttributes() As AttributeCollection _
      Implements ICustomTypeDescriptor.GetAttributes 'we could actually retrieve attributes too, of course
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String _
      Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String _
      Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter _
      Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As EventDescriptor _
      Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor _
      Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As Type) As Object _
      Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents() As EventDescriptorCollection _
      Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetEvents(ByVal attributes() As Attribute) _
      As EventDescriptorCollection _
      Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    ''' <summary>
    ''' The attribute filter is ignored; the same full list is returned as by the parameterless
    ''' overload.
    ''' </summary>
    Public Function GetProperties(ByVal attributes() As Attribute) _
      As PropertyDescriptorCollection _
      Implements ICustomTypeDescriptor.GetProperties

        Return GetProperties()
    End Function

    Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) _
      As Object _
      Implements ICustomTypeDescriptor.GetPropertyOwner

        Return Me 'This is the code that redirect description information into this object
    End Function

    ''' <summary>
    ''' Builds rows in three groups, in this order: the container's cached property names, leading
    ''' elements of an enumerable base object, then PSBase when _showPSBase is set. Every value is
    ''' read when the list is built, not when a row is displayed.
    ''' </summary>
    Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection _
      Implements ICustomTypeDescriptor.GetProperties

        'loop through the object's property names, and build a list of properties.


        Dim retcollection As New PropertyDescriptorCollection(Nothing)
        For Each s As String In _obj.PropertyNames
            ' Case-insensitive match, so "SyncRoot" in any casing is skipped unless _showSyncRoot
            ' is True.
            If s.ToLower = "syncroot" AndAlso _showSyncRoot = False Then
                'do not add syncroot, because PowerShell seems to whine if you invoke it.
            Else
                Dim value As PSMemberInfo = _obj.GetPSBase.Properties.Item(s)
                ' Reading value.Value can run getter or script code and throw; a row is still
                ' added in the Catch so the name stays visible.
                Try
                    retcollection.Add(New MyPropertyDescriptor(Me, value.Value, s, _norecurse))
                Catch ex As Exception
                    ' When the message mentions a runspace, the row shows the member type name in
                    ' brackets, e.g. "[ScriptProperty]"; any other failure shows the exception
                    ' message as the value.
                    If ex.Message.ToLower.Contains("runspace") Then
                        Dim msg As String = "[" & System.Enum.GetName(GetType(Management.Automation.PSMemberTypes), _obj.GetPSBase.Members(s).MemberType) & "]"
                        retcollection.Add(New MyPropertyDescriptor(Me, msg, s))
                    Else
                        retcollection.Add(New MyPropertyDescriptor(Me, ex.Message, s))
                    End If
                End Try
            End If
        Next

        Dim ictr As Integer = 0

        Try
            ' ictr counts added elements. After the row labelled "[010]" is added, ictr becomes
            ' 11, which exceeds 10, so a marker row labelled "[011]..." follows and the loop ends;
            ' a 5-element list gets rows 000 to 004 and no marker. An exception from the
            ' enumerator is swallowed and the rows added so far remain.
            If TypeOf _obj.GetPSBase.ImmediateBaseObject Is System.Collections.IEnumerable Then
                For Each ob As Object In CType(_obj.GetPSBase.ImmediateBaseObject, System.Collections.IEnumerable)
                    Dim sictr As String = String.Format("{0:000}", ictr)
                    retcollection.Add(New MyPropertyDescriptor(Me, ob, " " & _displayname & "[" & sictr & "]", True))
                    ictr += 1
                    If ictr > 10 Then
                        sictr = String.Format("{0:000}", ictr)

                        Dim v As String = "only the first 10 elements are shown"
                        retcollection.Add(New MyPropertyDescriptor(Me, v, " " & _displayname & "[" & sictr & "]..."))
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        Finally

        End Try

        'PSBase is a special object
        If _showPSBase Then
            ' Holds the raw base object; MyPropertyDescriptor.GetValue returns it unwrapped
            ' because its display name is "PSBase".
            retcollection.Add(New MyPropertyDescriptor(Me, _obj.GetPSBase.BaseObject, "PSBase"))
        End If

        Return retcollection

    End Function


    ''' <summary>
    ''' Full .NET type name of the wrapped base object, used as the prefix of
    ''' MyPropertyDescriptor.Description; "" if anything along the chain throws.
    ''' </summary>
    Public Function GetObjectType() As String
        Try
            Return _obj._psobject.BaseObject.GetType.FullName
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Overrides Function ToString() As String
        Try
            Return _obj.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class

''' <summary>
''' Holds one PSObject with a display name and a lazily built property-name list; GetPSBase returns
''' the same PSObject that _psobject holds.
''' </summary>
Friend Class PSObjectContainer
    Friend _norecurse As Boolean = False

    Friend _objname As String
    Private _cachedProperties() As String
    Friend _psobject As PSObject

    Friend Sub New(ByVal obj As PSObject)
        ' The name is derived from the object's own properties by FindPSObjectName.
        Me.New(FindPSObjectName(obj), obj)
    End Sub

    Friend Sub New(ByVal name As String, ByVal obj As PSObject)
        Try
            _objname = name
            _psobject = obj
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Picks a display name in priority order: a String-typed "Name" property; else the first
    ''' property whose value is a non-empty string; else "COM Object" for COM base objects or else
    ''' the object's ToString. An empty Name string counts as found, since only Nothing triggers the
    ''' fallback, and "(Error)" is returned if looking up "Name" throws.
    ''' </summary>
    Friend Shared Function FindPSObjectName(ByVal obj As PSObject) As String
        Dim resstring As String = Nothing
        Try
            Dim p As PSMemberInfo = obj.Properties.Item("Name")
            If p IsNot Nothing Then
                Try
                    If TypeOf p.Value Is String Then
                        resstring = p.Value
                    End If
                Catch ex As Exception
                End Try
            End If
            If resstring Is Nothing Then
                Try
                    For Each pp As PSPropertyInfo In obj.Properties
                        ' An empty string property sets resstring to "" but the loop continues, so
                        ' a later non-empty string can still win.
                        If TypeOf pp.Value Is String Then
                            resstring = pp.Value
                        End If
                        If Not String.IsNullOrEmpty(resstring) Then Exit For
                    Next
                    If String.IsNullOrEmpty(resstring) Then
                        Try
                            ' If reading the base object's type throws, ToString is used instead.
                            If obj.ImmediateBaseObject.GetType.IsCOMObject Then
                                resstring = "COM Object"
                            Else
                                resstring = obj.ToString
                            End If
                        Catch ex As Exception
                            resstring = obj.ToString
                        End Try
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            resstring = "(Error)"
        End Try
        Return resstring
    End Function

    Private Function MyConverter(ByVal value As Object) As String

        Return value.ToString
    End Function

    ''' <summary>
    ''' Keeps only Property, ScriptProperty, NoteProperty, AliasProperty and CodeProperty members;
    ''' other member types are logged and left out. If enumeration throws, the names collected so
    ''' far are returned.
    ''' </summary>
    Private Function GetPropertyNames() As List(Of String)
        Dim strlist As New List(Of String)
        Try
            For Each pp As PSPropertyInfo In GetPSBase.Properties
                If pp.MemberType = PSMemberTypes.Property OrElse _
                    pp.MemberType = PSMemberTypes.ScriptProperty OrElse pp.MemberType = PSMemberTypes.NoteProperty OrElse _
                    pp.MemberType = PSMemberTypes.AliasProperty OrElse pp.MemberType = PSMemberTypes.CodeProperty Then

                    strlist.Add(pp.Name)
                Else
                    CLog.WriteLog("PSGrid-GetPropertyNames" & pp.MemberType.ToString)
                End If
            Next

        Catch ex As Exception

        End Try
        Return strlist

    End Function

    ''' <summary>
    ''' Arrays become a comma-separated list of element texts, COM objects "COM Object", and other
    ''' objects their ToString with the type's namespace prefix removed when present.
    ''' </summary>
    Public Overrides Function ToString() As String
        Try
            If TypeOf _psobject.ImmediateBaseObject Is Array Then
                'handle the case of an array specially.
                Dim sepr As String = ""
                Dim ostr As String = ""
                ' Countdown of listed elements; Nothing elements are skipped without counting.
                ' After the 51st listed element ictr reaches -1, so "..." is appended and the loop
                ' stops. If an element can't be cast to PSObject, the exception is swallowed and
                ' the generic text below is used.
                Dim ictr As Integer = 50
                For Each obj As PSObject In CType(_psobject.ImmediateBaseObject, System.Collections.IEnumerable)
                    If obj Is Nothing Then
                        'skip
                    Else
                        ostr &= sepr & obj.ToString
                        sepr = ","
                        ictr -= 1
                        If ictr < 0 Then
                            ostr &= "..."
                            Exit For
                        End If
                    End If
                Next
                Return ostr
            End If
        Catch ex As Exception

        End Try

        Try
            If _psobject.ImmediateBaseObject.GetType.IsCOMObject Then Return "COM Object"
        Catch ex As Exception
        End Try

        '_psobject.ToString from PowerShell has proven to be unreliable.
        Try
            'This code gets rid of the namespace prefix of the type name
            Dim tn As String = _psobject.ImmediateBaseObject.GetType.FullName
            ' Keeps FullName up to the short name: FullName "A.B.C" with Name "C" gives "A.B.",
            ' and a ToString of "A.B.C" then returns "C".
            tn = tn.Substring(0, tn.Length - (_psobject.ImmediateBaseObject.GetType.Name.Length))

            If _psobject.ToString.StartsWith(tn) Then
                Return _psobject.ToString.Substring(tn.Length)
            End If
        Catch ex As Exception
        End Try

        ' Used when the prefix does not match or stripping failed.
        Return _psobject.ToString
    End Function

    Friend ReadOnly Property GetPSBase() As PSObject
        Get
            Return _psobject
        End Get
    End Property

    ''' <summary>
    ''' Built on first read and kept for the container's lifetime, so members added to the PSObject
    ''' later don't appear in this container's list.
    ''' </summary>
    Public ReadOnly Property PropertyNames() As String()
        Get
            If _cachedProperties Is Nothing Then
                _cachedProperties = GetPropertyNames.ToArray
            End If
            Return _cachedProperties
        End Get
    End Property

End Class

''' <summary>
''' Read-only descriptor for the MoreInfo entry at a fixed index. Category and description are
''' copied at construction; name and value are read from the entry again on each request.
''' </summary>
Friend Class h
    Inherits System.ComponentModel.PropertyDescriptor
    Private _collection As MoreInfo
    Private _index As Integer = -1
    Private _category As String
    Private _description As String
    Public Overrides ReadOnly Property Category() As String
        Get
            Return _category
        End Get
    End Property

    Sub New(ByVal theList As MoreInfo, _
            ByVal theIndex As Integer)

        ' Base name "#" plus the index, e.g. "#3", matching the Name override; the visible name
        ' comes from DisplayName.
        MyBase.New("#" & theIndex.ToString, Nothing)
        ' With no list the fields stay unset, and the getters that index the list catch the
        ' failure and return "" or Nothing.
        If theList Is Nothing Then Return
        _collection = theList
        _index = theIndex
        _category = theList(theIndex).Category
        _description = theList(theIndex).Description
    End Sub

    Public Overrides Function CanResetValue( _
        ByVal component As Object) As Boolean

        Return True

    End Function


    Public Overrides ReadOnly Property Attributes() As System.ComponentModel.AttributeCollection
        Get
            Return New AttributeCollection(Nothing)
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' ResetValue and SetValue do nothing, consistent with IsReadOnly being True.
    ''' </summary>
    Public Overrides Sub ResetValue( _
    ByVal component As Object)

    End Sub

    Public Overrides Sub SetValue( _
        ByVal component As Object, _
        ByVal value As Object)

    End Sub

    Public Overrides Function ShouldSerializeValue( _
        ByVal component As Object) As Boolean

        Return True

    End Function

    ''' <summary>
    ''' With no stored description the text is "TypeName = value" plus the suffix; for
    ''' MyTypeDescriptor values the type name comes from GetObjectType through a late-bound call. A
    ''' Nothing value gives "(Nothing)" without the suffix, and any failure gives "".
    ''' </summary>
    Public Overrides ReadOnly Property Description() As String
        Get
            Dim retstring As String = ""
            Try
                Dim suffx As String = vbCrLf & vbCrLf & " Hold SHIFT and double-click or drag variable into console window to further explore or change/revise contents."
                If _description = "" Then
                    Try
                        If TypeOf _collection(_index).Value Is MyTypeDescriptor Then
                            retstring = _collection(_index).Value.getObjectType & " = " & _collection(_index).Value.ToString & suffx
                        Else
                            If _collection(_index).Value IsNot Nothing Then
                                retstring = _collection(_index).Value.GetType.FullName & " = " & _collection(_index).Value.ToString & suffx
                            Else
                                retstring = "(Nothing)"
                            End If
                        End If
                    Catch ex As Exception
                        retstring = ""
                    End Try
                Else
                    retstring = _description & suffx
                End If
            Catch ex As Exception
            End Try
            Return retstring
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Try
                Dim s As String
                s = _collection(_index).Name
                Return s
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "#" & _index.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return _collection.GetType
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Dim res As Object = Nothing
        Try
            res = _collection(_index).Value
        Catch ex As Exception
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Runtime type of the current value; Nothing when the value is Nothing or the lookup fails.
    ''' </summary>
    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Dim res As Type = Nothing
            Try
                res = _collection(_index).Value.GetType
            Catch ex As Exception
            End Try
            Return res
        End Get
    End Property
End Class

''' <summary>
''' Read-only descriptor for one row under a MyTypeDescriptor or for one MoreInfo entry.
''' _cachedProperties holds the plain row name returned as DisplayName, and _propValue is captured
''' at construction.
''' </summary>
Friend Class MyPropertyDescriptor
    Inherits System.ComponentModel.PropertyDescriptor
    Private __myTypeDescriptor As MyTypeDescriptor
    Private _cachedProperties As String
    Private _propValue As Object

    Public Sub New(ByVal _myTypeDescriptor As MyTypeDescriptor, ByVal _theValue As Object, ByVal _theName As String)

        ' Base name is the owner's display text followed by the property name, so the internal
        ' name differs from the DisplayName shown.
        MyBase.New(_myTypeDescriptor.ToString & _theName, Nothing)
        __myTypeDescriptor = _myTypeDescriptor
        _propValue = _theValue
        _cachedProperties = _theName
    End Sub

    Friend _norecurse As Boolean = False

    Private _entryDescription As String

    ''' <summary>
    ''' A row of a MoreInfo list: the entry at index gives the name, value, category and
    ''' description.
    ''' </summary>
    Public Sub New(ByVal list As MoreInfo, ByVal index As Integer)
        ' Category comes from the entry through CategoryAttribute; __myTypeDescriptor stays
        ' Nothing, which selects the MoreInfo branches of ComponentType and Description.
        MyBase.New(list(index).Name, New Attribute() {New System.ComponentModel.CategoryAttribute(list(index).Category)})
        _propValue = list(index).Value
        _cachedProperties = list(index).Name
        _entryDescription = list(index).Description
    End Sub

    Public Sub New(ByVal _myTypeDescriptor As MyTypeDescriptor, ByVal _theValue As Object, ByVal _theName As String, ByVal norecurse As Boolean)

        MyBase.New(_myTypeDescriptor.ToString & _theName, Nothing)
        __myTypeDescriptor = _myTypeDescriptor
        _propValue = _theValue
        _cachedProperties = _theName
        _norecurse = norecurse
    End Sub

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return True
    End Function

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            If __myTypeDescriptor Is Nothing Then Return GetType(MoreInfo)
            Return __myTypeDescriptor.GetType()
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Values accepted by useRealType report their own type; everything else, including Nothing,
    ''' reports MyTypeDescriptor, so consumers apply PSConverter and treat the row as expandable.
    ''' </summary>
    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            If useRealType(_propValue) Then
                Return _propValue.GetType
            Else
                Return GetType(MyTypeDescriptor)
            End If

        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Lists come back as MoreInfo wrappers; simple values and the row named "psbase" in any casing
    ''' come back as they are. Other non-null values are wrapped in a new PSObjectContainer and
    ''' MyTypeDescriptor, built afresh on every call; Nothing or a failing wrap yields Nothing.
    ''' </summary>
    Public Overrides Function GetValue(ByVal component As Object) As Object
        If TypeOf _propValue Is IList Then Return New MoreInfo(CType(_propValue, IList))


        Dim psbase As Boolean = DisplayName.ToLower = "psbase"

        If useRealType(_propValue) Or psbase Then
            Return _propValue
        Else
            Try
                If _propValue IsNot Nothing Then
                    Return New MyTypeDescriptor(New PSObjectContainer(PSObject.AsPSObject(_propValue)), DisplayName, _norecurse)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End If
    End Function

    ''' <summary>
    ''' Only Int16, Integer, Int64, Guid, Boolean, String and Double qualify; other types such as
    ''' Byte, Single or DateTime are treated as objects and wrapped.
    ''' </summary>
    Private Function useRealType(ByVal obj As Object) As Boolean
        If TypeOf obj Is Int16 Then Return True
        If TypeOf obj Is Integer Then Return True
        If TypeOf obj Is Int64 Then Return True
        If TypeOf obj Is Guid Then Return True
        If TypeOf obj Is Boolean Then Return True
        If TypeOf obj Is String Then Return True
        If TypeOf obj Is Double Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Under a MyTypeDescriptor the text is the owner's full type name, a dot and the row name,
    ''' e.g. "A.B.C.Length"; for MoreInfo rows it is the entry's description.
    ''' </summary>
    Public Overrides ReadOnly Property Description() As String
        Get
            If __myTypeDescriptor Is Nothing Then Return _entryDescription
            Return __myTypeDescriptor.GetObjectType & "." & _cachedProperties
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return _cachedProperties
        End Get
    End Property
End Class

''' <summary>
''' Watches mouse messages addressed to one control's own window and reports them to a
''' MouseEventHandler with synthesized MouseEventArgs. The Clicks field tells the handler which
''' message arrived: 1 for message 515, 3 for WM_MOUSEDOWN, 2 for message 514; the position is
''' always (1, 1).
''' </summary>
Friend Class MessageFilter
    Implements IMessageFilter
    Private _c As Control

    Private _h As MouseEventHandler
    Private Const WM_MOUSEDOWN As Integer = &H201, WM_MOUSEUP As Integer = &H200

    Public Sub New(ByVal c As Control, ByVal eh As MouseEventHandler)
        _c = c
        _h = eh
    End Sub

    ''' <summary>
    ''' Returns False, the Boolean default, except in the two Shift cases, so normal dispatch
    ''' continues; exceptions from the handler are swallowed.
    ''' </summary>
    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        Try
            ' Messages for other windows, including the control's child windows, are ignored; a
            ' disposed control is skipped before its Handle is read.
            If Not _c.IsDisposed AndAlso m.HWnd = _c.Handle Then
                Select Case m.Msg
                    Case 515
                        ' Equality with Keys.Shift means Shift alone, so Shift combined with Ctrl
                        ' or Alt does not match. When it matches, returning True consumes the
                        ' message and the control never sees it.
                        Dim k As Boolean = (Control.ModifierKeys = Keys.Shift)
                        If k Then
                            Dim e As New MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 1, 1, 1)
                            _h.Invoke(_c, e)
                            Return True
                        End If
                    Case WM_MOUSEDOWN
                        Dim k As Boolean = (Control.ModifierKeys = Keys.Shift)
                        If k Then
                            Dim e As New MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 3, 1, 1)

                            _h.Invoke(_c, e)
                            Return True
                        End If
                    ' Reported whether or not Shift is held, and the message is still passed on to
                    ' the control.
                    Case 514
                        Dim e As New MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 2, 1, 1)
                        _h.Invoke(_c, e)
                End Select
            End If
        Catch ex As Exception

        End Try
    End Function
End Class
