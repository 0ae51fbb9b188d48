' Stand-in for the TypeLib Information COM library (TLI). Reading type libraries needs Windows COM, which this
' platform lacks: TypeLibInfoFromFile finds no registered type library and fails as the library does for a
' file that is not one, so the callers take their "type library not found" paths.
Imports System.Runtime.InteropServices

Namespace TLI

    ''' <summary>
    ''' Only part of the COM VARENUM set is declared here: VT_BYREF (&amp;H4000), for one, has no
    ''' name, so a by-reference type would show up here as a plain number.
    ''' </summary>
    Public Enum TliVarType
        VT_EMPTY = 0
        VT_NULL = 1
        VT_I2 = 2
        VT_I4 = 3
        VT_R4 = 4
        VT_R8 = 5
        VT_CY = 6
        VT_DATE = 7
        VT_BSTR = 8
        VT_DISPATCH = 9
        VT_ERROR = 10
        VT_BOOL = 11
        VT_VARIANT = 12
        VT_UNKNOWN = 13
        VT_DECIMAL = 14
        VT_I1 = 16
        VT_UI1 = 17
        VT_UI2 = 18
        VT_UI4 = 19
        VT_I8 = 20
        VT_UI8 = 21
        VT_INT = 22
        VT_UINT = 23
        VT_VOID = 24
        VT_HRESULT = 25
        VT_PTR = 26
        VT_SAFEARRAY = 27
        VT_CARRAY = 28
        VT_USERDEFINED = 29
        VT_LPSTR = 30
        VT_LPWSTR = 31
        VT_RECORD = 36
        VT_FILETIME = 64
        VT_BLOB = 65
        VT_VECTOR = &H1000
        VT_ARRAY = &H2000
    End Enum

    <Flags>
    Public Enum InvokeKinds
        INVOKE_FUNC = 1
        INVOKE_PROPERTYGET = 2
        INVOKE_PROPERTYPUT = 4
        INVOKE_PROPERTYPUTREF = 8
        INVOKE_EVENTFUNC = 16
    End Enum

    ''' <summary>Kinds of type info a search covers (bit flags; 255 takes all).</summary>
    <Flags>
    Public Enum TliSearchTypes
        tliStAll = 255
    End Enum

    Public Enum TypeKinds
        TKIND_ENUM = 0
        TKIND_RECORD = 1
        TKIND_MODULE = 2
        TKIND_INTERFACE = 3
        TKIND_DISPATCH = 4
        TKIND_COCLASS = 5
        TKIND_ALIAS = 6
        TKIND_UNION = 7
        TKIND_MAX = 8
    End Enum

    ''' <summary>
    ''' Only the restricted flag is declared, while the OLE TYPEFLAGS that this mirrors has many
    ''' more, such as TYPEFLAG_FHIDDEN (&amp;H10). Any other filter can be passed only as a cast
    ''' number.
    ''' </summary>
    <Flags>
    Public Enum TypeFlags
        TYPEFLAG_FRESTRICTED = &H200
    End Enum

    <Flags>
    Public Enum FuncFlags
        FUNCFLAG_FRESTRICTED = 1
    End Enum

    <Flags>
    Public Enum VarFlags
        VARFLAG_FRESTRICTED = &H80
    End Enum

    Public Interface TLIApplication
        Property ResolveAliases As Boolean
        Function TypeLibInfoFromFile(ByVal FileName As String) As TypeLibInfo
    End Interface

    Public Class TLIApplicationClass
        Implements TLIApplication

        ''' <summary>TYPE_E_CANTLOADLIBRARY, the error for a file that holds no type library.</summary>
        Private Const TYPE_E_CANTLOADLIBRARY As Integer = &H80029C4A

        ''' <summary>
        ''' The value is kept but changes nothing here, because no type library is ever opened for
        ''' alias resolution to act on. In the real library, this setting decides whether aliases
        ''' are followed to their underlying types.
        ''' </summary>
        Public Property ResolveAliases As Boolean = True Implements TLIApplication.ResolveAliases

        Public Function TypeLibInfoFromFile(ByVal FileName As String) As TypeLibInfo Implements TLIApplication.TypeLibInfoFromFile
            Throw New COMException("Error loading type library/DLL: " & FileName, TYPE_E_CANTLOADLIBRARY)
        End Function

    End Class

    Public Interface TypeLibInfo
        ReadOnly Property ContainingFile As String
        ReadOnly Property Interfaces As Interfaces
        ReadOnly Property CoClasses As CoClasses
        ReadOnly Property TypeInfos As TypeInfos
        Property SearchDefault As TliSearchTypes
        Sub ResetSearchCriteria(ByVal TypeFilter As TypeFlags, ByVal IncludeEmptyTypes As Boolean, ByVal ShowUnderlyingTypes As Boolean)
        Sub SetMemberFilters(ByVal FuncFilter As FuncFlags, ByVal VarFilter As VarFlags)
        Function MakeSearchData(ByVal TypeInfoName As String, ByVal SearchTypes As TliSearchTypes) As Integer
        Function GetMembers(ByVal SearchData As Integer, ByVal ShowUnderlyingInterface As Boolean) As SearchResults
        Function GetMemberInfo(ByVal SearchData As Integer, ByVal InvokeKinds As InvokeKinds, ByVal MemberId As Integer, ByVal MemberName As String) As MemberInfo
    End Interface

    ''' <summary>The library object itself; none is ever had here, since no type library can be read.</summary>
    Public Interface TypeLibInfoClass
        Inherits TypeLibInfo
    End Interface

    Public Interface TypeInfo
        ReadOnly Property Name As String
        ReadOnly Property GUID As String
        ReadOnly Property TypeKind As TypeKinds
        ReadOnly Property ResolvedType As VarTypeInfo
        ReadOnly Property Members As Members
        ReadOnly Property Parent As TypeLibInfo
        ReadOnly Property DefaultInterface As TypeInfo
        ReadOnly Property DefaultEventInterface As TypeInfo
    End Interface

    Public Interface InterfaceInfo
        ReadOnly Property Name As String
        ReadOnly Property GUID As String
        Function GetMember(ByVal Index As Object) As MemberInfo
    End Interface

    Public Interface MemberInfo
        ReadOnly Property Name As String
        ReadOnly Property HelpString(Optional ByVal LCID As Integer = 0) As String
        ReadOnly Property HelpFile As String
        ReadOnly Property HelpContext As Integer
        ReadOnly Property ReturnType As VarTypeInfo
        ReadOnly Property Parameters As Parameters
        ReadOnly Property Value As Object
    End Interface

    Public Interface VarTypeInfo
        ReadOnly Property VarType As TliVarType
        ReadOnly Property TypeInfo As TypeInfo
        ReadOnly Property IsExternalType As Boolean
        ReadOnly Property TypeLibInfoExternal As TypeLibInfo
        ReadOnly Property TypedVariant As Object
        ReadOnly Property PointerLevel As Short
    End Interface

    Public Interface ParameterInfo
        ReadOnly Property Name As String
        ReadOnly Property [Default] As Boolean
        ReadOnly Property [Optional] As Boolean
        ReadOnly Property DefaultValue As Object
        ReadOnly Property VarTypeInfo As VarTypeInfo
    End Interface

    Public Interface SearchItem
        ReadOnly Property Name As String
        ReadOnly Property InvokeKinds As InvokeKinds
    End Interface

    ''' <summary>Collections enumerate their items (InterfaceInfo, CoClassInfo, TypeInfo, MemberInfo, ...).</summary>
    Public Interface Interfaces
        Inherits IEnumerable
        Function NamedItem(ByVal TypeInfoName As String) As InterfaceInfo
    End Interface

    Public Interface CoClasses
        Inherits IEnumerable
    End Interface

    Public Interface TypeInfos
        Inherits IEnumerable
    End Interface

    Public Interface Members
        Inherits IEnumerable
        ReadOnly Property Count As Short
        Default ReadOnly Property Item(ByVal Index As Short) As MemberInfo
    End Interface

    Public Interface Parameters
        Inherits IEnumerable
        ReadOnly Property Count As Short
        ReadOnly Property OptionalCount As Short
    End Interface

    Public Interface SearchResults
        Inherits IEnumerable
    End Interface

End Namespace
